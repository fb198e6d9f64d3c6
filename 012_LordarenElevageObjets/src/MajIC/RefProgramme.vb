' Represents one program reference, keyed by its program id, with a description and a lazily
' loaded collection of programmations. Load reads a single row through ReadData and hands it to
' the private row constructor. FillEntityFromDataRow copies the id and description from a row and
' clears the lazy-load state. Programmations then loads its children on first access. The fast
' serializer writes and reads the loaded flag and the collection along with the scalar fields. Any
' change in the collection is raised as a Programmations property change, and Delete removes the
' children before the entity itself.
Option Strict On
Option Explicit On

Imports System.ComponentModel

Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core

Imports Lordaren.Elevage.Objets.MajIC

Namespace MajIC
<Serializable()> _
Public NotInheritable Class RefProgramme
    Inherits BelterexUpdatableDataEntity
    Implements GallaTor.Objets.Core.ICopyable(Of RefProgramme)

#Region " Attributes "

    Private _IDProg As String
    Private _Description As String

    Private _Loaded_Progs As Boolean
    ''' <summary>
    ''' Declared WithEvents so that _Progs_ListChanged is rewired to whatever collection is assigned
    ''' here, whether by lazy loading, by a row refill or by deserialization.
    ''' </summary>
    Private WithEvents _Progs As ProgrammationCollection

#End Region

#Region " Constructors "

    Public Sub New()
        ' Protection du constructeur par défaut.
    End Sub
    ''' <summary>
    ''' Load always passes 1 as rowPosition; the value is only forwarded to the base constructor.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub

#Region " Constructeurs protégés requis pour la sérialisation binaire "

    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)

    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)

    End Sub

#Region " Serialisation  "


    ''' <summary>
    ''' The write order here must match the read order in InternalDeserializeOwnedData exactly, base
    ''' data first, or every later field is read from the wrong position.
    ''' </summary>
    Protected Overloads Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        MyBase.InternalSerializeOwnedData(writer, context)

        With writer
            .WriteOptimized(_IDProg)
            .WriteOptimized(_Description)
            .Write(_Loaded_Progs)
            .WriteObject(_Progs)
        End With

    End Sub

    ''' <summary>
    ''' Reads the fields back in the order they were written; _Progs comes back Nothing when it was
    ''' never loaded before serialization.
    ''' </summary>
    Protected Overloads Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)

        If reader Is Nothing Then
            Throw New ArgumentNullException("reader")
        End If

        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader
            _IDProg = .ReadOptimizedString
            _Description = .ReadOptimizedString
            _Loaded_Progs = .ReadBoolean
            _Progs = DirectCast(.ReadObject(), ProgrammationCollection)
        End With

    End Sub
#End Region

#End Region

#End Region

#Region " Methods "

    Public Shadows Function Copy() As RefProgramme Implements ICopyable(Of RefProgramme).Copy
        Return DirectCast(MyBase.CopyCore, RefProgramme)
    End Function

    ''' <summary>
    ''' Reloads by the current IdProgramme, so after the id property is changed a refresh reads the
    ''' row of the new id.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
        Get
            Return ReadData(Me.IdProgramme)
        End Get
    End Property

    ''' <summary>
    ''' A DBNull IdProg becomes an empty string through ToString. Clearing _Loaded_Progs and _Progs
    ''' makes the next Programmations access query the children again instead of keeping those of an
    ''' earlier row.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        If (dRow Is Nothing) Then
            Throw New ArgumentNullException("dRow")
        End If
        _IDProg = dRow("IdProg").ToString
        _Description = If(dRow.IsNull("Description"), String.Empty, dRow("Description").ToString)

        _Loaded_Progs = False
        _Progs = Nothing
    End Sub

    ''' <summary>
    ''' Base validation runs first. A Nothing or empty description then shows a warning and sets
    ''' e.Validated to False.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
        MyBase.OnValidating(e)
        If (e Is Nothing) Then
            Throw New ArgumentNullException("e")
        End If

        If String.IsNullOrEmpty(_Description) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La description du programme est obligatoire !")
            e.Validated = False
            Return
        End If
    End Sub

    ''' <summary>
    ''' Going through the Programmations property forces the children to load, so DeleteAll reaches
    ''' them even if they were never read; they are deleted before the base deletion, whose result
    ''' is returned.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Programmations.DeleteAll()
        Return MyBase.Delete
    End Function

#End Region

#Region " Properties "

    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            Return _IDProg
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Programme MAJIC"
        End Get
    End Property

    Public Property IdProgramme() As String
        Get
            Return _IDProg
        End Get
        Set(ByVal value As String)
            ' Object.Equals also copes with Nothing on either side, so assigning an equal value,
            ' including Nothing over Nothing, raises no change events.
            If (Not Object.Equals(_IDProg, value)) Then
                OnPropertyChanging("IdProgramme")
                _IDProg = value
                OnPropertyChanged("IdProgramme")
            End If
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            If (Not Object.Equals(_Description, value)) Then
                OnPropertyChanging("Description")
                _Description = value
                OnPropertyChanged("Description")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The first access reads from the database; later accesses return the cached collection.
    ''' </summary>
    Public ReadOnly Property Programmations() As ProgrammationCollection
        Get
            LoadRelatedProgrammations()
            Return _Progs
        End Get
    End Property

    Private Sub LoadRelatedProgrammations()
        If (Not _Loaded_Progs) Then
            ' When Load returns Nothing, an empty new collection is used instead, so the getter
            ' hands back an empty collection rather than Nothing.
            _Progs = ProgrammationCollection.Load(Me, False)
            If (_Progs Is Nothing) Then
                _Progs = ProgrammationCollection.NewInstance
            End If
            _Loaded_Progs = True
        End If
    End Sub

    Private Sub _Progs_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles _Progs.ListChanged
        ' The flag read from the event args chooses between OnPropertyChangedWithKeepDatastate and
        ' the plain OnPropertyChanged notification.
        If (GallaTor.Objets.Core.UpdatableDataEntity.GetElementIsProcessingMajSync(e)) Then
            OnPropertyChangedWithKeepDatastate("Programmations")
        Else
            OnPropertyChanged("Programmations")
        End If
    End Sub

#End Region

#Region " Shared Members "

#Region " Data access "

    Private Shared Function ReadData(ByVal sIdProg As String) As DataRow
        Dim data As GallaTor.Data.SqlServer.SqlServerWorker = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance
        Return data.GetDataRow(CommandType.StoredProcedure, _
                                            "progs.sp_get_MAJIC_PROG_REF", _
                                            New Microsoft.Data.SqlClient.SqlParameter("@IdProg", sIdProg))
    End Function

#End Region

#Region " Loaders "

    ''' <summary>
    ''' Returns Nothing when the procedure yields no row for the id.
    ''' </summary>
    Public Shared Function Load(ByVal sIdProg As String) As RefProgramme
        Dim dr As DataRow = ReadData(sIdProg)
        If (dr IsNot Nothing) Then
            Return New RefProgramme(dr, 1)
        End If
        Return Nothing
    End Function

#End Region

#End Region

End Class
End Namespace
