' Holds one subscription option row for a herd, read-only once filled. FillEntityFromDataRow maps
' the columns into private fields. It turns the service code into a label through a shared
' dictionary and the sector code into an agent name through Secteur, falling back to "N/A" when
' either is unknown. Both labels are stored at fill time, so later reference changes do not alter
' existing objects. The FastSerializer write and read overrides must keep the same field order.
' Reload is refused, and the shared dictionary lives until ResetReferences clears it.
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Data.SqlServer
Imports Lordaren.Belterex.Data
Imports GallaTor.FastSerializer

Namespace Belterex
<Serializable()> _
Public NotInheritable Class OptionAboCL
    Inherits BaseObjetSig
    Implements ICopyable(Of OptionAboCL)

#Region " Sous-objets "

    Private _NumeroCheptel As IdentifiantCheptel
    Private _CodeService As String
    Private _LibService As String
    Private _DtDebAbo As Date
    ''' <summary>
    ''' Date.MinValue stands for a null DAFIAD, meaning no end date; LibelleDateFinAbonnement turns
    ''' it into an empty string.
    ''' </summary>
    Private _DtFinAbo As Date
    Private _FermePilote As Boolean
    Private _SecteurCL As String
    Private _LibelleNomAgentCL As String

#End Region

#Region " Champs statiques "

    ''' <summary>
    ''' Shared by every instance and created on first access to ServicesDictionary; ResetReferences
    ''' drops it so the next access rebuilds it.
    ''' </summary>
    Private Shared _DicServices As DictionarySpecialized.ServiceEcelDictionary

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
    ''' Base data goes first, then the fields in a fixed order that InternalDeserializeOwnedData
    ''' reads back one for one; a new field must be added at the same position in both.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)

        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If

        MyBase.InternalSerializeOwnedData(writer, context)

        writer.WriteObject(Me._NumeroCheptel)
        writer.WriteOptimized(Me._CodeService)
        writer.WriteOptimized(Me._LibService)
        writer.WriteOptimized(Me._DtDebAbo)
        writer.WriteOptimized(Me._DtFinAbo)
        ' Written with plain Write, so the reader must use ReadBoolean at this position rather
        ' than an optimized read.
        writer.Write(Me._FermePilote)
        writer.WriteOptimized(Me._SecteurCL)
        writer.WriteOptimized(Me._LibelleNomAgentCL)


    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)

        If (reader Is Nothing) Then
            Throw New ArgumentNullException("reader")
        End If

        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader

            ' Mirrors the write order exactly; reading one field out of place shifts every later
            ' value.
            Me._NumeroCheptel = CType(.ReadObject, IdentifiantCheptel)
            Me._CodeService = .ReadOptimizedString
            Me._LibService = .ReadOptimizedString
            Me._DtDebAbo = .ReadOptimizedDateTime
            Me._DtFinAbo = .ReadOptimizedDateTime
            Me._FermePilote = .ReadBoolean
            Me._SecteurCL = .ReadOptimizedString
            Me._LibelleNomAgentCL = .ReadOptimizedString

        End With

    End Sub

#End Region

#Region " ICopyable "

    Public Shadows Function Copy() As OptionAboCL Implements ICopyable(Of OptionAboCL).Copy
        ' DirectCast throws InvalidCastException if CopyCore returns an object that is not an
        ' OptionAboCL.
        Return DirectCast(CObj(Me.CopyCore), OptionAboCL)
    End Function

#End Region

