/*
 * Domain model for a role that belongs to an application and carries a code and a description. It
 * follows the same pattern as Ressource. Create builds an unsaved role with RoleId.None, and the
 * private dynamic constructor rebuilds one from a database row through PopulateFromDb.
 */
using GallaTor.Domain.Authorization.Entities;
using GallaTor.Domain.Authorization.StrongIds;
using GallaTor.Domain.DataModels;

namespace Lordaren.Authentication.DataModels;

public sealed class Role : DataModel<RoleId, Role>, IRole
{
 
    /// <summary>
    /// Starts from RoleId.None, then lets LoadFromDb fill the properties from the dynamic row.
    /// </summary>
    private Role(dynamic model) : base(RoleId.None) => LoadFromDb(model);

    private Role(ApplicationId applicationId, string code, string description) : base(RoleId.None)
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

    /// <summary>
    /// Overwrites all three values in place; the id is left untouched.
    /// </summary>
    public void Update(ApplicationId applicationId,string code, string description)
    {
        ApplicationId = applicationId;
        Code =code;
        Description=description;
    }

    /// <summary>
    /// Copies the row's fields onto the properties and returns its Id wrapped as a RoleId; the
    /// member names resolve only at runtime.
    /// </summary>
    protected override RoleId PopulateFromDb(dynamic poco, string typeName)
    {
        ApplicationId = new ApplicationId(poco.ApplicationId);
        Code = poco.Code;
        Description = poco.Description;
        return new RoleId(poco.Id);
    }
}
