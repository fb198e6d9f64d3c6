' Represents one row of the MAJIC elements data as an editable entity. It is loaded through
' progs.sp_get_MAJIC_ELEMENTS and saved through progs.Action_MAJIC_ELEMENTS. Scalar fields are
' filled from a DataRow, written back as stored procedure parameters, and carried through the fast
' serializer in a fixed order. Two child collections, tables and programmations, are loaded lazily
' on first access and saved around the element's own insert, update or delete by the Dependance*
' overrides. Setters raise change notifications only when a value differs, and list changes in
' either child collection are relayed as property changes of the element.
Imports Lordaren.Belterex.Data
Imports GallaTor.Extensions
Imports GallaTor.Data
Imports Lordaren.Elevage.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core
Imports GallaTor.Data.SqlServer
Imports System.ComponentModel
Imports GallaTor.Objets
Imports System.Runtime.Serialization

Namespace MajIC
<Serializable()> _
Public NotInheritable Class Element
    Inherits BelterexUpdatableDataEntity
    Implements ICopyable(Of Element)

#Region "Variables de Membre"
    Private _TypePanel As TypePanel
    Private _Titre As String
    ''' <summary>
    ''' Kept as a Byte but serialized as Int16 and sent to the database as TinyInt; 0 means not
    ''' entered, and validation rejects it.
    ''' </summary>
    Private _NumColonne As Byte
    Private _NumLigne As Byte
    Private _Description As String
    Private _SpGlobaleDebut As String
    Private _DtMajOK As Date
    Private _NbEnr As Integer
    Private _TpsExec As Long
    Private _SpGlobaleFin As String
    Private _ModeRechargement As ModeRechargement

    ''' <summary>
    ''' True once _Tables has been fetched. DependanceUpdateBeforeModifying uses it to skip children
    ''' that were never loaded, and FillEntityFromDataRow resets it to False.
    ''' </summary>
    Private _Loaded_Tables As Boolean
    ''' <summary>
    ''' Because the field is declared WithEvents, assigning a new collection to it moves the
    ''' ListChanged handler to that collection automatically.
    ''' </summary>
    Private WithEvents _Tables As TableCollection

    Private _Loaded_Progs As Boolean
    Private WithEvents _Progs As ProgrammationCollection
#End Region

    ''' <summary>
    ''' Relies on the base CopyCore returning an Element instance.
    ''' </summary>
    Public Function Copy() As Element Implements ICopyable(Of Element).Copy
        Return CType(MyBase.CopyCore(), Element)
    End Function

#Region "Constructeurs"
    ''' <summary>
    ''' These defaults apply only to entities created here; the row and serialization constructors
    ''' take their values from the row or the stream.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        _TypePanel = TypePanel.Fichier
        _ModeRechargement = ModeRechargement.Transactionnel
    End Sub

    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub
#End Region

#Region "Sérialisation / Désérialisation"
    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        MyBase.InternalSerializeOwnedData(writer, context)

        ' Field order must match InternalDeserializeOwnedData exactly, because the stream carries
        ' no field names. Enums go as Int32 and the Byte fields are widened to Int16.
        writer.WriteOptimized(CInt(_TypePanel))
        writer.WriteOptimized(_Titre)
        writer.WriteOptimized(CShort(_NumColonne))
        writer.WriteOptimized(CShort(_NumLigne))
        writer.WriteOptimized(_Description)
        writer.WriteOptimized(_SpGlobaleDebut)
        writer.WriteOptimized(_DtMajOK)
        writer.WriteOptimized(_NbEnr)
        writer.WriteOptimized(_TpsExec)
        writer.WriteOptimized(_SpGlobaleFin)
        writer.WriteOptimized(CInt(_ModeRechargement))

        ' The loaded flags travel with the collections, so a deserialized element does not reload
        ' children it already had. A collection that was never loaded is written as Nothing with
        ' its flag False and is loaded on next access.
        writer.Write(_Loaded_Tables)
        writer.WriteObject(_Tables)
        writer.Write(_Loaded_Progs)
        writer.WriteObject(_Progs)
    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
        If reader Is Nothing Then Throw New ArgumentNullException("reader")

        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader
            _TypePanel = CType(.ReadOptimizedInt32(), TypePanel)
            _Titre = .ReadOptimizedString
            ' CByte narrows the value back; it fits because it was a Byte when it was written.
            _NumColonne = CByte(.ReadOptimizedInt16())
            _NumLigne = CByte(.ReadOptimizedInt16())
            _Description = .ReadOptimizedString()
            _SpGlobaleDebut = .ReadOptimizedString()
            _DtMajOK = .ReadOptimizedDateTime()
            _NbEnr = .ReadOptimizedInt32()
            _TpsExec = .ReadOptimizedInt64()
            _SpGlobaleFin = .ReadOptimizedString()
            _ModeRechargement = CType(.ReadOptimizedInt32, ModeRechargement)

            _Loaded_Tables = .ReadBoolean()
            _Tables = CType(.ReadObject(), TableCollection)
            _Loaded_Progs = .ReadBoolean()
            _Progs = CType(.ReadObject(), ProgrammationCollection)
        End With
    End Sub
