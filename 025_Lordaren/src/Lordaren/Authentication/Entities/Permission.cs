/*
 * Permission entity recording which of seven actions (access, view, execute, add, modify, delete,
 * special) a role may perform on one resource, along with the role id, resource id and resource
 * code. New instances come from Create, while the dynamic-model constructor hands a stored record
 * to LoadFromDb, and PopulateFromDb maps that record's fields onto the properties. Afterwards only
 * the seven flags can change, through Update.
 */
using GallaTor.Domain.Entities;
using GallaTor.Domain.Authorization.Entities;
using GallaTor.Domain.Authorization.StrongIds;

namespace Lordaren.Authentication.Entities
{
    public sealed class Permission : Entity<PermissionId, Permission>, IPermission
    {
        private Permission(dynamic model)
        {
            LoadFromDb(model);
        }

        private Permission(
            RoleId roleId,
            RessourceId ressourceId,
            string ressourceCode,
            bool acces,
            bool visualisation,
            bool execution,
            bool ajout,
            bool modification,
            bool suppression,
            bool special)
        {
            RoleId = roleId;
            RessourceId = ressourceId;
            RessourceCode = ressourceCode;
            Acces = acces;
            Visualisation = visualisation;
            Execution = execution;
            Ajout = ajout;
            Modification = modification;
            Suppression = suppression;
            Special = special;
        }

        public RoleId RoleId { get; private set; }
        public RessourceId RessourceId { get; private set; }
        public string RessourceCode { get; private set; }
        public bool Acces { get; private set; }
        public bool Visualisation { get; private set; }
        public bool Execution { get; private set; }
        public bool Ajout { get; private set; }
        public bool Modification { get; private set; }
        public bool Suppression { get; private set; }
        public bool Special { get; private set; }

        public static Permission Create(
            RoleId roleId,
            RessourceId ressourceId,
            bool acces,
            bool visualisation,
            bool execution,
            bool ajout,
            bool modification,
            bool suppression,
            bool special)
        {
            // The resource code is left empty here, so a created permission carries only the
            // resource id until a stored record is read through PopulateFromDb.
            return new Permission(roleId, ressourceId, string.Empty, acces, visualisation, execution, ajout, modification, suppression, special);
        }

        /// <summary>
        /// Every flag is overwritten, so a caller changing one right must pass the current values
        /// of the other six; role, resource and code stay as they are.
        /// </summary>
        public void Update(
            bool acces,
            bool visualisation,
            bool execution,
            bool ajout,
            bool modification,
            bool suppression,
            bool special)
        {
            Acces = acces;
            Visualisation = visualisation;
            Execution = execution;
            Ajout = ajout;
            Modification = modification;
            Suppression = suppression;
            Special = special;
        }

        /// <summary>
        /// Fields are read through dynamic binding, so a record missing one of these members fails
        /// at runtime rather than at compile time.
        /// </summary>
        protected override PermissionId PopulateFromDb(dynamic poco, string typeName)
        {
            // Raw ids from the record are wrapped in their strong id types.
            RoleId = new RoleId(poco.RoleId);
            RessourceId = new RessourceId(poco.RessourceId);
            RessourceCode = poco.RessourceCode;
            Acces = poco.Acces;
            Visualisation = poco.Visualisation;
            Execution = poco.Execution;
            Ajout = poco.Ajout;
            Modification = poco.Modification;
            Suppression = poco.Suppression;
            Special = poco.Special;
            return new PermissionId(poco.Id);
        }
    }
}
