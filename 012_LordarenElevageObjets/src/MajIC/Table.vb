' Persisted entity describing one table handled by the update. It holds the parent element code,
' the start, load and end procedures, the deletion mode with its optional SQL, and the last run's
' date, record count and execution ticks. Rows are read and written through stored procedures:
' FillEntityFromDataRow maps a row into fields, and InternalSaveEntityToDatabase sends them back,
' reading the new key after an insert. The parent Element and the InstructionsSql collection are
' loaded lazily, each guarded by a loaded flag that also travels through the fast serializer. The
' base class's dependence hooks save the instructions around the table's own add, update or
' delete.
Imports Lordaren.Belterex.Data
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient
Imports System.ComponentModel
Imports System.Runtime.Serialization

#Region " Table "

Namespace MajIC

    ''' -----------------------------------------------------------------------------
    ''' Project	 : Lordaren.Elevage.Objets
    ''' Class	 : MajIC.Table
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Représente une table dans la liste des tables qui sont effacées et rechargées lors de la MAJ
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    <Serializable()>
    Public NotInheritable Class Table
        Inherits BelterexUpdatableDataEntity
        Implements ICopyable(Of Table)

#Region " Attributes "

        ''' <summary>
        ''' Code de l'élément
        ''' </summary>
        Private _CdElement As Integer

        ''' <summary>
        ''' Titre de l'élément dans l'onglet de gestion du serveur
        ''' </summary>
        Private _TitreTable As String

        ''' <summary>
        ''' Procédure de début de mise à jour de la table
        ''' </summary>
        Private _SpDebut As String

        ''' <summary>
        ''' Nom de la table locale
        ''' </summary>
        Private _NomTableLocale As String

        ''' <summary>
        ''' Mode d'effacement de la table lord de la mise à jour
        ''' </summary>
        Private _ModeEffacement As ModeEffacement

        ''' <summary>
        ''' Commande SQL d'effacement des données de la table locale (si effacement par SQL)
        ''' </summary>
        Private _SqlEffacement As String

        ''' <summary>
        ''' Procédure de chargement de la table
        ''' </summary>
        Private _SpChargement As String

        ''' <summary>
        ''' Procédure de fin de mise à jour de la table
        ''' </summary>
        Private _SpFin As String

        ''' <summary>
        ''' Date de dernière Mise à jour OK
        ''' </summary>
        Private _DtMajOK As Date

        ''' <summary>
        ''' Nombre d'enregistrements chargés la dernière fois
        ''' </summary>
        Private _NbEnr As Integer

        ''' <summary>
        ''' Ticks d'execution lors de la dernière mise à jour
        ''' </summary>
        Private _TpsExec As Long

        ''' <summary>
        ''' Element parent
        ''' </summary>
        Private _Loaded_Element As Boolean
        ''' <summary>
        ''' Cached parent element. Its flag is cleared when the row is filled and when CodeElement
        ''' changes. The flag is set only when a load returns an element, so a missing element is
        ''' queried again on each access.
        ''' </summary>
        Private _Element As Element

        ''' <summary>
        ''' Instructions SQL supplémentaires exécutées après le chargement de la table en local et avant la dépublication
        ''' </summary>
        Private _Loaded_InstructionsSql As Boolean
        ''' <summary>
        ''' Declared WithEvents so that list changes inside the collection surface as an
        ''' InstructionsSql property change on the table.
        ''' </summary>
        Private WithEvents _InstructionsSql As InstructionSqlCollection

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Constructeur public sans paramètre
        ''' </summary>
        Public Sub New()
            ' Builds an empty entity. Fields keep their defaults until set, so ModeEffacement
            ' starts at its default value.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur privé à partir d'une ligne de données
        ''' </summary>
        ''' <param name="dRow">Ligne de données à partir de laquelle charger l'entité</param>
        ''' <param name="rowPosition">Position de la ligne dans le tableau d'entités appelant (Si chargement dans une collection)</param>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Used by Load, which passes position 1 for a single row.
            MyBase.New(dRow, rowPosition)
        End Sub

#End Region

#Region " Serialization "

        ''' <summary>
        ''' Constructeur privé de désérialisation
        ''' </summary>
        ''' <param name="info"></param>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("vbnet", "ua0001")>
        Private Sub New(
            ByVal info As System.Runtime.Serialization.SerializationInfo,
            ByVal context As System.Runtime.Serialization.StreamingContext)
            ' All state is restored by the base, which hands the owned part to
            ' InternalDeserializeOwnedData.
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Serializes the object
        ''' </summary>
        ''' <param name="info">info</param>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(
            info As System.Runtime.Serialization.SerializationInfo,
            context As StreamingContext)

            ' Adds nothing of its own; the entity's fields are written by
            ' InternalSerializeOwnedData.
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' InternalSerializeOwnedData
        ''' </summary>
        ''' <param name="writer"></param>
        Protected Overrides Sub InternalSerializeOwnedData(
            ByVal writer As SerializationWriter,
            ByVal context As Object)

            If (writer Is Nothing) Then
                Throw New ArgumentNullException("writer")
            End If

            ' The base data goes first, then the fields, in an order that
            ' InternalDeserializeOwnedData must mirror exactly. Adding, removing or reordering a
            ' field on one side only shifts every later value on read.
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_CdElement)

            writer.WriteOptimized(_TitreTable)
            writer.WriteOptimized(_SpDebut)
            writer.WriteOptimized(_NomTableLocale)

            ' The enum is written as Int32 and cast back to ModeEffacement on read.
            writer.WriteOptimized(CType(_ModeEffacement, Int32))
            writer.WriteOptimized(_SqlEffacement)

            writer.WriteOptimized(_SpChargement)
            writer.WriteOptimized(_SpFin)

            writer.WriteOptimized(_DtMajOK)

            writer.WriteOptimized(_NbEnr)
            writer.WriteOptimized(_TpsExec)

            ' Each loaded flag is written just before its object, so a deserialized copy knows
            ' whether the related data were already fetched. Without the flag, it would hit the
            ' database again.
            writer.Write(_Loaded_Element)
            writer.WriteObject(_Element)

            writer.Write(_Loaded_InstructionsSql)
            writer.WriteObject(_InstructionsSql)

        End Sub

        ''' <summary>
        ''' InternalDeserializeOwnedData
        ''' </summary>
        ''' <param name="reader"></param>
        Protected Overrides Sub InternalDeserializeOwnedData(
          ByVal reader As SerializationReader,
          ByVal context As Object)

            If (reader Is Nothing) Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader

                ' Reads use the same types and order as the writes: Int32, three strings, Int32
                ' enum, two strings, a date, Int32, Int64, then flag and object twice.
                _CdElement = .ReadOptimizedInt32

                _TitreTable = .ReadOptimizedString
                _SpDebut = .ReadOptimizedString
                _NomTableLocale = .ReadOptimizedString

                _ModeEffacement = CType(.ReadOptimizedInt32, ModeEffacement)
                _SqlEffacement = .ReadOptimizedString

                _SpChargement = .ReadOptimizedString
                _SpFin = .ReadOptimizedString

                _DtMajOK = .ReadOptimizedDateTime

                _NbEnr = .ReadOptimizedInt32
                _TpsExec = .ReadOptimizedInt64

                _Loaded_Element = .ReadBoolean
                ' The object is cast back to its declared type; this works only if the writer
                ' stored an Element or nothing in this slot.
                _Element = CType(.ReadObject(), Element)

                _Loaded_InstructionsSql = .ReadBoolean
                _InstructionsSql = CType(.ReadObject(), InstructionSqlCollection)

            End With

        End Sub

#End Region

#Region " Copy "

        ''' <summary>
        ''' Copie l'objet courant dans un nouvel objet indépendant
        ''' </summary>
        ''' <returns>Copie de l'objet courant</returns>
        Public Shadows Function Copy() As Table Implements ICopyable(Of Table).Copy
            ' The copy comes from the base CopyCore. Shadows hides the base Copy so callers get a
            ' typed Table.
            Return CType(CopyCore(), Table)
        End Function

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Reload datarow from database
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                ' Re-reads this entity's row using the current IdTable.
                Return ReadData(IdTable)
            End Get
        End Property

        ''' <summary>
        ''' Fill entity from datarow
        ''' </summary>
        ''' <param name="dRow">Datarow</param>
        ''' <param name="rowPosition">position in DataTable.DataRows collection</param>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            If (dRow Is Nothing) Then
                Throw New ArgumentNullException("dRow")
            End If

            ' The IdTable column becomes the primary key, which IdTable then exposes.
            SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdTable")))

            _CdElement = CInt(dRow("CdElement"))
            _TitreTable = dRow("TitreTable").ToString
            ' Nullable columns are normalised: missing procedures and SQL become empty strings, a
            ' missing DtMaj becomes Date.MinValue, and missing counts become 0. The Libelle and
            ' DureeExecution properties display those sentinels as "N/A".
            _SpDebut = If(dRow.IsNull("ProcDebut"), String.Empty, dRow("ProcDebut").ToString)

            _NomTableLocale = dRow("NomTableLocale").ToString
            ' The column value is cast directly to the enum; saving sends it back as a TinyInt.
            _ModeEffacement = CType(dRow("ModeEffacement"), ModeEffacement)
            _SqlEffacement = If(dRow.IsNull("SqlEffacement"), String.Empty, dRow("SqlEffacement").ToString)

            _SpChargement = dRow("ProcChargement").ToString
            _SpFin = If(dRow.IsNull("ProcFin"), String.Empty, dRow("ProcFin").ToString)

            _DtMajOK = If(dRow.IsNull("DtMaj"), Date.MinValue, CDate(dRow("DtMaj")))

            _NbEnr = If(dRow.IsNull("NbEnr"), 0, CInt(dRow("NbEnr")))
            _TpsExec = If(dRow.IsNull("TpsExec"), 0, CLng(dRow("TpsExec")))

            ' Clears the element cache so the next Element read matches the freshly loaded
            ' CdElement.
            _Loaded_Element = False
        End Sub

        ''' <summary>
        ''' Enregistrement par progs.Action_MAJIC_TABLES ; une insertion relit l'IdTable créé.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' InputOutput parameter. In insert mode it is sent as DBNull and the procedure returns
            ' the new key in it; otherwise it carries the existing IdTable.
            Dim pIdTable As New SqlParameter("@IdTable", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(IdTable))}
            ' Success is decided by ProcessEntityWithUpdateResults from the procedure's outcome.
            ' The declared VarChar sizes (30, 100, 1000) bound what each text field can carry.
            Dim ok As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "progs.Action_MAJIC_TABLES",
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdTable,
                New SqlParameter("@CdElement", SqlDbType.Int) With {.Value = FillParameter(_CdElement)},
                New SqlParameter("@TitreTable", SqlDbType.VarChar, 30) With {.Value = FillParameter(_TitreTable)},
                New SqlParameter("@ProcDebut", SqlDbType.VarChar, 100) With {.Value = FillParameter(_SpDebut)},
                New SqlParameter("@ProcChargement", SqlDbType.VarChar, 100) With {.Value = FillParameter(_SpChargement)},
                New SqlParameter("@SqlEffacement", SqlDbType.VarChar, 1000) With {.Value = FillParameter(_SqlEffacement)},
                New SqlParameter("@NomTableLocale", SqlDbType.VarChar, 30) With {.Value = FillParameter(_NomTableLocale)},
                New SqlParameter("@ProcFin", SqlDbType.VarChar, 100) With {.Value = FillParameter(_SpFin)},
                New SqlParameter("@DtMaj", SqlDbType.DateTime) With {.Value = FillParameter(_DtMajOK)},
                New SqlParameter("@NbEnr", SqlDbType.Int) With {.Value = FillParameter(_NbEnr)},
                New SqlParameter("@TpsExec", SqlDbType.BigInt) With {.Value = FillParameter(_TpsExec)},
                New SqlParameter("@ModeEffacement", SqlDbType.TinyInt) With {.Value = FillParameter(CByte(_ModeEffacement))}))
            ' Only a successful insert copies the returned key into the entity.
            ' DependanceUpdateAfterAdding then reads that IdTable to attach the instructions.
            If ok AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdTable.Value))
            Return ok
        End Function

        ''' <summary>
        ''' Validation globale avant sauvegarde de l'objet
        ''' </summary>
        ''' <param name="e">Arguments de l'évènement de validation</param>
        Protected Overrides Sub OnValidating(e As ValidatingEventArgs)
            ' The base validation runs first. The checks below stop at the first failure, so each
            ' save attempt shows a single warning and sets Validated to False.
            MyBase.OnValidating(e)

            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If

            ' A zero element code is accepted only when the table is marked ToBeDeleted.
            If ((_CdElement = 0) And (Not Me.DataState = GallaTor.Objets.Core.DataState.ToBeDeleted)) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code de l'élément rattaché est obligatoire !")
                e.Validated = False
                Return
            End If

            If (String.IsNullOrEmpty(_TitreTable)) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le nom de la table est obligatoire !")
                e.Validated = False
                Return
            End If

            If (_ModeEffacement = ModeEffacement.Inconnu) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le mode d'effacement doit être défini !")
                e.Validated = False
                Return
            End If

            ' Deletion SQL is required only in EffacementParSql mode. For example, an empty
            ' SqlEffacement with any other defined mode passes.
            If (String.IsNullOrEmpty(_SqlEffacement) And _ModeEffacement = ModeEffacement.EffacementParSql) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La requête d'effacement de la table locale est obligatoire si l'effacement de la table locale est règlé sur 'EffacementParSql' !")
                e.Validated = False
                Return
            End If

            If (String.IsNullOrEmpty(_NomTableLocale)) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le nom de la table locale est obligatoire !")
                e.Validated = False
                Return
            End If

            If (String.IsNullOrEmpty(_SpChargement)) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La procédure de chargement obligatoire !")
                e.Validated = False
                Return
            End If

        End Sub

        ''' <summary>
        ''' Dependance update after current object is added
        ''' </summary>
        ''' <returns>TRUE if success, FALSE if failed</returns>
        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean

            ' Each instruction not in the Deleted state is stamped with the table's new IdTable
            ' and saved on its own. The first failed save returns False, skipping the remaining
            ' instructions and the base hook.
            For Each instruction As InstructionSql In InstructionsSql
                If (instruction.DataState <> GallaTor.Objets.Core.DataState.Deleted) Then
                    instruction.CodeTable = IdTable
                    If (Not instruction.SaveToDatabase()) Then
                        Return False
                    End If
                End If
            Next

            Return MyBase.DependanceUpdateAfterAdding()
        End Function

        ''' <summary>
        ''' Dependance update before current object is updated
        ''' </summary>
        ''' <returns>TRUE if success, FALSE if failed</returns>
        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
            ' Only an already loaded, non-empty reference and a dirty collection trigger a save.
            ' Updating the table therefore never forces the instructions to load.
            If (_Loaded_InstructionsSql) Then
                If (InstructionsSql IsNot Nothing) Then
                    If (InstructionsSql.IsDirty) Then
                        If (Not InstructionsSql.SaveToDatabase()) Then
                            Return False
                        End If
                    End If
                End If
            End If

            ' The base hook runs only after the instructions were saved or left untouched.
            Return MyBase.DependanceUpdateBeforeModifying
        End Function

        ''' <summary>
        ''' Dependance update before current object is deleted
        ''' </summary>
        ''' <returns>TRUE if success, FALSE if failed</returns>
        Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean

            ' Reading InstructionsSql here loads the collection if needed, unlike the update path.
            If (InstructionsSql IsNot Nothing) Then
                If (InstructionsSql.IsDirty) Then
                    If (Not InstructionsSql.SaveToDatabase()) Then
                        Return False
                    End If
                End If
            End If

            Return MyBase.DependanceUpdateBeforeDeleting
        End Function

        ''' <summary>
        ''' Delete object
        ''' </summary>
        ''' <returns>True if success, false if failure</returns>
        Public Overrides Function Delete() As Boolean
            ' The getter loads the instructions if needed, and DeleteAll is applied to them before
            ' the table's own deletion starts.
            InstructionsSql.DeleteAll()

            Return MyBase.Delete()
        End Function

        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' The business identity is the numeric IdTable as a string.
                Return IdTable.ToNumberInvariantString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Table MAJIC"
            End Get
        End Property