#End Region

#Region "Méthodes de 'UpdatableDataEntity'"
    ''' <summary>
    ''' Rereads the row for the current key from the database.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
        Get
            Return ReadData(Me.IdElement)
        End Get
    End Property

    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

        ' The key is stored first, so IdElement reflects the row being read.
        SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdElement")))
        _TypePanel = CType(CInt(dRow("TypePanel")), TypePanel)
        ' TitreLabel takes precedence, TitreElement is the fallback, and an empty string is used
        ' when both are null.
        If Not dRow.IsNull("TitreLabel") Then
            _Titre = dRow("TitreLabel").ToString
        ElseIf Not dRow.IsNull("TitreElement") Then
            _Titre = dRow("TitreElement").ToString
        Else
            _Titre = String.Empty
        End If
        _NumColonne = CByte(dRow("NumColonne"))
        _NumLigne = CByte(dRow("NumLigne"))
        _Description = If(Not dRow.IsNull("Description"), dRow("Description").ToString, String.Empty)
        _SpGlobaleDebut = If(Not dRow.IsNull("ProcDebut"), dRow("ProcDebut").ToString, String.Empty)
        ' A null DtMaj leaves Nothing, which for a VB Date is Date.MinValue.
        _DtMajOK = If(Not dRow.IsNull("DtMaj"), CDate(dRow("DtMaj")), Nothing)
        _NbEnr = If(Not dRow.IsNull("NbEnr"), CInt(dRow("NbEnr")), 0)
        _TpsExec = If(Not dRow.IsNull("TpsExec"), CLng(dRow("TpsExec")), 0)
        _SpGlobaleFin = If(Not dRow.IsNull("ProcFin"), dRow("ProcFin").ToString, String.Empty)
        _ModeRechargement = CType(CInt(dRow("ModeRechargement")), ModeRechargement)

        ' Cleared so that both child collections are reloaded from the database on next access, in
        ' line with the refreshed row.
        _Loaded_Tables = False
        _Loaded_Progs = False
    End Sub

    ''' <summary>
    ''' Enregistrement par progs.Action_MAJIC_ELEMENTS. Le titre unique alimente TitreLabel et
    ''' TitreElement (coupé à ses 7 caractères) ; une insertion relit l'IdElement créé.
    ''' </summary>
    Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
        ' InputOutput: on insert the parameter is sent as DBNull and the procedure returns the new
        ' key in it; in other modes it carries the current IdElement.
        Dim pIdElement As New Microsoft.Data.SqlClient.SqlParameter("@IdElement", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdElement))}
        ' TypePanel is sent in a Char(1) as the text of its numeric value, so an enum value of 2
        ' becomes "2"; ModeRechargement goes as a TinyInt. ProcessEntityWithUpdateResults turns
        ' the execution result into the returned success flag.
        Dim ok As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "progs.Action_MAJIC_ELEMENTS",
            New Microsoft.Data.SqlClient.SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
            pIdElement,
            New Microsoft.Data.SqlClient.SqlParameter("@TypePanel", SqlDbType.Char, 1) With {.Value = FillParameter(CStr(CInt(_TypePanel)))},
            New Microsoft.Data.SqlClient.SqlParameter("@TitreLabel", SqlDbType.VarChar, 15) With {.Value = FillParameter(_Titre)},
            New Microsoft.Data.SqlClient.SqlParameter("@TitreElement", SqlDbType.VarChar, 7) With {.Value = FillParameter(_Titre)},
            New Microsoft.Data.SqlClient.SqlParameter("@NumColonne", SqlDbType.TinyInt) With {.Value = FillParameter(_NumColonne)},
            New Microsoft.Data.SqlClient.SqlParameter("@NumLigne", SqlDbType.TinyInt) With {.Value = FillParameter(_NumLigne)},
            New Microsoft.Data.SqlClient.SqlParameter("@Description", SqlDbType.VarChar, 50) With {.Value = FillParameter(_Description)},
            New Microsoft.Data.SqlClient.SqlParameter("@ProcDebut", SqlDbType.VarChar, 100) With {.Value = FillParameter(_SpGlobaleDebut)},
            New Microsoft.Data.SqlClient.SqlParameter("@ProcFin", SqlDbType.VarChar, 100) With {.Value = FillParameter(_SpGlobaleFin)},
            New Microsoft.Data.SqlClient.SqlParameter("@DtMaj", SqlDbType.DateTime) With {.Value = FillParameter(_DtMajOK)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbEnr", SqlDbType.Int) With {.Value = FillParameter(_NbEnr)},
            New Microsoft.Data.SqlClient.SqlParameter("@TpsExec", SqlDbType.BigInt) With {.Value = FillParameter(_TpsExec)},
            New Microsoft.Data.SqlClient.SqlParameter("@ModeRechargement", SqlDbType.TinyInt) With {.Value = FillParameter(CByte(_ModeRechargement))}))
        ' The output parameter is read only after a successful insert; it then becomes the
        ' entity's key.
        If ok AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdElement.Value))
        Return ok
    End Function

    ''' <summary>
    ''' Checks stop at the first missing value, so one attempt shows a single warning, in the order
    ''' title, then column, then row.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
        MyBase.OnValidating(e)
        If e Is Nothing Then Throw New ArgumentNullException("e")

        If String.IsNullOrEmpty(_Titre) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le titre de l'élément est obligatoire !")
            e.Validated = False
            Exit Sub
        End If

        If _NumColonne = 0 Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le numéro de colonne est obligatoire !")
            e.Validated = False
            Exit Sub
        End If

        If _NumLigne = 0 Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le numéro de ligne est obligatoire !")
            e.Validated = False
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Cette méthode supprime égalements toutes les tables et programmations associées.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        ' Reading Tables and Programmations loads them when needed, so DeleteAll acts on the
        ' children stored in the database and not only on those already in memory. The children
        ' are handled before the base deletion.
        Tables.DeleteAll()
        Programmations.DeleteAll()
        Return MyBase.Delete
    End Function

    ''' <summary>
    ''' Each child not marked deleted receives the element's key in CodeElement before being saved.
    ''' The first failed save returns False, and the base step is then skipped.
    ''' </summary>
    Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
        'Les entités de tables liées à l'entité parente, si elles ont été modifiées, sont enregistrées.
        For Each obj As Table In Me.Tables
            If obj.DataState <> DataState.Deleted Then
                obj.CodeElement = Me.IdElement
                If Not obj.SaveToDatabase() Then Return False
            End If
        Next

        'Les entités de programmation liées à l'entité parente, si elles ont été modifiées, sont enregistrées.
        For Each obj As Programmation In Me.Programmations
            If obj.DataState <> DataState.Deleted Then
                obj.CodeElement = Me.IdElement
                If Not obj.SaveToDatabase() Then Return False
            End If
        Next

        Return MyBase.DependanceUpdateAfterAdding()
    End Function

    Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
        'Si elles sont instanciées et ont été modifiées, on enregistre les entités du contenu lié (car si on a supprimé un élément de la liste en mode MAG, il faut tout de même le supprimer de la base !)
        If _Loaded_Tables Then
            If Not Tables Is Nothing AndAlso Tables.IsDirty Then
                If Not Tables.SaveToDatabase() Then Return False
            End If
        End If

        ' The same rule applies to programmations: an unloaded collection is left untouched.
        If _Loaded_Progs Then
            If Not Programmations Is Nothing AndAlso Programmations.IsDirty Then
                If Not Programmations.SaveToDatabase() Then Return False
            End If
        End If

        Return MyBase.DependanceUpdateBeforeModifying()
    End Function

    Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
        ' Unlike the modify path, this goes through the properties, so the collections are loaded
        ' if needed. Only dirty collections are saved, and a failed save returns False before the
        ' base step runs.
        If Not Tables Is Nothing Then
            If Tables.IsDirty AndAlso Not Tables.SaveToDatabase() Then Return False
        End If

        If Not Programmations Is Nothing Then
            If Programmations.IsDirty AndAlso Not Programmations.SaveToDatabase() Then Return False
        End If

        Return MyBase.DependanceUpdateBeforeDeleting()
    End Function
#End Region

#Region "Propriétés"
    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            ' The key rendered with invariant number formatting, so this entity is identified
            ' independently of culture.
            Return Me.IdElement.ToNumberInvariantString
        End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Element MAJIC"
        End Get
    End Property

    Public ReadOnly Property IdElement() As Integer
        Get
            ' Cast from the base key, which FillEntityFromDataRow sets and a successful insert
            ' updates.
            Return CInt(Me.DatabasePrimaryKeyValue)
        End Get
    End Property

    Public Property TypePanel() As TypePanel
        Get
            Return _TypePanel
        End Get
        Set(ByVal value As TypePanel)
            ' Setters compare with Object.Equals, so assigning an unchanged value raises no
            ' notification; the same pattern is repeated for every writable property.
            If Not Object.Equals(_TypePanel, value) Then
                OnPropertyChanging("TypePanel")
                _TypePanel = value
                OnPropertyChanged("TypePanel")
            End If
        End Set
    End Property

    Public Property Titre() As String
        Get
            Return _Titre
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_Titre, value) Then
                OnPropertyChanging("Titre")
                _Titre = value
                OnPropertyChanged("Titre")
            End If
        End Set
    End Property

    Public Property NumColonne() As Byte
        Get
            Return _NumColonne
        End Get
        Set(ByVal value As Byte)
            If Not Object.Equals(_NumColonne, value) Then
                OnPropertyChanging("NumColonne")
                _NumColonne = value
                OnPropertyChanged("NumColonne")
            End If
        End Set
    End Property

    Public Property NumLigne() As Byte
        Get
            Return _NumLigne
        End Get
        Set(ByVal value As Byte)
            If Not Object.Equals(_NumLigne, value) Then
                OnPropertyChanging("NumLigne")
                _NumLigne = value
                OnPropertyChanged("NumLigne")
            End If
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_Description, value) Then
                OnPropertyChanging("Description")
                _Description = value
                OnPropertyChanged("Description")
            End If
        End Set
    End Property

    Public Property ProcGlobaleDebut() As String
        Get
            Return _SpGlobaleDebut
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_SpGlobaleDebut, value) Then
                OnPropertyChanging("ProcGlobaleDebut")
                _SpGlobaleDebut = value
                OnPropertyChanged("ProcGlobaleDebut")
            End If
        End Set
    End Property

    Public Property DateMajOk() As Date
        Get
            Return _DtMajOK
        End Get
        Set(ByVal value As Date)
            If Not Object.Equals(_DtMajOK, value) Then
                OnPropertyChanging("DateMajOk")
                _DtMajOK = value
                OnPropertyChanged("DateMajOk")
            End If
        End Set
    End Property

    Public Property NombreEnregristrements() As Integer
        Get
            Return _NbEnr
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(_NbEnr, value) Then
                OnPropertyChanging("NombreEnregristrements")
                _NbEnr = value
                OnPropertyChanged("NombreEnregristrements")
            End If
        End Set
    End Property

    Public Property TicksExecution() As Long
        Get
            Return _TpsExec
        End Get
        Set(ByVal value As Long)
            If Not Object.Equals(_TpsExec, value) Then
                ' Both names are notified because DureeExecution is derived from _TpsExec.
                OnPropertyChanging("TicksExecution", "DureeExecution")
                _TpsExec = value
                OnPropertyChanged("TicksExecution", "DureeExecution")
            End If
        End Set
    End Property

    Public ReadOnly Property DureeExecution() As String
        Get
            ' Ticks are 100-nanosecond units, so 10,000,000 gives a one-second TimeSpan before
            ' ToDurationString formats it; 0 shows "N/A".
            Return If(_TpsExec <> 0, New TimeSpan(_TpsExec).ToDurationString(), "N/A")
        End Get
    End Property

    Public Property ProcGlobaleFin() As String
        Get
            Return _SpGlobaleFin
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_SpGlobaleFin, value) Then
                OnPropertyChanging("ProcGlobaleFin")
                _SpGlobaleFin = value
                OnPropertyChanged("ProcGlobaleFin")
            End If
        End Set
    End Property

    Public ReadOnly Property Tables() As TableCollection
        Get
            ' The first read triggers a database load; later reads return the cached collection.
            LoadRelatedTables()
            Return _Tables
        End Get
    End Property

    Public ReadOnly Property Programmations() As ProgrammationCollection
        Get
            LoadRelatedProgrammations()
            Return _Progs
        End Get
    End Property

    Public Property ModeRechargement() As ModeRechargement
        Get
            Return _ModeRechargement
        End Get
        Set(ByVal value As ModeRechargement)
            If Not Object.Equals(_ModeRechargement, value) Then
                OnPropertyChanging("ModeRechargement")
                _ModeRechargement = value
                OnPropertyChanged("ModeRechargement")
            End If
        End Set
    End Property
#End Region

#Region "Méthodes partagées"
    Private Shared Function ReadData(ByVal idElement As Integer) As DataRow
        ' A new worker instance is created for each call.
        Dim sqlWorker As SqlServerWorker = BelterexDataWorker.NewInstance
        Dim params(0) As Microsoft.Data.SqlClient.SqlParameter

        params(0) = New Microsoft.Data.SqlClient.SqlParameter("@IdElement", idElement)
        Return sqlWorker.GetDataRow(CommandType.StoredProcedure, "progs.sp_get_MAJIC_ELEMENTS", params)
    End Function

    ''' <summary>
    ''' Returns Nothing when the procedure returns no row; otherwise it builds the entity from that
    ''' row at row position 1.
    ''' </summary>
    Public Shared Function Load(ByVal idElement As Integer) As Element
        Dim dRow As DataRow = ReadData(idElement)

        If Not dRow Is Nothing Then
            Return New Element(dRow, 1)
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "Méthodes privées"
    Private Sub LoadRelatedTables()
        If Not _Loaded_Tables Then
            ' A Nothing result from Load is replaced with an empty collection, so this path never
            ' leaves _Tables as Nothing.
            _Tables = TableCollection.Load(Me)
            If _Tables Is Nothing Then _Tables = TableCollection.NewInstance()
            ' Set even when nothing was found, so an element with no children does not query the
            ' database again.
            _Loaded_Tables = True
        End If
    End Sub

    Private Sub LoadRelatedProgrammations()
        If Not _Loaded_Progs Then
            _Progs = ProgrammationCollection.Load(Me)
            If _Progs Is Nothing Then _Progs = ProgrammationCollection.NewInstance()
            _Loaded_Progs = True
        End If
    End Sub

    ''' <summary>
    ''' Relays list edits as a change of the Tables property; GetElementIsProcessingMajSync decides
    ''' whether OnPropertyChangedWithKeepDatastate or a plain OnPropertyChanged is used.
    ''' </summary>
    Private Sub _Tables_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles _Tables.ListChanged
        If GetElementIsProcessingMajSync(e) Then
            OnPropertyChangedWithKeepDatastate("Tables")
        Else
            OnPropertyChanged("Tables")
        End If
    End Sub

    ''' <summary>
    ''' Applies the same relay to the programmation list, reported under the Programmations name.
    ''' </summary>
    Private Sub _Progs_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles _Progs.ListChanged
        If GetElementIsProcessingMajSync(e) Then
            OnPropertyChangedWithKeepDatastate("Programmations")
        Else
            OnPropertyChanged("Programmations")
        End If
    End Sub
#End Region
End Class
End Namespace
