/*
 * Models a security-level user account as an entity keyed by UserId. The two static factories
 * build local ("LP") or directory ("AD") accounts that start inactive and non-administrator, while
 * the ORM rebuilds stored users through the private dynamic constructor and PopulateFromDb. Role
 * membership lives in a private set of RoleId that only AddToRole, AddToRoles, RemoveFromRole and
 * Update change, and it is not read from the record. Read-only properties then classify the user
 * by organisation code, account type, domain or login.
 */
using GallaTor.Core.Entities;
using GallaTor.Data.SqlServer;
using GallaTor.Domain.Authorization.Entities;
using GallaTor.Domain.Authorization.StrongIds;
using GallaTor.Domain.Entities;
using GallaTor.Extensions;
using Lordaren.Core.Entities;
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Linq;

namespace Lordaren.Authentication.Entities
{
    /// <summary>
	/// Représente un utilisateu au niveau de la sécurité
	/// </summary>
	public sealed class User : Entity<UserId, User>, IUser
    {
        #region fields

        /// <summary>
        /// A HashSet keeps each RoleId at most once, so adding a role the user already has changes
        /// nothing.
        /// </summary>
        private HashSet<RoleId> _roles = [];

        #endregion
        #region ctor

        /// <summary>
        /// Constructeur utilisé par le ORM
        /// </summary>
        /// <param name="model">poco source des données</param>
        /// <remarks>du fait de la gestion manuelle des <see cref="Roles"/>, le ctor charge manuellement les propriétés</remarks>
        private User(dynamic model)
        {
            // Delegates to the inherited LoadFromDb with the dynamic record; the role set is left
            // for separate loading, as the remark above notes.
            LoadFromDb(model);
        }

        /// <summary>
        /// Constructeur usuel, en interne
        /// </summary>
        private User(string accountType, string login, string domaine, string nomCourt, string nom, string prenom, string cdOrganisme,
            string allowedOrganismes, string courriel, string identifiantBellemex)
        {
            IsAdministrator = false;

            this.AccountType = accountType;
            Active = false;
            Login = login;
            // An empty domain is stored as null through ForceEmptyToNull, so Create, which passes
            // string.Empty, yields a null Domaine.
            Domaine = domaine.ForceEmptyToNull();
            NomCourt = nomCourt;
            Nom = nom;
            Prenom = prenom;
            CdOrganisme = cdOrganisme;
            AllowedOrganismes = allowedOrganismes;
            Courriel = courriel;
            // Normalised the same way, so an empty identifier is kept as null rather than "".
            IdentifiantBellemex = identifiantBellemex.ForceEmptyToNull();
            LastAuthRequest = null;
        }

        #endregion
        #region properties

        public bool IsAdministrator { get; private set; }
        public string AccountType { get; private set; }
        public bool Active { get; private set; }
        public string Login { get; private set; }
        public string Domaine { get; private set; }
        public string NomCourt { get; private set; }
        public string Nom { get; private set; }
        public string Prenom { get; private set; }
        public string CdOrganisme { get; private set; }
        /// <summary>
        /// organismes autorisés ; séparés par virgules
        /// </summary>
        public string AllowedOrganismes { get; private set; }
        /// <summary>
        /// Rappel, les utilisateurs AD récupèrent ceci depuis le domaine
        /// </summary>
        public string Courriel { get; private set; }
        /// <summary>
        /// Identifiant défini dans Bellemex, pour la correspondance entre les deux.
        /// Un utilisateur peut ne pas avoir cette propriété renseignée.
        /// </summary>
        public string IdentifiantBellemex { get; private set; }

        /// <summary>
        /// Date de dernière demande d'autorisation, pour gérer d'éventuels verrouillages de compte
        /// </summary>
        public DateTimeOffset? LastAuthRequest { get; private set; }

        /// <summary>
        /// Exposes the live set read-only; callers see later changes but must go through the
        /// methods below to make them.
        /// </summary>
        public IReadOnlyCollection<RoleId> Roles => _roles;

        #endregion

        /// <summary>
        /// Case-sensitive exact match: "System" is not treated as the system user.
        /// </summary>
        public bool IsSystem => Login == "system";

        #region static create methods

        /// <summary>
        /// créé un utilisateur local
        /// </summary>
        public static User Create(string login,
            string nomCourt, string nom, string prenom, string cdOrganisme,
            string allowedOrganismes, string courriel, string identifiantBellemex)
        {
            return new User("LP", login,
                string.Empty, nomCourt, nom, prenom, cdOrganisme, allowedOrganismes, courriel, identifiantBellemex);
        }

        /// <summary>
        /// créé un utilisateur AD
        /// </summary>
        public static User CreateFromAD(string login, string domaine,
            string nomCourt, string nom, string prenom, string cdOrganisme,
            string allowedOrganismes, string courriel, string identifiantBellemex)
        {
            return new User("AD", login, domaine,
                nomCourt, nom, prenom, cdOrganisme, allowedOrganismes, courriel, identifiantBellemex);
        }

