' Represents one activity period of a herd, with a start date and an optional end date taken from
' a single row. FillEntityFromDataRow fills the three fields. A null end column becomes
' Date.MinValue, which callers must treat as "no end recorded". The write and read overrides keep
' the same order after the base data. Copy goes through CopyCore, reload is refused, and the
' related herd is loaded anew on each access.
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Extensions
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data
Imports GallaTor.FastSerializer
Namespace Belterex
<Serializable()> _
Public NotInheritable Class PeriodeActiviteCheptel
    Inherits DataEntity
    Implements ICopyable(Of PeriodeActiviteCheptel)

#Region "Sous-objets"

    Private _NumeroCheptel As IdentifiantCheptel
    Private _DtDeb As Date
    ''' <summary>
    ''' Date.MinValue here means DACECH was null.
    ''' </summary>
    Private _DtFin As Date

#End Region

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
    ''' Base data first, then identifier, start and end, in the order the reader expects.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)

        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If

        MyBase.InternalSerializeOwnedData(writer, context)

        writer.WriteObject(Me._NumeroCheptel)
        writer.WriteOptimized(Me._DtDeb)
        writer.WriteOptimized(Me._DtFin)

    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)

        If (reader Is Nothing) Then
            Throw New ArgumentNullException("reader")
        End If

        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader
            ' Must match the write order exactly; a mismatch shifts every later value.
            Me._NumeroCheptel = CType(.ReadObject, IdentifiantCheptel)
            Me._DtDeb = .ReadOptimizedDateTime
            Me._DtFin = .ReadOptimizedDateTime
        End With

    End Sub

#End Region

#Region " ICopyable "

    Public Shadows Function Copy() As PeriodeActiviteCheptel Implements ICopyable(Of PeriodeActiviteCheptel).Copy
        ' DirectCast throws InvalidCastException if CopyCore returns another type.
        Return DirectCast(Me.CopyCore, PeriodeActiviteCheptel)
    End Function

#End Region

#Region " Implémentation data entity "

    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            ' Only the start date is included, so two periods of the same herd starting on the
            ' same day give identical text; the date follows the current culture.
            Return Me._NumeroCheptel.ToString + " (" + Me._DtDeb.ToShortDateString + ")"
        End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Période d'activité d'un cheptel"
        End Get
    End Property

    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

        If (dRow Is Nothing) Then
            Throw New ArgumentNullException("dRow")
        End If

        Me._NumeroCheptel = New IdentifiantCheptel(dRow("COPACH").ToString, dRow("NUCHEP").ToString)
        ' No null check: a DBNull DACRCH makes CType throw, so the start date is required.
        Me._DtDeb = CType(dRow("DACRCH"), Date)

        ' A null DACECH gives Date.MinValue instead of an exception.
        Me._DtFin = If(dRow.IsNull("DACECH"), _
                       Date.MinValue, CDate(dRow("DACECH")))


    End Sub

    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
        Get
            MyBase.ThrowNoReloadSupportException()
            Return Nothing
        End Get
    End Property

#End Region

#Region "Propriétés"

    Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
        Get
            Return Me._NumeroCheptel
        End Get
    End Property

    Public ReadOnly Property DateDebutActivite() As Date
        Get
            Return Me._DtDeb
        End Get
    End Property

    Public ReadOnly Property DateFinActivite() As Date
        Get
            Return Me._DtFin
        End Get
    End Property

    ''' <summary>
    ''' Loads the herd on every access without caching it.
    ''' </summary>
    Public ReadOnly Property Cheptel() As Cheptel
        Get
            Return Cheptel.Load(Me._NumeroCheptel)
        End Get
    End Property

#End Region

End Class
End Namespace
