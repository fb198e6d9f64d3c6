/*
 * Domain model for a resource that belongs to an application and carries a code and a label. New
 * instances come from Create and keep the id RessourceId.None. Instances loaded from storage go
 * through the private dynamic constructor, which fills the properties and the id via
 * PopulateFromDb.
 */
using GallaTor.Domain.Authorization.Entities;
using GallaTor.Domain.Authorization.StrongIds;
using GallaTor.Domain.DataModels;

namespace Lordaren.Authentication.DataModels;

public sealed class Ressource : DataModel<RessourceId, Ressource>, IRessource
{
 
    /// <summary>
    /// Starts from RessourceId.None, then lets LoadFromDb fill the properties from the dynamic
    /// database row.
    /// </summary>
    private Ressource(dynamic model) : base(RessourceId.None) => LoadFromDb(model);

    private Ressource(ApplicationId applicationId, string code, string libelle) : base(RessourceId.None)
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

    /// <summary>
    /// Overwrites all three values in place; the id is left untouched.
    /// </summary>
    public void Update(ApplicationId applicationId,string code, string libelle)
    {
        ApplicationId = applicationId;
        Code =code;
        Libelle=libelle;
    }

    /// <summary>
    /// Copies the row's fields onto the properties and returns its Id wrapped as a RessourceId; the
    /// dynamic member names resolve only at runtime.
    /// </summary>
    protected override RessourceId PopulateFromDb(dynamic poco, string typeName)
    {
        ApplicationId = new ApplicationId(poco.ApplicationId);
        Code = poco.Code;
        Libelle = poco.Libelle;
        return new RessourceId(poco.Id);
    }
}