        #endregion

        #region methods

        /// <summary>
        /// Replaces every editable field and the whole role set; Login, AccountType, Domaine,
        /// Active and IsAdministrator are untouched.
        /// </summary>
        public void Update(string nomCourt, string nom, string prenom, string cdOrganisme, string allowedOrganismes, string courriel, string identifiantBellemex, IEnumerable<RoleId> roles)
        {
            NomCourt = nomCourt;
            Nom = nom;
            Prenom = prenom;
            CdOrganisme = cdOrganisme;
            AllowedOrganismes = allowedOrganismes;
            Courriel = courriel;
            IdentifiantBellemex = identifiantBellemex;

            // Copies the incoming roles before clearing, so passing this user's own Roles
            // collection still works instead of being emptied first.
            var newRoles = roles?.ToList();
            _roles.Clear();
            // If roles was null, this throws ArgumentNullException after the fields above are
            // already assigned and the set is cleared.
            AddToRoles(newRoles);
        }


        public void Activate(bool enable)
        {
            Active = enable;
        }

        public void MakeAdministrator(bool isAdministrator)
        {
            IsAdministrator = isAdministrator;
        }

        public void AddToRole(RoleId role)
        {
            ArgumentNullException.ThrowIfNull(role);
            _roles.Add(role);
        }

        public void AddToRoles(IEnumerable<RoleId> roles)
        {
            ArgumentNullException.ThrowIfNull(roles);
            // An empty sequence returns early and leaves the current roles as they are.
            if (!roles.Any())
                return;

            foreach (var role in roles)
                _roles.Add(role);
        }

        public bool RemoveFromRole(RoleId role)
        {
            ArgumentNullException.ThrowIfNull(role);
            // Returns false when the role was not held, with no other effect.
            return _roles.Remove(role);
        }

        #endregion

        /// <summary>
        /// charge les données depuis le POCO déterminé par le ORM
        /// </summary>
        protected override UserId PopulateFromDb(dynamic poco, string typeName)
        {
            IsAdministrator = poco.IsAdministrator;
            AccountType = poco.AccountType;
            Active = poco.Active;
            Login = poco.Login;
            Domaine = poco.Domaine;
            NomCourt = poco.NomCourt;
            Nom = poco.Nom;
            Prenom = poco.Prenom;
            CdOrganisme = poco.CdOrganisme;
            AllowedOrganismes = poco.AllowedOrganismes;
            Courriel = poco.Courriel;
            IdentifiantBellemex = poco.IdentifiantBellemex;
            LastAuthRequest = poco.LastAuthRequest;

            // Starts each load with an empty role set, discarding any roles held before.
            _roles = new HashSet<RoleId>();

            // The record's Id column becomes the entity key returned to the base class.
            return new UserId(poco.Id);
        }

        /// <summary>
        /// Type de tiers par défaut, déduit de l'organisme de l'utilisateur
        /// </summary>
        public TypeTiersEnum DefaultTiersType => CdOrganisme switch
        {
            "EDE67" => TypeTiersEnum.Cheptel,
            "EDE68" => TypeTiersEnum.Cheptel,
            "GDS67" => TypeTiersEnum.Cheptel,
            "GDS68" => TypeTiersEnum.Cheptel,
            "CRAEL" => TypeTiersEnum.Cheptel,
            "ALSVO" => TypeTiersEnum.Cheptel,
            "CARAE" => TypeTiersEnum.Cheptel,
            "GDSAL" => TypeTiersEnum.Cheptel,
            "CAIAE" => TypeTiersEnum.Cheptel,
            _ => TypeTiersEnum.EntrepriseBellemex,
        };

        /// <summary>
        /// Trim drops the separator when a part is missing: Nom "Martin" with a null Prenom gives
        /// "Martin " and then "Martin".
        /// </summary>
        public string NomPrenom => (Nom + " " + Prenom).Trim();

        public bool IsGallebexCalnovel => CheckIsGallebexCalnovel();

        /// <summary>
        /// True only for accounts made by CreateFromAD or stored with AccountType "AD".
        /// </summary>
        public bool IsDomainUser => AccountType == "AD";

        public bool IsGds67User => CdOrganisme == "GDS67";
        public bool IsGds68User => CdOrganisme == "GDS68";
        public bool IsGdsQuarelia => CdOrganisme == "GDSAL";

        /// <summary>
        /// Compares the stored domain exactly, so a local account, whose Domaine is null, is never
        /// matched.
        /// </summary>
        public bool IsCAQuareliaUser => Domaine == "CAALSACE";

        #region private
        private bool CheckIsGallebexCalnovel()
        {
            // Upper-casing the login makes the two comparisons below case-insensitive; a null
            // Login would throw here.
            var login = Login.ToUpperInvariant();
            if (login == @"MAISON\JEAN")
                return true;
            if (login == @"CAALSACE\DUPONT")
                return true;

            // Any login other than the two fixed DOMAIN\name values is rejected.
            return false;
        }


        #endregion
    }
}
