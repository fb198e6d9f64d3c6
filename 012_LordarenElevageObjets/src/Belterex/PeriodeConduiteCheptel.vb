' Represents a herd management period. All column mapping and stored fields come from
' BasePeriodeConduiteCheptel, and its serialization override only writes the base data. This class
' adds the type label, a typed Copy, a refusal to reload and a Detenteur property built from the
' base's PaysDetenteur and NumDetenteur.
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Extensions
Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Namespace Belterex
<Serializable()> _
Public NotInheritable Class PeriodeConduiteCheptel
    Inherits BasePeriodeConduiteCheptel
    Implements ICopyable(Of PeriodeConduiteCheptel)

#Region " Constructeurs "

    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Int32)
        MyBase.New(dRow, rowPosition)
    End Sub

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)

    End Sub

    <SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        MyBase.GetObjectData(info, context)

    End Sub

#End Region

#Region " FastSerializer "

    ''' <summary>
    ''' This class adds no fields, so only base data is written; reading is left entirely to the
    ''' base class.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)

        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If

        MyBase.InternalSerializeOwnedData(writer, context)

    End Sub

#End Region

#Region " ICopyable "

    Public Shadows Function Copy() As PeriodeConduiteCheptel Implements ICopyable(Of PeriodeConduiteCheptel).Copy
        ' DirectCast throws InvalidCastException if CopyCore returns another type.
        Return DirectCast(Me.CopyCore, PeriodeConduiteCheptel)
    End Function

#End Region

#Region " Implémentation data entity "

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Période de conduite d'un cheptel"
        End Get
    End Property

    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Int32)

        ' Every column is mapped by the base class; nothing is read here.
        MyBase.FillEntityFromDataRow(dRow, rowPosition)

    End Sub

    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
        Get
            MyBase.ThrowNoReloadSupportException()
            Return Nothing
        End Get
    End Property

#End Region

#Region " Propriétés "

    Public ReadOnly Property Detenteur() As Detenteur
        Get
            ' Loads the holder on every access from the base's country and number values, without
            ' caching.
            Return Detenteur.Load(Me.PaysDetenteur, Me.NumDetenteur)
        End Get
    End Property

#End Region

End Class
End Namespace
