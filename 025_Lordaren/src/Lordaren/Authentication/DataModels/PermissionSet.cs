/*
 * Holds the permission flags of one role on one resource as a data model keyed by PermissionId.
 * New, unstored sets come from Create, which starts with PermissionId.None and an empty resource
 * code. The private dynamic constructor rebuilds a set from a stored record through the base
 * LoadFromDb, and PopulateFromDb reads each column and returns the stored id. After construction
 * only the seven flags can change, through Update, while the role, resource and code stay fixed.
 */
using GallaTor.Domain.DataModels;
using GallaTor.Domain.Authorization.Entities;
using GallaTor.Domain.Authorization.StrongIds;
using System.Diagnostics.CodeAnalysis;

namespace Lordaren.Authentication.DataModels
{
    [SuppressMessage("Style", "IDE1006:Styles d'affectation de nom", Justification = "rollback for compatibility")]
    public sealed class PermissionSet : DataModel<PermissionId, PermissionSet>, IPermissionSet
    {
        /// <summary>
        /// Being private, this record-based path can only be called from inside the class. It
        /// starts the base with PermissionId.None and leaves every property to LoadFromDb.
        /// </summary>
        private PermissionSet(dynamic model)
            : base(PermissionId.None)
        {
            LoadFromDb(model);
        }

        /// <summary>
        /// Assigns every property straight from the arguments. Nothing here sets an id, so the base
        /// keeps PermissionId.None.
        /// </summary>
        private PermissionSet(RoleId roleId,
                              RessourceId ressourceId,
                              string ressourceCode,
                              bool acces,
                              bool visualisation,
                              bool execution,
                              bool ajout,
                              bool modification,
                              bool suppression,
                              bool special)
            : base (PermissionId.None)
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

        /// <summary>
        /// Factory for a set that has no stored record yet. The resource is identified by
        /// RessourceId alone, so RessourceCode is given an empty string.
        /// </summary>
        public static PermissionSet Create(RoleId roleId,
                                           RessourceId ressourceId,
                                           bool acces,
                                           bool visualisation,
                                           bool execution,
                                           bool ajout,
                                           bool modification,
                                           bool suppression,
                                           bool special)
        {
            var distribution = new PermissionSet(roleId,
                                                 ressourceId,
                                                 string.Empty, // Must be ignored
                                                 acces,
                                                 visualisation,
                                                 execution,
                                                 ajout,
                                                 modification,
                                                 suppression,
                                                 special);

            return distribution;
        }

        /// <summary>
        /// Overwrites all seven flags together, so a caller changing a single flag must pass the
        /// current values of the other six. RoleId, RessourceId and RessourceCode are never changed
        /// here.
        /// </summary>
        public void Update(bool acces,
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
        /// Reads the record's members by name through dynamic binding, so a missing member or an
        /// incompatible value fails only at run time. typeName is not used. The id is returned to
        /// the caller rather than assigned here.
        /// </summary>
        protected override PermissionId PopulateFromDb(dynamic poco, string typeName)
        {
            // Both ids are wrapped in their strong-id types, while the code and the flags are cast
            // directly from the record's values.
            RoleId = new RoleId(poco.RoleId);
            RessourceId = new RessourceId(poco.RessourceId);
            RessourceCode = (string)poco.RessourceCode;
            Acces = (bool)poco.Acces;
            Visualisation = (bool)poco.Visualisation;
            Execution = (bool)poco.Execution;
            Ajout = (bool)poco.Ajout;
            Modification = (bool)poco.Modification;
            Suppression = (bool)poco.Suppression;
            Special = (bool)poco.Special;

            return new PermissionId(poco.Id);
        }
    }
}
