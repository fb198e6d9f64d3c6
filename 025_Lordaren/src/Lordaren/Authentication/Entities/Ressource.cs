/*
 * Models a resource that belongs to an application and has a code and a label. Create builds a new
 * instance, and the dynamic-model constructor loads stored state. Update replaces all three fields
 * together, and PopulateFromDb maps a dynamic row onto them.
 */
using GallaTor.Domain.Authorization.Entities;
using GallaTor.Domain.Authorization.Repositories;
using GallaTor.Domain.Authorization.StrongIds;
using GallaTor.Domain.Entities;

namespace Lordaren.Authentication.Entities
{
    public sealed class Ressource : Entity<RessourceId, Ressource>, IRessource
    {
        private Ressource(dynamic model)
        {
            LoadFromDb(model);
        }

        /// <summary>
        /// No id is set here; in this class only PopulateFromDb produces a RessourceId.
        /// </summary>
        private Ressource(ApplicationId applicationId, string code, string libelle)
        {
            ApplicationId = applicationId;
            Code = code;
            Libelle = libelle;
        }

        public ApplicationId ApplicationId { get; private set; }
        public string Code { get; private set; }
        public string Libelle { get; private set; }

        public static Ressource Create(ApplicationId applicationId, string code, string libelle)
        {
            return new Ressource(applicationId, code, libelle);
        }

        public void Update(ApplicationId applicationId, string code, string libelle)
        {
            ApplicationId = applicationId;
            Code = code;
            Libelle = libelle;
        }

        protected override RessourceId PopulateFromDb(dynamic poco, string typeName)
        {
            // The row's raw ApplicationId and Id are wrapped in their strong id types, while Code
            // and Libelle are copied as given.
            ApplicationId = new ApplicationId(poco.ApplicationId);
            Code = poco.Code;
            Libelle = poco.Libelle;
            return new RessourceId(poco.Id);
        }
    }
}
