/*
 * Domain entity holding a name and a code, created through Create or filled from a database record
 * by the base class, which calls PopulateFromDb to set both fields and return the typed id.
 */
using GallaTor.Domain.Authorization.StrongIds;

namespace Lordaren.Authentication.Entities;

using GallaTor.Domain.Authorization.Entities;
using GallaTor.Domain.Entities;

public sealed class Application : Entity<ApplicationId, Application>, IApplication
{
    private Application() { }

    private Application(dynamic model) { LoadFromDb(model); }

    private Application(string nom, string code)
    {
        Nom = nom;
        Code = code;
    }

    public string Nom { get; private set; }

    public string Code { get; private set; }

    public static Application Create(string nom, string code)
    {
        return new Application(nom, code);
    }

    public void Update(string nom, string code)
    {
        Nom = nom;
        Code = code;
    }

    /// <summary>
    /// Reads Nom, Code and Id dynamically from the record, so a missing member fails only at run
    /// time.
    /// </summary>
    protected override ApplicationId PopulateFromDb(dynamic poco, string typeName)
    {
        Nom = poco.Nom;
        Code = poco.Code;

        return new ApplicationId(poco.Id);
    }
}
