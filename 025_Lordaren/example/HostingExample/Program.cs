/*
 * Shows host setup and API call building. It creates a Debug-level console Serilog logger and
 * builds a host without secrets, bound to the 'System' settings section. It then prints two of
 * those settings, builds a GET call for a tiers' addresses and prints the call's method and
 * endpoint.
 */
using System.Net.Http;
using GallaTor.Hosting;
using GallaTor.Net.Http;
using GallaTor.Serilog;
using Lordaren.Core.Security;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Hosting;
using Microsoft.Extensions.Options;
using Serilog.Events;

var loggerFactory = SerilogFactory.Create(SerilogSinks.Console, LogEventLevel.Debug);
// The content root is the executable's folder, so configuration files are found next to the binary
// whatever the working directory.
var builder = Host.CreateApplicationBuilder(new HostApplicationBuilderSettings { Args = args, ContentRootPath = AppContext.BaseDirectory });

using IHost host = builder.Setup(loggerFactory, withSecrets: false)
    .AddSerilog(null)
    .MapSettings<SystemSettings>("System")
    .Build();

SystemSettings system = host.Services.GetRequiredService<IOptions<SystemSettings>>().Value;
Console.WriteLine($"Settings 'System': SysUserLogin={system.SysUserLogin}, SysUserCourriel={system.SysUserCourriel}");

EmptyApiCall call = new TiersApiCalls().GetAdresses(42, actives: true);
Console.WriteLine($"API call: {call.Method} {call.Endpoint}");

/// <summary>Calls of a tiers API, version 2.</summary>
sealed class TiersApiCalls : BaseApiCallBuilder
{
    /// <summary>
    /// The route keeps a {0} slot; GetAdresses passes version 2.
    /// </summary>
    public TiersApiCalls() : base("api/v{0}/tiers") { }

    public EmptyApiCall GetAdresses(int idTiers, bool actives)
    {
        var call = NewEmptyCall(HttpMethod.Get, 2);
        // For the call above, idTiers 42 adds the segments "42" and "adresses", and actives true
        // becomes the query parameter.
        call.AddPath(idTiers.ToString(), "adresses");
        call.AddParam("actives", actives);
        return call;
    }
}
