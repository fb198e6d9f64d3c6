/*
 * Determines the execution site from the local machine's IPv4 addresses. GiveSite resolves the
 * host's own addresses through DNS, tests each one against fixed address ranges and collects every
 * matching site in a set held as a field. A fixed priority order then picks a single site, and
 * Unknown is returned when nothing matched. The set is cleared at the start of each call, so no
 * earlier result carries over.
 */
namespace Lordaren.Hosting;

using System.Net;
using System.Net.Sockets;
using NetTools;

/// <summary>
/// En fonction de l'adresse IP recherche le site d'exécution
/// </summary>
public class SiteExecutionFinder
{
    private readonly HashSet<SiteExecProg> _hSetSites = new HashSet<SiteExecProg>();

    /// <summary>
    /// Trouve le site d'exécution en fonction de l'adresse IP
    /// </summary>
    /// <returns>Le site d'exécution</returns>
    public SiteExecProg GiveSite()
    {
        // Liste des adressesIP par site
        var plage67 = IPAddressRange.Parse("10.67.0.0/19");
        var plage68 = IPAddressRange.Parse("10.68.0.0/19");
        // Both VPN ranges map to the same site, so a VPN address from either block gives
        // VpnAlnofen.
        var plageVpn67 = IPAddressRange.Parse("10.108.208.0/22");
        var plageVpn68 = IPAddressRange.Parse("10.108.252.0/22");
        var plageGds67 = IPAddressRange.Parse("172.25.67.0/24");
        var plageGds68 = IPAddressRange.Parse("172.25.68.0/24");
        var plageHome = IPAddressRange.Parse("192.168.16.0/20");

        _hSetSites.Clear();

        // Only the addresses DNS returns for the local host name are examined; a failed lookup
        // throws from here.
        var host = Dns.GetHostEntry(Dns.GetHostName());

        foreach (IPAddress addresse in host.AddressList)
        {
            // IPv6 addresses are skipped because every range tested is IPv4.
            if (addresse.AddressFamily != AddressFamily.InterNetwork)
            {
                continue;
            }
            else
            {
                // Each address is tested against every range, and different addresses can add
                // different sites; the priority order below settles which one wins.
                if (plage67.Contains(addresse))
                {
                    AddSite(SiteExecProg.CA67);
                }

                if (plage68.Contains(addresse))
                {
                    AddSite(SiteExecProg.CA68);
                }

                if (plageVpn67.Contains(addresse))
                {
                    AddSite(SiteExecProg.VpnAlnofen);
                }

                if (plageVpn68.Contains(addresse))
                {
                    AddSite(SiteExecProg.VpnAlnofen);
                }

                if (plageGds67.Contains(addresse))
                {
                    AddSite(SiteExecProg.Gds67);
                }

                if (plageGds68.Contains(addresse))
                {
                    AddSite(SiteExecProg.Gds68);
                }

                if (plageHome.Contains(addresse))
                {
                    AddSite(SiteExecProg.Home);
                }
            }
        }

        // S'il est à 67, on sait qu'il n'est plus vraiment ailleurs
        if (_hSetSites.Contains(SiteExecProg.CA67))
        {
            return SiteExecProg.CA67;
        }
        else if (_hSetSites.Contains(SiteExecProg.CA68))
        {
            return SiteExecProg.CA68;
        }
        else if (_hSetSites.Contains(SiteExecProg.Gds67))
        {
            return SiteExecProg.Gds67;
        }
        else if (_hSetSites.Contains(SiteExecProg.Gds68))
        {
            return SiteExecProg.Gds68;
        }
        else if (_hSetSites.Contains(SiteExecProg.VpnAlnofen))
        {
            return SiteExecProg.VpnAlnofen;
        }
        else if (_hSetSites.Contains(SiteExecProg.Home))
        {
            return SiteExecProg.Home;
        }
        else
        {
            // Reached when no IPv4 address fell in any range, including a host that returns only
            // IPv6 addresses.
            return SiteExecProg.Unknown;
        }
    }

    private void AddSite(SiteExecProg site)
    {
        // A site already present is left as it is, so the set holds each site at most once.
        if (_hSetSites.Contains(site))
        {
            return;
        }

        _hSetSites.Add(site);
    }
}
