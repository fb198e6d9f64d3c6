Imports System.Net

Namespace Lordaren.Progs.Objets.Security
    ''' <summary>
    ''' Works out which site the program runs on from the local host's own addresses. GiveSite
    ''' resolves the host name through DNS and tests each IPv4 address against fixed CIDR blocks.
    ''' Each match is recorded in a set field through AddSite. A fixed priority order then turns
    ''' that set into one site. The set is cleared at the start of each call, so results never carry
    ''' over between calls.
    ''' </summary>
    Public Class SiteExecutionFinder

        ''' <summary>
        ''' Declared as Object, so the Clear, Contains and Add calls on it are bound at run time
        ''' rather than checked at compile time.
        ''' </summary>
        Private ReadOnly _HSetSites As Object = New HashSet(Of SiteExecProg)

        Public Function GiveSite() As SiteExecProg

            Dim Ca67 As NetTools.IPAddressRange = NetTools.IPAddressRange.Parse("10.67.0.0/19")
            Dim Ca68 As NetTools.IPAddressRange = NetTools.IPAddressRange.Parse("10.68.0.0/19")
            Dim AlnofenRange1 As NetTools.IPAddressRange = NetTools.IPAddressRange.Parse("10.108.208.0/22")
            Dim AlnofenRange2 As NetTools.IPAddressRange = NetTools.IPAddressRange.Parse("10.108.252.0/22")
            Dim gds67 As NetTools.IPAddressRange = NetTools.IPAddressRange.Parse("172.25.67.0/24")
            Dim gds68 As NetTools.IPAddressRange = NetTools.IPAddressRange.Parse("172.25.68.0/24")
            Dim homeRange As NetTools.IPAddressRange = NetTools.IPAddressRange.Parse("192.168.16.0/20")

            _HSetSites.Clear()

            ' Any exception from name resolution is not caught here and reaches the caller.
            Dim ipHostEntry As IPHostEntry = Dns.GetHostEntry(Dns.GetHostName())

            For Each address As IPAddress In ipHostEntry.AddressList
                ' Only IPv4 addresses are tested; IPv6 addresses of the host are skipped.
                If address.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                    ' A host with several addresses can match several blocks, so more than one
                    ' site may be collected.
                    If Ca67.Contains(address) Then
                        AddSite(SiteExecProg.CA67)
                    End If
                    If Ca68.Contains(address) Then
                        AddSite(SiteExecProg.CA68)
                    End If
                    ' Both blocks map to the same site, so an address in either one gives
                    ' VpnAlnofen.
                    If AlnofenRange1.Contains(address) Then
                        AddSite(SiteExecProg.VpnAlnofen)
                    End If
                    If AlnofenRange2.Contains(address) Then
                        AddSite(SiteExecProg.VpnAlnofen)
                    End If
                    If gds67.Contains(address) Then
                        AddSite(SiteExecProg.Gds67)
                    End If
                    If gds68.Contains(address) Then
                        AddSite(SiteExecProg.Gds68)
                    End If
                    If homeRange.Contains(address) Then
                        AddSite(SiteExecProg.Home)
                    End If
                End If
            Next

            ' On renvoi en priorité ca67
            If _HSetSites.contains(SiteExecProg.CA67) Then
                Return SiteExecProg.CA67
            ElseIf _HSetSites.contains(SiteExecProg.CA68) Then
                Return SiteExecProg.CA68
            ElseIf _HSetSites.contains(SiteExecProg.Gds67) Then
                Return SiteExecProg.Gds67
            ElseIf _HSetSites.contains(SiteExecProg.Gds68) Then
                Return SiteExecProg.Gds68
            ElseIf _HSetSites.contains(SiteExecProg.VpnAlnofen) Then
                Return SiteExecProg.VpnAlnofen
            ElseIf _HSetSites.contains(SiteExecProg.Home) Then
                Return SiteExecProg.Home
            Else
                ' Reached when no IPv4 address of the host falls in any block.
                Return SiteExecProg.Unknown
            End If

        End Function

        Private Sub AddSite(site As SiteExecProg)
            ' Adding a site already present leaves the set unchanged.
            If Not _HSetSites.Contains(site) Then
                _HSetSites.Add(site)
            End If
        End Sub

    End Class
End Namespace
