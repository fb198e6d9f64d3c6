' Exposes a Cheptel row as an entity for the annual bovine contribution extraction. It adds no
' fields and changes only the business type label, the copy type and the reload behaviour. Both
' constructors are private (DataRow and deserialization), and reloading from the source row is
' refused.
Option Explicit On
Option Strict On

Imports Lordaren.Elevage.Objets
Imports GallaTor.Objets
Imports GallaTor.Objets.Core

Namespace Facturation.Objets.Extractions
<Serializable()> _
Public NotInheritable Class CotisationAnnuelle
    Inherits Elevage.Objets.Belterex.Cheptel
    Implements ICopyable(Of CotisationAnnuelle)

    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub
    Public Shadows Function Copy() As CotisationAnnuelle Implements ICopyable(Of CotisationAnnuelle).Copy
        Return DirectCast(MyBase.CopyCore, CotisationAnnuelle)
    End Function

    ''' <summary>
    ''' Calls ThrowNoReloadSupportException instead of supplying a row; the Return Nothing runs only
    ''' if that call returns.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
        Get
            ThrowNoReloadSupportException()
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Delegates entirely to the Cheptel fill; no extra columns are read here.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        MyBase.FillEntityFromDataRow(dRow, rowPosition)
    End Sub

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Cheptel à facturer en cotisation annuelle bovine"
        End Get
    End Property

End Class
End Namespace
