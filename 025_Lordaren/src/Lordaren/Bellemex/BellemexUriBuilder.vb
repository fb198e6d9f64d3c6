' Builds absolute links to the read pages of the BELLEMEX web application for enterprises,
' opportunities, locations, geographic places, products and the baf entity. Each shared method
' appends a fixed page name and an id query parameter to the constant base. The identifier is
' appended as given. Each method returns Nothing instead of throwing when the identifier is null
' or empty. The class holds no state, so callers use the shared methods directly.
Imports Lordaren.InterServices

Namespace Lordaren.Bellemex
''' <summary>
''' Classe de construction des urls de la webapp BELLEMEX.
''' </summary>
Public NotInheritable Class BellemexUriBuilder

    ''' <summary>
    ''' Base des URI de la webapp BELLEMEX.
    ''' </summary>
    Private Const _BASE_URI As String = "https://crm-app.example/grc/"

    ''' <summary>
    ''' Initializes a new instance of the BellemexUriBuilder class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' For idEnterprise "123" the result is the base followed by
    ''' read_enterprise.fl?SfwID=null&amp;id=123. For Nothing or "" the result is Nothing, so
    ''' callers must test the result before using it as a link.
    ''' </summary>
    Public Shared Function BuildEnterpriseUri(idEnterprise As String) As Uri

        Return If(String.IsNullOrEmpty(idEnterprise),
                  Nothing,
                  New Uri(_BASE_URI & "read_enterprise.fl?SfwID=null&id=" & idEnterprise))

    End Function


    Public Shared Function BuildOpportunityUri(idOpportunity As String) As Uri

        Return If(String.IsNullOrEmpty(idOpportunity),
                  Nothing,
                  New Uri(_BASE_URI & "read_opportunity.fl?SfwID=null&id=" & idOpportunity))

    End Function

    Public Shared Function BuildLocationUri(idLocation As String) As Uri

        Return If(String.IsNullOrEmpty(idLocation),
                  Nothing,
                  New Uri(_BASE_URI & "read_location.fl?SfwID=null&id=" & idLocation))

    End Function

    ''' <summary>
    ''' The page name here ends with an underscore before ".fl", as does the baf page below, and
    ''' must be kept exactly as written.
    ''' </summary>
    Public Shared Function BuildLieuGeographiqueUri(idLieuGeographique As String) As Uri

        Return If(String.IsNullOrEmpty(idLieuGeographique),
                  Nothing,
                  New Uri(_BASE_URI & "read_lieugeographique_.fl?SfwID=null&id=" & idLieuGeographique))

    End Function

    Public Shared Function BuildProductUri(idProduct As String) As Uri

        Return If(String.IsNullOrEmpty(idProduct),
                  Nothing,
                  New Uri(_BASE_URI & "read_product.fl?SfwID=null&id=" & idProduct))

    End Function

    Public Shared Function BuildBafUri(idBaf As String) As Uri

        Return If(String.IsNullOrEmpty(idBaf),
                  Nothing,
                  New Uri(_BASE_URI & "read_baf_.fl?SfwID=null&id=" & idBaf))

    End Function

End Class
End Namespace
