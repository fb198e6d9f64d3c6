/*
 * Holds an application's Nom and Code, either built in memory through Create, which leaves the id
 * as ApplicationId.None, or filled from a dynamic database record through PopulateFromDb.
 */
using System;

using GallaTor.Domain.Authorization.Entities;
using GallaTor.Domain.Authorization.StrongIds;
using GallaTor.Domain.DataModels;

namespace Lordaren.Authentication.DataModels;

public sealed class Application : DataModel<ApplicationId, Application>, IApplication
{
    private Application() : base(ApplicationId.None) { }

    private Application(dynamic model) : base(ApplicationId.None)
    {
        LoadFromDb(model);
    }

    private Application(string nom, string code) : base(ApplicationId.None)
    {
        Nom = nom;
        Code = code;
    }

    public string Code { get; private set; }

    public string Nom { get; private set; }

    public static Application Create(string nom, string code)
    {
        return new Application(nom, code);
    }

    /// <summary>
    /// Replaces both values together and leaves the id unchanged.
    /// </summary>
    public void Update(string nom, string code)
    {
        Nom = nom;
        Code = code;
    }

    protected override ApplicationId PopulateFromDb(dynamic poco, string typeName)
    {
        Nom = poco.Nom;
        Code = poco.Code;

        // The id is read only from the record's Id member; Nom and Code are copied first.
        return new ApplicationId(poco.Id);
    }
}
