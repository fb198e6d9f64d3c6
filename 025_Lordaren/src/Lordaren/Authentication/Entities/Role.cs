/*
 * Models a role that belongs to an application and has a code and a description. Create builds a
 * new instance, and the dynamic-model constructor loads stored state. Update replaces all three
 * fields together, and PopulateFromDb maps a dynamic row onto them.
 */
using GallaTor.Domain.Authorization.Entities;
using GallaTor.Domain.Authorization.StrongIds;
using GallaTor.Domain.Entities;

namespace Lordaren.Authentication.Entities
{
    public sealed class Role : Entity<RoleId, Role>, IRole
    {
        private Role(dynamic model)
        {
            LoadFromDb(model);
        }

        /// <summary>
        /// No id is set here; in this class only PopulateFromDb produces a RoleId.
        /// </summary>
        private Role(ApplicationId applicationId, string code, string description)
        {
            ApplicationId = applicationId;
            Code = code;
            Description = description;
        }

        public ApplicationId ApplicationId { get; private set; }
        public string Code { get; private set; }
        public string Description { get; private set; }

        public static Role Create(ApplicationId applicationId, string code, string description)
        {
            return new Role(applicationId, code, description);
        }

        public void Update(ApplicationId applicationId, string code, string description)
        {
            ApplicationId = applicationId;
            Code = code;
            Description = description;
        }

        protected override RoleId PopulateFromDb(dynamic poco, string typeName)
        {
            // The row's raw ApplicationId and Id are wrapped in strong id types, while Code and
            // Description are copied as given.
            ApplicationId = new ApplicationId(poco.ApplicationId);
            Code = poco.Code;
            Description = poco.Description;
            return new RoleId(poco.Id);
        }
    }
}