#End Region

#Region " Properties "

        Public ReadOnly Property IdTable As Integer
            Get
                ' Reflects the primary key set by FillEntityFromDataRow or by a successful insert.
                Return CInt(DatabasePrimaryKeyValue)
            End Get
        End Property

        Public Property CodeElement() As Integer
            Get
                Return _CdElement
            End Get
            Set(ByVal Value As Integer)
                ' Like every setter here, it raises Changing, assigns, then raises Changed, and
                ' does nothing when the value is unchanged.
                If Not Object.Equals(_CdElement, Value) Then
                    OnPropertyChanging("CodeElement")
                    _CdElement = Value
                    ' A new element code invalidates the cached parent, so the next Element read
                    ' loads the matching element.
                    _Loaded_Element = False
                    OnPropertyChanged("CodeElement")
                End If
            End Set
        End Property

        Public Property TitreTable() As String
            Get
                Return _TitreTable
            End Get
            Set(ByVal Value As String)
                If Not Object.Equals(_TitreTable, Value) Then
                    OnPropertyChanging("TitreTable")
                    _TitreTable = Value
                    OnPropertyChanged("TitreTable")
                End If
            End Set
        End Property

        Public Property ProcDebut() As String
            Get
                Return _SpDebut
            End Get
            Set(ByVal Value As String)
                If Not Object.Equals(_SpDebut, Value) Then
                    OnPropertyChanging("ProcDebut")
                    _SpDebut = Value
                    OnPropertyChanged("ProcDebut")
                End If
            End Set
        End Property

        Public Property ProcChargement() As String
            Get
                Return _SpChargement
            End Get
            Set(ByVal Value As String)
                If Not Object.Equals(_SpChargement, Value) Then
                    OnPropertyChanging("ProcChargement")
                    _SpChargement = Value
                    OnPropertyChanged("ProcChargement")
                End If
            End Set
        End Property

        Public Property NomTableLocale() As String
            Get
                Return _NomTableLocale
            End Get
            Set(ByVal Value As String)
                If Not Object.Equals(_NomTableLocale, Value) Then
                    OnPropertyChanging("NomTableLocale")
                    _NomTableLocale = Value
                    OnPropertyChanged("NomTableLocale")
                End If
            End Set
        End Property

        Public Property ModeEffacement As ModeEffacement
            Get
                Return _ModeEffacement
            End Get
            Set(ByVal Value As ModeEffacement)
                If (Not Object.Equals(_ModeEffacement, Value)) Then
                    OnPropertyChanging("ModeEffacement")
                    _ModeEffacement = Value
                    OnPropertyChanged("ModeEffacement")
                End If
            End Set
        End Property

        Public Property SqlEffacement() As String
            Get
                Return _SqlEffacement
            End Get
            Set(ByVal Value As String)
                If (Not Object.Equals(_SqlEffacement, Value)) Then
                    OnPropertyChanging("SqlEffacement")
                    _SqlEffacement = Value
                    OnPropertyChanged("SqlEffacement")
                End If
            End Set
        End Property

        Public Property ProcFin() As String
            Get
                Return _SpFin
            End Get
            Set(ByVal Value As String)
                If Not Object.Equals(_SpFin, Value) Then
                    OnPropertyChanging("ProcFin")
                    _SpFin = Value
                    OnPropertyChanged("ProcFin")
                End If
            End Set
        End Property

        Public Property DateMajOk() As Date
            Get
                Return _DtMajOK
            End Get
            Set(ByVal Value As Date)
                If Not Object.Equals(_DtMajOK, Value) Then
                    ' LibelleMajOk is derived from this date, so it is announced together with it.
                    OnPropertyChanging("DateMajOk", "LibelleMajOk")
                    _DtMajOK = Value
                    OnPropertyChanged("DateMajOk", "LibelleMajOk")
                End If
            End Set
        End Property

        Public ReadOnly Property LibelleMajOk() As String
            Get
                ' Example: a date of 5 March at 14:30:00 shows as the short date, a space, then
                ' the long time in the current culture. Date.MinValue, the value set for a NULL
                ' column, shows "N/A".
                If (_DtMajOK <> Date.MinValue) Then
                    Return (_DtMajOK.ToShortDateString + " " + _DtMajOK.ToLongTimeString)
                Else
                    Return "N/A"
                End If
            End Get
        End Property

        Public Property NombreEnregristrements() As Integer
            Get
                Return _NbEnr
            End Get
            Set(ByVal Value As Integer)
                If Not Object.Equals(_NbEnr, Value) Then
                    OnPropertyChanging("NombreEnregristrements", "LibelleNombreEnregristrements")
                    _NbEnr = Value
                    OnPropertyChanged("NombreEnregristrements", "LibelleNombreEnregristrements")
                End If
            End Set
        End Property

        Public ReadOnly Property LibelleNombreEnregristrements() As String
            Get
                ' Zero shows "N/A", so a run that loaded no rows looks the same as one never
                ' recorded.
                If (_NbEnr <> 0) Then
                    Return _NbEnr.ToNumberString
                Else
                    Return "N/A"
                End If
            End Get
        End Property

        Public Property TicksExecution() As Long
            Get
                Return _TpsExec
            End Get
            Set(ByVal Value As Long)
                If Not Object.Equals(_TpsExec, Value) Then
                    OnPropertyChanging("TicksExecution", "DureeExecution")
                    _TpsExec = Value
                    OnPropertyChanged("TicksExecution", "DureeExecution")
                End If
            End Set
        End Property

        Public ReadOnly Property DureeExecution() As String
            Get
                ' The value is in TimeSpan ticks of 100 ns, e.g. 600,000,000 ticks give 60 seconds
                ' before formatting by ToDurationString.
                If (_TpsExec <> 0) Then
                    Return New TimeSpan(_TpsExec).ToDurationString
                Else
                    Return "N/A"
                End If
            End Get
        End Property

        Public ReadOnly Property Element() As Element
            Get
                ' Loads on first access, or reloads while no element has been found for the
                ' current code.
                LoadRelatedElement()
                Return _Element
            End Get
        End Property

        ''' <summary>
        ''' Instructions SQL supplémentaires exécutées après le chargement de la table en local et avant la dépublication
        ''' </summary>
        Public ReadOnly Property InstructionsSql As InstructionSqlCollection
            Get
                ' Lazy load. After the first access this never returns Nothing, because an empty
                ' instance replaces a missing result.
                LoadRelatedInstructionsSql()
                Return _InstructionsSql
            End Get
        End Property

#End Region

#Region " Relationships "

        ''' <summary>
        ''' Charge l'élément de configuration parent auquel est rattachée la table
        ''' </summary>
        Private Sub LoadRelatedElement()
            If (Not _Loaded_Element) Then
                ' The element is fetched by the stored code; a failed lookup leaves the flag
                ' False.
                _Element = Element.Load(_CdElement)

                If (_Element IsNot Nothing) Then
                    _Loaded_Element = True
                End If

            End If
        End Sub

        ''' <summary>
        ''' Charge les instructions SQL supplémentaires qui sont exécutées lors de la mise à jour de la-table
        ''' </summary>
        Private Sub LoadRelatedInstructionsSql()
            If (Not _Loaded_InstructionsSql) Then
                ' Loading by this table and falling back to an empty collection lets callers add
                ' instructions to a table that has none yet.
                _InstructionsSql = InstructionSqlCollection.Load(Me)
                If (_InstructionsSql Is Nothing) Then
                    _InstructionsSql = InstructionSqlCollection.NewInstance
                End If

                ' The flag is set in both cases, so later reads never query the database again for
                ' this instance.
                _Loaded_InstructionsSql = True
            End If
        End Sub

        'Si modification des instructions dans la collection...
        Private Sub _InstructionsSql_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles _InstructionsSql.ListChanged
            ' GetElementIsProcessingMajSync inspects the change. When it returns True, the
            ' KeepDatastate variant of the notification is raised; otherwise the usual one is.
            If (GetElementIsProcessingMajSync(e)) Then
                OnPropertyChangedWithKeepDatastate("InstructionsSql")
            Else
                OnPropertyChanged("InstructionsSql")
            End If
        End Sub

#End Region

#Region " Shared "

        Private Shared Function ReadData(ByVal idTable As Integer) As DataRow
            ' A single-row read through the progs.sp_get_MAJIC_TABLES procedure, keyed by IdTable.
            ' It serves both Load and ReloadDataRow.
            Return BelterexDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "progs.sp_get_MAJIC_TABLES",
                                         New SqlParameter("@IdTable", idTable))
        End Function

        Public Shared Function Load(ByVal idTable As Integer) As Table
            Dim dRow As DataRow = ReadData(idTable)
            ' Returns Nothing when no row matches the id; otherwise the entity is built from the
            ' row at position 1.
            If (dRow IsNot Nothing) Then
                Return New Table(dRow, 1)
            Else
                Return Nothing
            End If
        End Function

#End Region

    End Class

End Namespace

#End Region