#Region " Implémentation data entity "

    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            ' Only the placeholder formatting is invariant; ToShortDateString still renders the
            ' start date in the current culture, so the same entity can give different identity
            ' text on different machines.
            Return "{0} [{1} - {2}]".ToFormatInvariant(Me._NumeroCheptel.ToString, Me._CodeService, Me._DtDebAbo.ToShortDateString)
        End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Options abonnements CL"
        End Get
    End Property

    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

        If (dRow Is Nothing) Then
            Throw New ArgumentNullException("dRow")
        End If

        ' The identifier comes from the COPACH and NUCHEP columns, each taken through ToString; a
        ' DBNull column becomes an empty string.
        Me._NumeroCheptel = New IdentifiantCheptel(dRow("COPACH").ToString, dRow("NUCHEP").ToString)
        Me._CodeService = dRow("OPTSER").ToString

        ' Reading ServicesDictionary here builds the shared dictionary on the first row filled;
        ' codes missing from it get "N/A".
        Me._LibService = If(ServicesDictionary.ContainsKey(Me._CodeService), _
                            ServicesDictionary.Item(Me._CodeService).LibRef, _
                            "N/A")

        ' No null check: CDate on a DBNull DADEAD throws InvalidCastException, so the start date
        ' is required.
        Me._DtDebAbo = CDate(dRow("DADEAD"))
        Me._DtFinAbo = If(dRow.IsNull("DAFIAD"), _
                          Date.MinValue, _
                          CDate(dRow("DAFIAD")))

        ' True only when FERPIL is present and its text is exactly "O"; a null or any other value
        ' gives False.
        Me._FermePilote = Not (dRow.IsNull("FERPIL")) AndAlso (dRow("FERPIL").ToString = "O")

        Me._SecteurCL = dRow("SECHCL").ToString
        ' The agent name comes from the controller of the matching sector; a sector unknown to
        ' Secteur.SecteurExists gives "N/A".
        Me._LibelleNomAgentCL = If(Secteur.SecteurExists(Me._SecteurCL), _
                                   Secteur.GetSecteur(Me._SecteurCL).NomControleur, _
                                   "N/A")

    End Sub

    ''' <summary>
    ''' Reloading from the database is not supported; the base helper raises the refusal.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
        Get
            MyBase.ThrowNoReloadSupportException()
            Return Nothing
        End Get
    End Property

#End Region

#Region " Propriétés "

    Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
        Get
            Return Me._NumeroCheptel
        End Get
    End Property

    Public ReadOnly Property CodeService() As String
        Get
            Return Me._CodeService
        End Get
    End Property

    Public ReadOnly Property LibelleService() As String
        Get
            Return Me._LibService
        End Get
    End Property

    Public ReadOnly Property DateDebutAbonnement() As Date
        Get
            Return Me._DtDebAbo
        End Get
    End Property

    Public ReadOnly Property LibelleDateDebutAbonnement() As String
        Get
            ' Date.MinValue is treated as "no date" and shown as an empty string.
            If (Me._DtDebAbo <> Date.MinValue) Then
                Return Me._DtDebAbo.ToShortDateString
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public ReadOnly Property DateFinAbonnement() As Date
        Get
            Return Me._DtFinAbo
        End Get
    End Property

    Public ReadOnly Property LibelleDateFinAbonnement() As String
        Get
            If (Me._DtFinAbo <> Date.MinValue) Then
                Return Me._DtFinAbo.ToShortDateString
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public ReadOnly Property FermePilote() As Boolean
        Get
            Return Me._FermePilote
        End Get
    End Property

    Public ReadOnly Property SecteurCL() As String
        Get
            Return Me._SecteurCL
        End Get
    End Property

    Public ReadOnly Property LibelleNomAgentCL() As String
        Get
            Return Me._LibelleNomAgentCL
        End Get
    End Property

    ''' <summary>
    ''' Calls Cheptel.Load on every access and keeps nothing, so repeated reads repeat the load.
    ''' </summary>
    Public ReadOnly Property Cheptel() As Cheptel
        Get
            Return Cheptel.Load(Me._NumeroCheptel)
        End Get
    End Property

    Public ReadOnly Property EstCetomir() As Boolean
        Get
            ' True only for the two service codes "TS" and "CE"; any other code, including "N/A"
            ' cases, gives False.
            Return (Me._CodeService = "TS") Or (Me._CodeService = "CE")
        End Get
    End Property

    Public Shared ReadOnly Property ServicesDictionary() As DictionarySpecialized.ServiceEcelDictionary
        Get
            ' Filled on demand; after ResetReferences the next read calls NewInstance again and
            ' picks up current reference data.
            If (_DicServices Is Nothing) Then
                _DicServices = DictionarySpecialized.ServiceEcelDictionary.NewInstance
            End If
            Return _DicServices
        End Get
    End Property

    Public Shared Sub ResetReferences()
        _DicServices = Nothing
    End Sub

#End Region

End Class
End Namespace
