' Holds, loads, saves and serializes the CVO totals attached to one parent document, split into
' eight species buckets. Each bucket carries a unit total, HT, VAT, TTC and a piece count. The
' parent can be an invoice, a bordereau, an ATM bordereau, an ATM bordereau detail line, an ATM
' debt-transfer bordereau or a contribution. The typed constructors copy totals from a live
' parent, while FillEntityFromDataRow rebuilds them from a row whose non-null reference column
' fixes the type and external code. InternalSaveEntityToDatabase writes everything through one
' stored procedure. IntegrerModificationParent later re-syncs the totals from that same parent
' with change notifications, and the parent object is loaded lazily to show its date and label and
' to save it first when it is dirty.
Imports System.Runtime.Serialization
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core.SqlServer
Imports Microsoft.Data.SqlClient

Namespace Objets

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Partie <b>commune</b> des Bilans C.V.O :<br/>
    ''' <list type="bullet">
    ''' <item>Facture de bordereau ATM</item>
    ''' </list>
    ''' <para>
    ''' <b>Voir aussi</b> :
    ''' </para>
    ''' <list type="bullet">
    '''     <item><see cref="BordereauAtm">BordereauAtm</see></item>
    '''     <item><see cref="BordereauAtmDetail">BordereauAtmDetail</see></item>
    '''     <item><see cref="BordereauTransDetteAtm">BordereauTransDetteAtm</see></item>
    ''' </list>
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    <Serializable()>
    Public MustInherit Class BaseBilanCvo
        Inherits SqlServerUpdatableDataEntity
        Implements IEntityCvo


#Region " Attributs "

        ''' <summary>
        ''' Kind of parent document this bilan belongs to. It selects which reference column is
        ''' written on save and read on load, the text in LibelleTypePiece, and the loader chosen in
        ''' LoadRelatedElement and LoadInfoPiece.
        ''' </summary>
        Private _TypeBilanCvo As TypeBilanCvo
        ''' <summary>
        ''' Identifier of the parent in the table implied by _TypeBilanCvo. Zero means it was never
        ''' set, and OnValidating refuses the record in that case.
        ''' </summary>
        Private _CdExterne As Int32


        ''' <summary>
        ''' _DtPiece and _LibellePiece are a cache filled once by LoadInfoPiece, and
        ''' _LoadedInfoPiece marks it as filled. All three are serialized, so a deserialized copy
        ''' keeps its date and label without fetching the parent again.
        ''' </summary>
        Private _DtPiece As DateTime
        Private _LibellePiece As String
        Private _LoadedInfoPiece As Boolean

        ''' <summary>
        ''' Taken from the parent totals in the constructors and in
        ''' IntegrerModificationParentInternal, but forced to True when read from a row. IsDirty
        ''' relies on it to decide whether an added or modified bilan needs writing.
        ''' </summary>
        Private _HasCvo As Boolean

        ''' <summary>
        ''' One MontantCvo per species bucket. InitVarMontants gives each a fresh instance first,
        ''' then InitializeCVO replaces them with whatever objects the parent totals return.
        ''' FillEntityFromDataRow instead writes into the fresh instances.
        ''' </summary>
        Private _Bovin As MontantCvo
        Private _ForfaitBovin As MontantCvo
        Private _Ovin As MontantCvo
        Private _Caprin As MontantCvo
        Private _OvinCaprin As MontantCvo
        Private _ForfaitOC As MontantCvo
        Private _Equin As MontantCvo
        Private _Volaille As MontantCvo

        ''' <summary>
        ''' _Element and _ElementTransfert are the live parent objects. They are excluded from
        ''' serialization, and WithEvents routes their DataStateChanged events to
        ''' Elements_DataStateChanged. Every constructor and LoadRelatedElement set at most one of
        ''' the two.
        ''' </summary>
        <NonSerialized()>
        Private WithEvents _Element As IElementBordereauAtm
        ''' <summary>
        ''' Says whether LoadRelatedElement has already decided the parent links. It is False after
        ''' FillEntityFromDataRow and after deserialization, so the parent is fetched on first
        ''' access to Element or ElementTransDette.
        ''' </summary>
        <NonSerialized()>
        Private _Loaded_Element As Boolean
        <NonSerialized()>
        Private WithEvents _ElementTransfert As IElementTransfertDetteAtm

#End Region

        ''' <summary>
        ''' Gives every bucket its own new instance so getters, display properties and
        ''' FillEntityFromDataRow never meet Nothing before totals are copied or read.
        ''' </summary>
        Private Sub InitVarMontants()
            _Bovin = New MontantCvo
            _ForfaitBovin = New MontantCvo
            _Ovin = New MontantCvo
            _Caprin = New MontantCvo
            _OvinCaprin = New MontantCvo
            _ForfaitOC = New MontantCvo
            _Equin = New MontantCvo
            _Volaille = New MontantCvo
        End Sub
        ''' <summary>
        ''' Constructor for subclasses that fill the bilan themselves. Type and external code keep
        ''' their default values, and with a code of 0 the record fails OnValidating until it is
        ''' set.
        ''' </summary>
        Protected Sub New()
            InitVarMontants()
        End Sub
        ''' <summary>
        ''' Binds the bilan to an invoice: the invoice id becomes the external code and the invoice
        ''' itself is kept as the already-loaded _Element. Because of that, LoadRelatedElement never
        ''' reloads it. The totals come from the BilanCvo of the invoice's articles.
        ''' </summary>
        Protected Sub New(ByVal parent As Facture)
            InitVarMontants()

            ' InitVarMontants has already run, so a Nothing parent throws before any parent member
            ' is read, with the buckets in place.
            If parent Is Nothing Then Throw New ArgumentNullException("parent")

            _CdExterne = parent.IdFacture
            _TypeBilanCvo = TypeBilanCvo.Facture

            _Element = parent
            _Loaded_Element = True
            _ElementTransfert = Nothing

            ' InitializeCVO overwrites the buckets created above with the parent's figures,
            ' without raising change events.
            InitializeCVO(parent.Articles.BilanCvo)
        End Sub

        ''' <summary>
        ''' Binds the bilan to a contribution, keeping it in _ElementTransfert rather than _Element,
        ''' so DependanceUpdate* saves it through the transfer link. The totals come from the
        ''' BilanCvo of ArticlesTous.
        ''' </summary>
        Protected Sub New(ByVal parent As Cotisation)
            InitVarMontants()

            If parent Is Nothing Then Throw New ArgumentNullException("parent")

            _CdExterne = parent.IdComplementCotisation
            _TypeBilanCvo = TypeBilanCvo.Cotisation

            _Element = Nothing
            _Loaded_Element = True
            _ElementTransfert = parent

            InitializeCVO(parent.ArticlesTous.BilanCvo)
        End Sub
        ''' <summary>
        ''' Binds the bilan to a bordereau kept as _Element. Its totals are the BilanCvo of the
        ''' bordereau's invoices.
        ''' </summary>
        Protected Sub New(ByVal parent As Bordereau)
            InitVarMontants()

            If parent Is Nothing Then Throw New ArgumentNullException("parent")

            _CdExterne = parent.IdBordereau
            _TypeBilanCvo = TypeBilanCvo.Bordereau

            _Element = parent
            _Loaded_Element = True
            _ElementTransfert = Nothing

            InitializeCVO(parent.Factures.BilanCvo)
        End Sub

        ''' <summary>
        ''' An ATM bordereau is not kept as a parent object, so the DependanceUpdate* methods never
        ''' save it and LoadInfoPiece loads it by code. Its totals are built by adding the invoices'
        ''' and the bordereaux' BilanCvo into a new TotalCvo, then copying that sum in.
        ''' </summary>
        Protected Sub New(ByVal parent As BordereauAtm)
            InitVarMontants()

            If parent Is Nothing Then Throw New ArgumentNullException("parent")

            _CdExterne = parent.IdBordereauAtm
            _TypeBilanCvo = TypeBilanCvo.BordereauAtm

            _Element = Nothing
            _Loaded_Element = True
            _ElementTransfert = Nothing

            Dim total As New TotalCvo
            total.AddCvo(parent.Factures.BilanCvo, True)
            total.AddCvo(parent.Bordereaux.BilanCvo, True)
            InitializeCVO(total)

        End Sub


        ''' <summary>
        ''' Detail line: the totals are those of the owning ATM bordereau for the detail's Annee
        ''' only, through TotalCvoPourAnnee. Two details of the same ATM bordereau with different
        ''' years therefore get different figures.
        ''' </summary>
        Protected Sub New(ByVal parent As BordereauAtmDetail)
            InitVarMontants()

            If parent Is Nothing Then Throw New ArgumentNullException("parent")

            _CdExterne = parent.IdBordereauAtmDetail
            _TypeBilanCvo = TypeBilanCvo.BordereauAtmDetail

            _Element = Nothing
            _Loaded_Element = True
            _ElementTransfert = Nothing

            InitializeCVO(parent.BordereauAtm.TotalCvoPourAnnee(parent.Annee))
        End Sub

        ''' <summary>
        ''' Debt-transfer bordereau: the parent is not kept, and the totals are the BilanCvo of its
        ''' contributions.
        ''' </summary>
        Protected Sub New(ByVal parent As BordereauTransDetteAtm)
            InitVarMontants()

            If parent Is Nothing Then Throw New ArgumentNullException("parent")

            _CdExterne = parent.IdBordereauTransDetteAtm
            _TypeBilanCvo = TypeBilanCvo.BordereauTransfertDetteAtm

            _Element = Nothing
            _Loaded_Element = True
            _ElementTransfert = Nothing

            InitializeCVO(parent.Cotisations.BilanCvo)
        End Sub

        ''' <summary>
        ''' Builds the entity from a database row through the base constructor. No parent object is
        ''' attached, so parent links are resolved later on demand.
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Same as the row constructor above, forwarding the extra flag to the base class
        ''' unchanged.
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer, ByVal bNoDatastateChangeToPersistant As Boolean)
            MyBase.New(dRow, rowPosition, bNoDatastateChangeToPersistant)
        End Sub


        ''' <summary>
        ''' Copies HasCvo and all eight buckets from any totals source in one step, with no
        ''' PropertyChanging or PropertyChanged calls. That suits construction, whereas later
        ''' updates go through IntegrerModificationParentInternal, which notifies each change.
        ''' </summary>
        Private Sub InitializeCVO(ByVal parent As ITotauxCvo)
            With parent
                _HasCvo = .HasCvo
                _Bovin = .CvoBovin
                _ForfaitBovin = .CvoForfaitBovin
                _Ovin = .CvoOvin
                _Caprin = .CvoCaprin
                _OvinCaprin = .CvoOvinCaprin
                _ForfaitOC = .CvoForfaitOC
                _Equin = .CvoEquin
                _Volaille = .CvoVolaille
            End With
        End Sub

#Region " Sérialisation "

        'Cf. http://stackoverflow.com/questions/3462877/serialization-in-derived-classes
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Adds no field reading of its own; the fields of this class are read back in
            ' InternalDeserializeOwnedData.
            MyBase.New(info, context)

        End Sub

        ''' <summary>
        ''' Adds nothing beyond the base data, matching the serialization constructor above.
        ''' </summary>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes this class's state after the base data in a fixed order: the type as an integer,
        ''' then the external code, the cached date and label, and the two flags. The eight buckets
        ''' follow. InternalDeserializeOwnedData reads the same sequence with matching reader calls,
        ''' so any insertion or reordering must be made identically in both methods, or every later
        ''' value shifts.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(CInt(_TypeBilanCvo))
            writer.WriteOptimized(_CdExterne)
            writer.WriteOptimized(_DtPiece)
            writer.WriteOptimized(_LibellePiece)
            writer.Write(_LoadedInfoPiece)
            writer.Write(_HasCvo)

            ' Bucket order is Bovin, ForfaitBovin, Ovin, Caprin, OvinCaprin, ForfaitOC, Equin,
            ' Volaille, and the reader expects exactly this order.
            writer.WriteObject(_Bovin)
            writer.WriteObject(_ForfaitBovin)

            writer.WriteObject(_Ovin)
            writer.WriteObject(_Caprin)
            writer.WriteObject(_OvinCaprin)
            writer.WriteObject(_ForfaitOC)

            writer.WriteObject(_Equin)
            writer.WriteObject(_Volaille)

        End Sub

        ''' <summary>
        ''' Mirror of InternalSerializeOwnedData: each value is read with the reader call that
        ''' matches the writer call used for it.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' The type is restored from its integer. A value with no matching member still
                ' converts without error, then shows the error label and takes the default
                ' branches in the loaders.
                _TypeBilanCvo = CType(.ReadOptimizedInt32, TypeBilanCvo)
                _CdExterne = .ReadOptimizedInt32

                _DtPiece = .ReadOptimizedDateTime
                _LibellePiece = .ReadOptimizedString
                _LoadedInfoPiece = .ReadBoolean
                _HasCvo = .ReadBoolean

                _Bovin = CType(.ReadObject, MontantCvo)
                _ForfaitBovin = CType(.ReadObject, MontantCvo)

                _Ovin = CType(.ReadObject, MontantCvo)
                _Caprin = CType(.ReadObject, MontantCvo)
                _OvinCaprin = CType(.ReadObject, MontantCvo)
                _ForfaitOC = CType(.ReadObject, MontantCvo)

                _Equin = CType(.ReadObject, MontantCvo)
                _Volaille = CType(.ReadObject, MontantCvo)

                ' The parent object was not serialized, so the link is cleared and marked
                ' unloaded. The next access to Element reloads it from the type and code.
                _Loaded_Element = False
                _Element = Nothing

            End With
        End Sub


#End Region

#Region " Propriétés CVO "

        Public ReadOnly Property TypePiece() As TypeBilanCvo Implements IEntityCvo.TypePiece
            Get
                Return _TypeBilanCvo
            End Get
        End Property

        ''' <summary>
        ''' Display label for the parent type; both NonDefini and any unlisted value give the same
        ''' error marker.
        ''' </summary>
        Public ReadOnly Property LibelleTypePiece() As String Implements IEntityCvo.LibelleTypePiece
            Get
                Select Case _TypeBilanCvo
                    Case TypeBilanCvo.Facture
                        Return "Facture"
                    Case TypeBilanCvo.Bordereau
                        Return "Bordereau"
                    Case TypeBilanCvo.BordereauAtm
                        Return "Bordereau reversement A.T.M"
                    Case TypeBilanCvo.BordereauTransfertDetteAtm
                        Return "Bordereau Transfert Dette A.T.M"
                    Case TypeBilanCvo.Cotisation
                        Return "Cotisation"
                    Case TypeBilanCvo.BordereauAtmDetail
                        Return "Bordereau A.T.M (Détail)"
                    Case TypeBilanCvo.NonDefini
                        Return "## ERROR ##"
                    Case Else
                        Return "## ERROR ##"
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Triggers the one-time lazy load of the parent's date. When the type is NonDefini or the
        ''' parent is not found, the value already held is returned: the default date on a fresh
        ''' object, or a deserialized value.
        ''' </summary>
        Public ReadOnly Property DatePiece() As DateTime Implements IEntityCvo.DatePiece
            Get
                LoadInfoPiece()
                Return _DtPiece
            End Get
        End Property

        ''' <summary>
        ''' Same lazy load for the parent's label. If the parent is not found, it stays Nothing on a
        ''' fresh object.
        ''' </summary>
        Public ReadOnly Property LibellePiece() As String Implements IEntityCvo.LibellePiece
            Get
                LoadInfoPiece()
                Return _LibellePiece
            End Get
        End Property

        Public ReadOnly Property HasCvo() As Boolean Implements IEntityCvo.HasCvo
            Get
                Return _HasCvo
            End Get
        End Property

        Public ReadOnly Property CvoBovin() As MontantCvo Implements IEntityCvo.CvoBovin
            Get
                Return _Bovin
            End Get
        End Property

        Public ReadOnly Property CvoForfaitBovin() As MontantCvo Implements IEntityCvo.CvoForfaitBovin
            Get
                Return _ForfaitBovin
            End Get
        End Property

        Public ReadOnly Property CvoOvin() As MontantCvo Implements IEntityCvo.CvoOvin
            Get
                Return _Ovin
            End Get
        End Property

        Public ReadOnly Property CvoCaprin() As MontantCvo Implements IEntityCvo.CvoCaprin
            Get
                Return _Caprin
            End Get
        End Property

        Public ReadOnly Property CvoOvinCaprin() As MontantCvo Implements IEntityCvo.CvoOvinCaprin
            Get
                Return _OvinCaprin
            End Get
        End Property

        Public ReadOnly Property CvoForfaitOC() As MontantCvo Implements IEntityCvo.CvoForfaitOC
            Get
                Return _ForfaitOC
            End Get
        End Property

        Public ReadOnly Property CvoEquin() As MontantCvo Implements IEntityCvo.CvoEquin
            Get
                Return _Equin
            End Get
        End Property

        Public ReadOnly Property CvoVolaille() As MontantCvo Implements IEntityCvo.CvoVolaille
            Get
                Return _Volaille
            End Get
        End Property

        ''' <summary>
        ''' Adds six buckets with MontantCvo's + operator, from left to right: Bovin, ForfaitBovin,
        ''' OvinCaprin, ForfaitOC, Equin and Volaille. The separate Ovin and Caprin buckets are not
        ''' part of this sum, and the result is recomputed on every read.
        ''' </summary>
        Public ReadOnly Property CvoTotal() As MontantCvo Implements IEntityCvo.CvoTotal
            Get
                Return _Bovin + _ForfaitBovin + _OvinCaprin + _ForfaitOC + _Equin + _Volaille
            End Get
        End Property

        ''' <summary>
        ''' Counts how many of those same six buckets have at least one piece, so the result ranges
        ''' from 0 to 6. For example, Bovin with 3 pieces, Equin with 1 and all others at 0 gives 2.
        ''' </summary>
        Public ReadOnly Property CvoNombreEspeces() As Int32 Implements IEntityCvo.CvoNombreEspeces
            Get
                Dim nbEspeces As Int32 = 0
                If Me.CvoBovin.NombrePieces > 0 Then nbEspeces += 1
                If Me.CvoForfaitBovin.NombrePieces > 0 Then nbEspeces += 1
                If Me.CvoOvinCaprin.NombrePieces > 0 Then nbEspeces += 1
                If Me.CvoForfaitOC.NombrePieces > 0 Then nbEspeces += 1
                If Me.CvoEquin.NombrePieces > 0 Then nbEspeces += 1
                If Me.CvoVolaille.NombrePieces > 0 Then nbEspeces += 1
                Return nbEspeces
            End Get
        End Property

        ''' <summary>
        ''' Builds a new dictionary on each call holding only the buckets whose HasValue is true,
        ''' each under its own short key. An empty bilan gives an empty dictionary. Unlike CvoTotal,
        ''' Ovin and Caprin appear here under their own keys.
        ''' </summary>
        Public ReadOnly Property EspeceDictionary() As EspeceCvoDictionary Implements IEntityCvo.EspeceDictionary
            Get
                Dim dico As New EspeceCvoDictionary()

                If _Bovin.HasValue Then dico.Add("B", _Bovin)
                If _ForfaitBovin.HasValue Then dico.Add("BF", _ForfaitBovin)
                If _Ovin.HasValue Then dico.Add("O", _Ovin)
                If _Caprin.HasValue Then dico.Add("C", _Caprin)
                If _OvinCaprin.HasValue Then dico.Add("Z", _OvinCaprin)
                If _ForfaitOC.HasValue Then dico.Add("ZF", _ForfaitOC)
                If _Equin.HasValue Then dico.Add("Q", _Equin)
                If _Volaille.HasValue Then dico.Add("V", _Volaille)

                Return dico
            End Get
        End Property

#End Region

#Region " Implémentation mapping SqlServerUpdatableDataEntity "

        ''' <summary>
        ''' Re-reads this record's row from its current primary key through ReadDataFromId.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Return ReadDataFromId(IdBilanCvo)
            End Get
        End Property

        ''' <summary>
        ''' A fresh data worker instance is returned on each access for update operations.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            End Get
        End Property

        ''' <summary>
        ''' Within the adding sequence, a dirty parent is saved first. If that save returns False,
        ''' the whole step returns False and the base step is skipped. The fields are tested
        ''' directly instead of the Element property, so a parent that was never loaded is not
        ''' fetched just to be checked.
        ''' </summary>
        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
            If _Element IsNot Nothing AndAlso CType(_Element, GallaTor.Objets.Core.IEntitySaveSupport).IsDirty AndAlso Not CType(_Element, GallaTor.Objets.Core.IEntitySaveSupport).SaveToDatabase() Then Return False
            If _ElementTransfert IsNot Nothing AndAlso CType(_ElementTransfert, GallaTor.Objets.Core.IEntitySaveSupport).IsDirty AndAlso Not CType(_ElementTransfert, GallaTor.Objets.Core.IEntitySaveSupport).SaveToDatabase() Then Return False
            Return MyBase.DependanceUpdateAfterAdding()
        End Function

        ''' <summary>
        ''' Same rule before a modification: a dirty invoice, bordereau or contribution parent must
        ''' save successfully before the base step runs.
        ''' </summary>
        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
            If _Element IsNot Nothing AndAlso CType(_Element, GallaTor.Objets.Core.IEntitySaveSupport).IsDirty AndAlso Not CType(_Element, GallaTor.Objets.Core.IEntitySaveSupport).SaveToDatabase() Then Return False
            If _ElementTransfert IsNot Nothing AndAlso CType(_ElementTransfert, GallaTor.Objets.Core.IEntitySaveSupport).IsDirty AndAlso Not CType(_ElementTransfert, GallaTor.Objets.Core.IEntitySaveSupport).SaveToDatabase() Then Return False
            Return MyBase.DependanceUpdateBeforeModifying()
        End Function

        ''' <summary>
        ''' Same rule before a deletion, so pending parent changes are written before the bilan row
        ''' is removed.
        ''' </summary>
        Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
            If _Element IsNot Nothing AndAlso CType(_Element, GallaTor.Objets.Core.IEntitySaveSupport).IsDirty AndAlso Not CType(_Element, GallaTor.Objets.Core.IEntitySaveSupport).SaveToDatabase() Then Return False
            If _ElementTransfert IsNot Nothing AndAlso CType(_ElementTransfert, GallaTor.Objets.Core.IEntitySaveSupport).IsDirty AndAlso Not CType(_ElementTransfert, GallaTor.Objets.Core.IEntitySaveSupport).SaveToDatabase() Then Return False
            Return MyBase.DependanceUpdateBeforeDeleting()
        End Function

        ''' <summary>
        ''' Resets every field first so nothing from earlier data or a parent link survives, then
        ''' reads the primary key and the reference columns. Each reference column is optional in
        ''' the row: it is read only if the table has it and the value is not null.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            InitVarMontants()
            _TypeBilanCvo = TypeBilanCvo.NonDefini
            _CdExterne = 0
            ' No column holds this flag, so a bilan read from a row always counts as having CVO
            ' for IsDirty.
            _HasCvo = True
            _Element = Nothing
            _Loaded_Element = False

            MyBase.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdBilanCvo")))

            ' The six reference columns are tested in order and each non-null one overwrites both
            ' type and code. If a row had several filled, the last one tested wins; with CdFacture
            ' 5 and CdComplCotisation 9, the bilan ends up as a Cotisation with code 9. A row with
            ' none stays at NonDefini and code 0, which OnValidating rejects.
            If dRow.Table.Columns.Contains("CdFacture") AndAlso Not dRow.IsNull("CdFacture") Then
                _CdExterne = CInt(dRow("CdFacture"))
                _TypeBilanCvo = TypeBilanCvo.Facture
            End If
            If dRow.Table.Columns.Contains("CdBordereau") AndAlso Not dRow.IsNull("CdBordereau") Then
                _CdExterne = CInt(dRow("CdBordereau"))
                _TypeBilanCvo = TypeBilanCvo.Bordereau
            End If
            If dRow.Table.Columns.Contains("CdBordereauATM") AndAlso Not dRow.IsNull("CdBordereauATM") Then
                _CdExterne = CInt(dRow("CdBordereauATM"))
                _TypeBilanCvo = TypeBilanCvo.BordereauAtm
            End If
            If dRow.Table.Columns.Contains("CdBordereauATMDetail") AndAlso Not dRow.IsNull("CdBordereauATMDetail") Then
                _CdExterne = CInt(dRow("CdBordereauATMDetail"))
                _TypeBilanCvo = TypeBilanCvo.BordereauAtmDetail
            End If
            If dRow.Table.Columns.Contains("CdTransfertDetteAtm") AndAlso Not dRow.IsNull("CdTransfertDetteAtm") Then
                _CdExterne = CInt(dRow("CdTransfertDetteAtm"))
                _TypeBilanCvo = TypeBilanCvo.BordereauTransfertDetteAtm
            End If
            If dRow.Table.Columns.Contains("CdComplCotisation") AndAlso Not dRow.IsNull("CdComplCotisation") Then
                _CdExterne = CInt(dRow("CdComplCotisation"))
                _TypeBilanCvo = TypeBilanCvo.Cotisation
            End If

            ' Species columns are read without existence or null checks, so each of the forty must
            ' be present and non-null or the conversion throws. Values are copied as stored; for
            ' example, a BovinHT of 12.50 becomes _Bovin.HT directly, and the piece count goes
            ' through SetNombrePieces.
            _Bovin.TotalUbe = CDec(dRow("BovinUbe"))
            _Bovin.HT = CDec(dRow("BovinHT"))
            _Bovin.Tva = CDec(dRow("BovinTVA"))
            _Bovin.Ttc = CDec(dRow("BovinTTC"))
            _Bovin.SetNombrePieces(CInt(dRow("BovinNbPieces")))

            _ForfaitBovin.TotalUbe = CDec(dRow("ForfaitBovinUbe"))
            _ForfaitBovin.HT = CDec(dRow("ForfaitBovinHT"))
            _ForfaitBovin.Tva = CDec(dRow("ForfaitBovinTVA"))
            _ForfaitBovin.Ttc = CDec(dRow("ForfaitBovinTTC"))
            _ForfaitBovin.SetNombrePieces(CInt(dRow("ForfaitBovinNbPieces")))

            _Ovin.TotalUbe = CDec(dRow("OvinUbe"))
            _Ovin.HT = CDec(dRow("OvinHT"))
            _Ovin.Tva = CDec(dRow("OvinTVA"))
            _Ovin.Ttc = CDec(dRow("OvinTTC"))
            _Ovin.SetNombrePieces(CInt(dRow("OvinNbPieces")))

            _Caprin.TotalUbe = CDec(dRow("CaprinUbe"))
            _Caprin.HT = CDec(dRow("CaprinHT"))
            _Caprin.Tva = CDec(dRow("CaprinTVA"))
            _Caprin.Ttc = CDec(dRow("CaprinTTC"))
            _Caprin.SetNombrePieces(CInt(dRow("CaprinNbPieces")))

            _OvinCaprin.TotalUbe = CDec(dRow("OvinCaprinUbe"))
            _OvinCaprin.HT = CDec(dRow("OvinCaprinHT"))
            _OvinCaprin.Tva = CDec(dRow("OvinCaprinTVA"))
            _OvinCaprin.Ttc = CDec(dRow("OvinCaprinTTC"))
            _OvinCaprin.SetNombrePieces(CInt(dRow("OvinCaprinNbPieces")))

            _ForfaitOC.TotalUbe = CDec(dRow("ForfaitOCUbe"))
            _ForfaitOC.HT = CDec(dRow("ForfaitOCHT"))
            _ForfaitOC.Tva = CDec(dRow("ForfaitOCTVA"))
            _ForfaitOC.Ttc = CDec(dRow("ForfaitOCTTC"))
            _ForfaitOC.SetNombrePieces(CInt(dRow("ForfaitOCNbPieces")))

            _Equin.TotalUbe = CDec(dRow("EquinUbe"))
            _Equin.HT = CDec(dRow("EquinHT"))
            _Equin.Tva = CDec(dRow("EquinTVA"))
            _Equin.Ttc = CDec(dRow("EquinTTC"))
            _Equin.SetNombrePieces(CInt(dRow("EquinNbPieces")))

            _Volaille.TotalUbe = CDec(dRow("VolailleUbe"))
            _Volaille.HT = CDec(dRow("VolailleHT"))
            _Volaille.Tva = CDec(dRow("VolailleTVA"))
            _Volaille.Ttc = CDec(dRow("VolailleTTC"))
            _Volaille.SetNombrePieces(CInt(dRow("VolailleNbPieces")))
        End Sub

        ''' <summary>
        ''' Sauvegarde commune aux six bilans : le code externe va dans la colonne de référence de
        ''' son type de pièce, les cinq autres restent à NULL.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' On insert, the key is sent as NULL and read back afterwards through the same
            ' InputOutput parameter. In every other mode, the current key is sent so the procedure
            ' addresses the existing row.
            Dim pIdBilanCvo As New SqlParameter("@IdBilanCvo", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, CObj(DBNull.Value), CObj(IdBilanCvo))}
            ' Worked case: with type Bordereau and code 42, @CdBordereau carries 42 while
            ' @CdFacture, @CdBordereauATM, @CdBordereauATMDetail, @CdTransfertDetteAtm and
            ' @CdComplCotisation are all NULL. With NonDefini, all six are NULL.
            Dim parametres As New List(Of SqlParameter) From {
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdBilanCvo,
                New SqlParameter("@CdFacture", SqlDbType.Int) With {.Value = If(_TypeBilanCvo = TypeBilanCvo.Facture, CObj(_CdExterne), DBNull.Value)},
                New SqlParameter("@CdBordereau", SqlDbType.Int) With {.Value = If(_TypeBilanCvo = TypeBilanCvo.Bordereau, CObj(_CdExterne), DBNull.Value)},
                New SqlParameter("@CdBordereauATM", SqlDbType.Int) With {.Value = If(_TypeBilanCvo = TypeBilanCvo.BordereauAtm, CObj(_CdExterne), DBNull.Value)},
                New SqlParameter("@CdBordereauATMDetail", SqlDbType.Int) With {.Value = If(_TypeBilanCvo = TypeBilanCvo.BordereauAtmDetail, CObj(_CdExterne), DBNull.Value)},
                New SqlParameter("@CdTransfertDetteAtm", SqlDbType.Int) With {.Value = If(_TypeBilanCvo = TypeBilanCvo.BordereauTransfertDetteAtm, CObj(_CdExterne), DBNull.Value)},
                New SqlParameter("@CdComplCotisation", SqlDbType.Int) With {.Value = If(_TypeBilanCvo = TypeBilanCvo.Cotisation, CObj(_CdExterne), DBNull.Value)}}
            ' Adds five parameters per bucket. The prefix is concatenated into each name, so
            ' "ForfaitOC" yields @ForfaitOCUbe, @ForfaitOCHT, @ForfaitOCTVA, @ForfaitOCTTC and
            ' @ForfaitOCNbPieces, and these must match the procedure's parameter names exactly.
            parametres.AddRange(ParametresCvo("Bovin", _Bovin))
            parametres.AddRange(ParametresCvo("Ovin", _Ovin))
            parametres.AddRange(ParametresCvo("Caprin", _Caprin))
            parametres.AddRange(ParametresCvo("ForfaitOC", _ForfaitOC))
            parametres.AddRange(ParametresCvo("OvinCaprin", _OvinCaprin))
            parametres.AddRange(ParametresCvo("Equin", _Equin))
            parametres.AddRange(ParametresCvo("Volaille", _Volaille))
            parametres.AddRange(ParametresCvo("ForfaitBovin", _ForfaitBovin))

            ' The result of the stored procedure call goes to the base
            ' ProcessEntityWithUpdateResults, whose answer is the success value of this save.
            Dim qr = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_BILAN_CVO", parametres.ToArray())
            Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
            ' The new key is taken only when the insert succeeded and the output parameter
            ' actually came back with a value. A failed insert therefore leaves the entity without
            ' a database key.
            If success AndAlso mode = ModeInsert AndAlso pIdBilanCvo.Value IsNot Nothing AndAlso pIdBilanCvo.Value IsNot DBNull.Value Then
                SetObjectDatabasePrimaryKeyValue(CInt(pIdBilanCvo.Value))
            End If
            Return success
        End Function

        ''' <summary>Les cinq paramètres d'une espèce : Ube, HT, TVA, TTC et NbPieces.</summary>
        Private Shared Function ParametresCvo(ByVal espece As String, ByVal montant As MontantCvo) As SqlParameter()
            ' The unit total is typed decimal(8,2) and the three money amounts decimal(10,2), all
            ' with two decimals, while the piece count is a plain integer.
            Return {New SqlParameter("@" & espece & "Ube", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = montant.TotalUbe},
                    New SqlParameter("@" & espece & "HT", SqlDbType.Decimal) With {.Precision = 10, .Scale = 2, .Value = montant.HT},
                    New SqlParameter("@" & espece & "TVA", SqlDbType.Decimal) With {.Precision = 10, .Scale = 2, .Value = montant.Tva},
                    New SqlParameter("@" & espece & "TTC", SqlDbType.Decimal) With {.Precision = 10, .Scale = 2, .Value = montant.Ttc},
                    New SqlParameter("@" & espece & "NbPieces", SqlDbType.Int) With {.Value = montant.NombrePieces}}
        End Function

        ' Implémentation de la IsDirty :
        ' Si la saisie générant le Cvo est en erreur (Assujetie + Année 2014 + pas de date),
        ' et qu'un Cvo HT existe ==> IsDirty doit remonter qu'il faut sauvegarder le Bilan pour 
        ' 1. déclencher les event de vidage de l'erreur GC 
        ' 2. sauvegarder les données de Bilan (HT, NbCheptels)
        Public Overrides ReadOnly Property IsDirty() As Boolean
            Get
                ' Added bilans are dirty only when they carry CVO, so a new bilan without CVO is
                ' not written. Modified ones must also already be persistent. Removed ones need
                ' work only if they exist in the database, and every other state defers to the
                ' base rule.
                Select Case DataState
                    Case GallaTor.Objets.Core.DataState.Added
                        Return HasCvo
                    Case GallaTor.Objets.Core.DataState.Modified
                        Return HasCvo And EstPersistant
                    Case GallaTor.Objets.Core.DataState.Removed
                        Return EstPersistant
                    Case GallaTor.Objets.Core.DataState.Unchanged
                        Return MyBase.IsDirty
                    Case Else
                        Return MyBase.IsDirty
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Returns True at once if the state is already not Unchanged. Otherwise it raises the
        ''' DataState change notifications and returns whether the state has moved off Unchanged
        ''' afterwards.
        ''' </summary>
        Public Function ForceModified() As Boolean
            If Me.DataState <> GallaTor.Objets.Core.DataState.Unchanged Then Return True
            OnPropertyChanging("DataState")
            OnPropertyChanged("DataState")
            Return Me.DataState <> GallaTor.Objets.Core.DataState.Unchanged
        End Function

        ''' <summary>
        ''' Runs base validation first, then stops at the first failed rule, showing one warning and
        ''' setting Validated to False. The rules are: a non-zero external code, a defined type,
        ''' then for each bucket in turn no piece count without a value. Example: Ovin with HasValue
        ''' False and 2 pieces fails; HasValue True with 0 pieces passes.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            MyBase.OnValidating(e)

            If _CdExterne = 0 Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code externe de ce bilan CVO est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            If _TypeBilanCvo = TypeBilanCvo.NonDefini Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de bilan CVO est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' Only a piece count without a value is refused; a value with zero pieces is accepted.
            ' The same check repeats for each bucket below.
            If Not _Bovin.HasValue And _Bovin.NombrePieces <> 0 Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le nombre de pièces est incohérent avec l'absence de C.V.O Bovine !")
                e.Validated = False
                Exit Sub
            End If
            If Not _ForfaitBovin.HasValue And _ForfaitBovin.NombrePieces <> 0 Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le nombre de pièces est incohérent avec l'absence de C.V.O Forfait Bovine !")
                e.Validated = False
                Exit Sub
            End If

            If Not _Ovin.HasValue And _Ovin.NombrePieces <> 0 Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le nombre de pièces est incohérent avec l'absence de C.V.O Ovine !")
                e.Validated = False
                Exit Sub
            End If
            If Not _Caprin.HasValue And _Caprin.NombrePieces <> 0 Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le nombre de pièces est incohérent avec l'absence de C.V.O Caprine !")
                e.Validated = False
                Exit Sub
            End If
            If Not _OvinCaprin.HasValue And _OvinCaprin.NombrePieces <> 0 Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le nombre de pièces est incohérent avec l'absence de C.V.O Ovine/Caprine !")
                e.Validated = False
                Exit Sub
            End If
            If Not _ForfaitOC.HasValue And _ForfaitOC.NombrePieces <> 0 Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le nombre de pièces est incohérent avec l'absence de C.V.O Forfait O/C !")
                e.Validated = False
                Exit Sub
            End If

            If Not _Equin.HasValue And _Equin.NombrePieces <> 0 Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le nombre de pièces est incohérent avec l'absence de C.V.O Equine !")
                e.Validated = False
                Exit Sub
            End If

            If Not _Volaille.HasValue And _Volaille.NombrePieces <> 0 Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le nombre de pièces est incohérent avec l'absence de C.V.O Volailles !")
                e.Validated = False
                Exit Sub
            End If

        End Sub
#End Region

#Region " Implémentation IUpdatableDataEntity "
        ''' <summary>
        ''' Business identity is the database key formatted as an invariant number string.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return Me.IdBilanCvo.ToNumberInvariantString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Bilan C.V.O"
            End Get
        End Property

#End Region

#Region " CVO Display "

#Region " Bovin "

        ''' <summary>
        ''' Each display property below formats one figure of one bucket: money with
        ''' ToCurrencyString(2), piece counts with ToNumberFixedString(0) and unit totals with
        ''' ToNumberString(2). A Nothing bucket gives an empty string instead of throwing.
        ''' </summary>
        Public ReadOnly Property LibelleCvoBovinHT() As String
            Get
                If CvoBovin IsNot Nothing Then
                    Return CvoBovin.HT.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoBovinTva() As String
            Get
                If CvoBovin IsNot Nothing Then
                    Return CvoBovin.Tva.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoBovinTtc() As String
            Get
                If CvoBovin IsNot Nothing Then
                    Return CvoBovin.Ttc.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoBovinNombrePieces() As String
            Get
                If CvoBovin IsNot Nothing Then
                    Return CvoBovin.NombrePieces.ToNumberFixedString(0)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoBovinUbe() As String
            Get
                If CvoBovin IsNot Nothing Then
                    Return CvoBovin.TotalUbe.ToNumberString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

#End Region

#Region " Bovin/Forfait "

        ''' <summary>
        ''' Same pattern for the ForfaitBovin bucket.
        ''' </summary>
        Public ReadOnly Property LibelleCvoForfaitBovinHT() As String
            Get
                If CvoForfaitBovin IsNot Nothing Then
                    Return CvoForfaitBovin.HT.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitBovinTva() As String
            Get
                If CvoForfaitBovin IsNot Nothing Then
                    Return CvoForfaitBovin.Tva.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitBovinTtc() As String
            Get
                If CvoForfaitBovin IsNot Nothing Then
                    Return CvoForfaitBovin.Ttc.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitBovinNombrePieces() As String
            Get
                If CvoForfaitBovin IsNot Nothing Then
                    Return CvoForfaitBovin.NombrePieces.ToNumberFixedString(0)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitBovinUbe() As String
            Get
                If CvoForfaitBovin IsNot Nothing Then
                    Return CvoForfaitBovin.TotalUbe.ToNumberString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

#End Region

#Region " Ovin "

        ''' <summary>
        ''' Same pattern for the Ovin bucket, which is displayed here even though CvoTotal leaves it
        ''' out.
        ''' </summary>
        Public ReadOnly Property LibelleCvoOvinHT() As String
            Get
                If CvoOvin IsNot Nothing Then
                    Return CvoOvin.HT.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinTva() As String
            Get
                If CvoOvin IsNot Nothing Then
                    Return CvoOvin.Tva.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinTtc() As String
            Get
                If CvoOvin IsNot Nothing Then
                    Return CvoOvin.Ttc.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinNombrePieces() As String
            Get
                If CvoOvin IsNot Nothing Then
                    Return CvoOvin.NombrePieces.ToNumberFixedString(0)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinUbe() As String
            Get
                If CvoOvin IsNot Nothing Then
                    Return CvoOvin.TotalUbe.ToNumberString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

#End Region

#Region " Caprin "

        ''' <summary>
        ''' Same pattern for the Caprin bucket, also displayed but not part of CvoTotal.
        ''' </summary>
        Public ReadOnly Property LibelleCvoCaprinHT() As String
            Get
                If CvoCaprin IsNot Nothing Then
                    Return CvoCaprin.HT.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoCaprinTva() As String
            Get
                If CvoCaprin IsNot Nothing Then
                    Return CvoCaprin.Tva.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoCaprinTtc() As String
            Get
                If CvoCaprin IsNot Nothing Then
                    Return CvoCaprin.Ttc.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoCaprinNombrePieces() As String
            Get
                If CvoCaprin IsNot Nothing Then
                    Return CvoCaprin.NombrePieces.ToNumberFixedString(0)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoCaprinUbe() As String
            Get
                If CvoCaprin IsNot Nothing Then
                    Return CvoCaprin.TotalUbe.ToNumberString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property
#End Region

#Region " OvinCaprin "

        ''' <summary>
        ''' Same pattern for the OvinCaprin bucket.
        ''' </summary>
        Public ReadOnly Property LibelleCvoOvinCaprinHT() As String
            Get
                If CvoOvinCaprin IsNot Nothing Then
                    Return CvoOvinCaprin.HT.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinCaprinTva() As String
            Get
                If CvoOvinCaprin IsNot Nothing Then
                    Return CvoOvinCaprin.Tva.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinCaprinTtc() As String
            Get
                If CvoOvinCaprin IsNot Nothing Then
                    Return CvoOvinCaprin.Ttc.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinCaprinNombrePieces() As String
            Get
                If CvoOvinCaprin IsNot Nothing Then
                    Return CvoOvinCaprin.NombrePieces.ToNumberFixedString(0)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinCaprinUbe() As String
            Get
                If CvoOvinCaprin IsNot Nothing Then
                    Return CvoOvinCaprin.TotalUbe.ToNumberString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property
#End Region

#Region " ForfaitOC "

        ''' <summary>
        ''' Same pattern for the ForfaitOC bucket.
        ''' </summary>
        Public ReadOnly Property LibelleCvoForfaitOCHT() As String
            Get
                If CvoForfaitOC IsNot Nothing Then
                    Return CvoForfaitOC.HT.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitOCTva() As String
            Get
                If CvoForfaitOC IsNot Nothing Then
                    Return CvoForfaitOC.Tva.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitOCTtc() As String
            Get
                If CvoForfaitOC IsNot Nothing Then
                    Return CvoForfaitOC.Ttc.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitOCNombrePieces() As String
            Get
                If CvoForfaitOC IsNot Nothing Then
                    Return CvoForfaitOC.NombrePieces.ToNumberFixedString(0)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitOCUbe() As String
            Get
                If CvoForfaitOC IsNot Nothing Then
                    Return CvoForfaitOC.TotalUbe.ToNumberString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property
#End Region

#Region " Equin "

        ''' <summary>
        ''' Same pattern for the Equin bucket.
        ''' </summary>
        Public ReadOnly Property LibelleCvoEquinHT() As String
            Get
                If CvoEquin IsNot Nothing Then
                    Return CvoEquin.HT.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoEquinTva() As String
            Get
                If CvoEquin IsNot Nothing Then
                    Return CvoEquin.Tva.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoEquinTtc() As String
            Get
                If CvoEquin IsNot Nothing Then
                    Return CvoEquin.Ttc.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoEquinNombrePieces() As String
            Get
                If CvoEquin IsNot Nothing Then
                    Return CvoEquin.NombrePieces.ToNumberFixedString(0)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoEquinUbe() As String
            Get
                If CvoEquin IsNot Nothing Then
                    Return CvoEquin.TotalUbe.ToNumberString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

#End Region

#Region " Volaille "
        ''' <summary>
        ''' Same pattern for the Volaille bucket.
        ''' </summary>
        Public ReadOnly Property LibelleCvoVolailleHT() As String
            Get
                If CvoVolaille IsNot Nothing Then
                    Return CvoVolaille.HT.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoVolailleTva() As String
            Get
                If CvoVolaille IsNot Nothing Then
                    Return CvoVolaille.Tva.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoVolailleTtc() As String
            Get
                If CvoVolaille IsNot Nothing Then
                    Return CvoVolaille.Ttc.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoVolailleNombrePieces() As String
            Get
                If CvoVolaille IsNot Nothing Then
                    Return CvoVolaille.NombrePieces.ToNumberFixedString(0)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoVolailleUbe() As String
            Get
                If CvoVolaille IsNot Nothing Then
                    Return CvoVolaille.TotalUbe.ToNumberString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property
#End Region

#Region " Totaux "

        ''' <summary>
        ''' Totals are formatted from CvoTotal, so they cover its six buckets only. CvoTotal is
        ''' computed once for the null test and again for the value.
        ''' </summary>
        Public ReadOnly Property LibelleCvoTotalHT() As String
            Get
                If CvoTotal IsNot Nothing Then
                    Return CvoTotal.HT.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoTotalTva() As String
            Get
                If CvoTotal IsNot Nothing Then
                    Return CvoTotal.Tva.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoTotalTtc() As String
            Get
                If CvoTotal IsNot Nothing Then
                    Return CvoTotal.Ttc.ToCurrencyString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoTotalNombrePieces() As String
            Get
                If CvoTotal IsNot Nothing Then
                    Return CvoTotal.NombrePieces.ToNumberFixedString(0)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleCvoTotalUbe() As String
            Get
                If CvoTotal IsNot Nothing Then
                    Return CvoTotal.TotalUbe.ToNumberString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property
#End Region

#End Region

#Region " Relation avec le parent technique (Pièce externe pouvant avoir du Cvo) "

        ''' <summary>
        ''' Primary key held by the base class, read as Integer; it is set by FillEntityFromDataRow
        ''' or by a successful insert.
        ''' </summary>
        Public ReadOnly Property IdBilanCvo() As Integer
            Get
                Return CInt(DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' External code, visible to subclasses and to the assembly.
        ''' </summary>
        Protected Friend ReadOnly Property CodeExterne() As Int32
            Get
                Return _CdExterne
            End Get
        End Property

        ''' <summary>
        ''' Triggers the one-time parent load and returns the invoice or bordereau parent. It
        ''' returns Nothing for every other type.
        ''' </summary>
        Protected ReadOnly Property Element() As IElementBordereauAtm
            Get
                LoadRelatedElement()
                Return _Element
            End Get
        End Property

        ''' <summary>
        ''' Triggers the same load and returns the contribution parent, or Nothing for every other
        ''' type.
        ''' </summary>
        Protected ReadOnly Property ElementTransDette() As IElementTransfertDetteAtm
            Get
                LoadRelatedElement()
                Return _ElementTransfert
            End Get
        End Property

        ''' <summary>
        ''' Resolves the parent links once from the type and CodeExterne. Only invoice, bordereau
        ''' and contribution parents are loaded; the three ATM types and NonDefini leave both links
        ''' Nothing. Assigning the WithEvents fields also attaches Elements_DataStateChanged to the
        ''' new parent.
        ''' </summary>
        Private Sub LoadRelatedElement()

            If _Loaded_Element = True Then Exit Sub

            Select Case _TypeBilanCvo
                Case TypeBilanCvo.Facture
                    _Element = Facture.Load(CodeExterne)
                    _ElementTransfert = Nothing
                Case TypeBilanCvo.Cotisation
                    _Element = Nothing
                    _ElementTransfert = Cotisation.Load(CodeExterne)
                Case TypeBilanCvo.Bordereau
                    _Element = Bordereau.Load(CodeExterne)
                    _ElementTransfert = Nothing

                Case TypeBilanCvo.BordereauAtm, _
                    TypeBilanCvo.BordereauAtmDetail, _
                    TypeBilanCvo.BordereauTransfertDetteAtm, _
                    TypeBilanCvo.NonDefini

                    _Element = Nothing
                    _ElementTransfert = Nothing

                Case Else
                    _Element = Nothing
                    _ElementTransfert = Nothing
            End Select

            ' The flag is set even when Load returns Nothing, so a missing parent is not looked up
            ' again on later accesses.
            _Loaded_Element = True
        End Sub


#End Region


#Region " IntegrerModificationParent (mise à jour des totaux cvo et info de la pièce) "
        ''' <summary>
        ''' Re-syncs the totals from the same invoice the bilan was built from, using the same
        ''' source as the matching constructor.
        ''' </summary>
        Protected Sub IntegrerModificationParent(ByVal parent As Facture)
            If parent Is Nothing Then Throw New ArgumentNullException("parent")
            IntegrerModificationParentInternal(parent.IdFacture, TypeBilanCvo.Facture, parent.Articles.BilanCvo)
        End Sub

        ''' <summary>
        ''' Same for a contribution, reading ArticlesTous as the constructor does.
        ''' </summary>
        Protected Sub IntegrerModificationParent(ByVal parent As Cotisation)
            If parent Is Nothing Then Throw New ArgumentNullException("parent")
            IntegrerModificationParentInternal(parent.IdComplementCotisation, TypeBilanCvo.Cotisation, parent.ArticlesTous.BilanCvo)
        End Sub

        ''' <summary>
        ''' Same for a bordereau, from its invoices' totals.
        ''' </summary>
        Protected Sub IntegrerModificationParent(ByVal parent As Bordereau)
            If parent Is Nothing Then Throw New ArgumentNullException("parent")
            IntegrerModificationParentInternal(parent.IdBordereau, TypeBilanCvo.Bordereau, parent.Factures.BilanCvo)
        End Sub

        ''' <summary>
        ''' Recomputes the ATM bordereau sum exactly as its constructor does, then applies it.
        ''' </summary>
        Protected Sub IntegrerModificationParent(ByVal parent As BordereauAtm)
            If parent Is Nothing Then Throw New ArgumentNullException("parent")

            Dim total As New TotalCvo
            total.AddCvo(parent.Factures.BilanCvo, True)
            total.AddCvo(parent.Bordereaux.BilanCvo, True)

            IntegrerModificationParentInternal(parent.IdBordereauAtm, TypeBilanCvo.BordereauAtm, total)
        End Sub

        ''' <summary>
        ''' Recomputes the detail line's totals for its year from the owning ATM bordereau.
        ''' </summary>
        Protected Sub IntegrerModificationParent(ByVal parent As BordereauAtmDetail)
            If parent Is Nothing Then Throw New ArgumentNullException("parent")

            IntegrerModificationParentInternal(parent.IdBordereauAtmDetail, TypeBilanCvo.BordereauAtmDetail, parent.BordereauAtm.TotalCvoPourAnnee(parent.Annee))
        End Sub

        ''' <summary>
        ''' Same for a debt-transfer bordereau, from its contributions' totals.
        ''' </summary>
        Protected Sub IntegrerModificationParent(ByVal parent As BordereauTransDetteAtm)
            If parent Is Nothing Then Throw New ArgumentNullException("parent")
            IntegrerModificationParentInternal(parent.IdBordereauTransDetteAtm, TypeBilanCvo.BordereauTransfertDetteAtm, parent.Cotisations.BilanCvo)
        End Sub

        ''' <summary>
        ''' Throws when the id or the type differs from this bilan's, for example a Facture with
        ''' code 42 given an invoice with id 43. Then HasCvo and each of the eight buckets are
        ''' replaced only when they changed, each wrapped in PropertyChanging and PropertyChanged
        ''' for that property name. Unchanged figures therefore raise no events.
        ''' </summary>
        Private Sub IntegrerModificationParentInternal(ByVal idParent As Int32, ByVal typeParent As TypeBilanCvo, ByVal parent As ITotauxCvo)

            'Verifier que c'est la même Facture, mais pas forcement la même instance
            If _CdExterne <> idParent Or _TypeBilanCvo <> typeParent Then Throw New InvalidOperationException("Le parent modifié n'est pas le même que celui qui compose ce bilan C.V.O")

            With parent
                'On passe par des variables de membres à la place direct propriétés.
                If _HasCvo <> .HasCvo Then
                    OnPropertyChanging("HasCvo")
                    _HasCvo = .HasCvo
                    OnPropertyChanged("HasCvo")
                End If

                ' Buckets are compared with ChiffreEstDifferent at two decimals, so amounts that
                ' differ by less than one hundredth do not trigger an update.
                If ChiffreEstDifferent(_Bovin, .CvoBovin) Then
                    OnPropertyChanging("CvoBovin")
                    _Bovin = .CvoBovin
                    OnPropertyChanged("CvoBovin")
                End If

                If ChiffreEstDifferent(_ForfaitBovin, .CvoForfaitBovin) Then
                    OnPropertyChanging("CvoForfaitBovin")
                    _ForfaitBovin = .CvoForfaitBovin
                    OnPropertyChanged("CvoForfaitBovin")
                End If

                If ChiffreEstDifferent(_Ovin, .CvoOvin) Then
                    OnPropertyChanging("CvoOvin")
                    _Ovin = .CvoOvin
                    OnPropertyChanged("CvoOvin")
                End If

                If ChiffreEstDifferent(_Caprin, .CvoCaprin) Then
                    OnPropertyChanging("CvoCaprin")
                    _Caprin = .CvoCaprin
                    OnPropertyChanged("CvoCaprin")
                End If

                If ChiffreEstDifferent(_OvinCaprin, .CvoOvinCaprin) Then
                    OnPropertyChanging("CvoOvinCaprin")
                    _OvinCaprin = .CvoOvinCaprin
                    OnPropertyChanged("CvoOvinCaprin")
                End If

                If ChiffreEstDifferent(_ForfaitOC, .CvoForfaitOC) Then
                    OnPropertyChanging("CvoForfaitOC")
                    _ForfaitOC = .CvoForfaitOC
                    OnPropertyChanged("CvoForfaitOC")
                End If

                If ChiffreEstDifferent(_Equin, .CvoEquin) Then
                    OnPropertyChanging("CvoEquin")
                    _Equin = .CvoEquin
                    OnPropertyChanged("CvoEquin")
                End If

                If ChiffreEstDifferent(_Volaille, .CvoVolaille) Then
                    OnPropertyChanging("CvoVolaille")
                    _Volaille = .CvoVolaille
                    OnPropertyChanged("CvoVolaille")
                End If
            End With
        End Sub

        ''' <summary>
        ''' Two buckets differ when any of the four amounts differs at two decimals, or when the
        ''' piece counts differ at all.
        ''' </summary>
        Private Shared Function ChiffreEstDifferent(ByVal montant1 As MontantCvo, ByVal montant2 As MontantCvo) As Boolean
            If ChiffreEstDifferent(montant1.TotalUbe, montant2.TotalUbe, 2) Then Return True
            If ChiffreEstDifferent(montant1.HT, montant2.HT, 2) Then Return True
            If ChiffreEstDifferent(montant1.Tva, montant2.Tva, 2) Then Return True
            If ChiffreEstDifferent(montant1.Ttc, montant2.Ttc, 2) Then Return True
            If montant1.NombrePieces <> montant2.NombrePieces Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Scales both values by 10 to the power nbDecimales through Double. Equal scaled values,
        ''' or equal strings when formatted with zero decimals, mean no difference; otherwise the
        ''' gap must reach one scaled unit. Example at two decimals: 12.34 and 12.36 become 1234 and
        ''' 1236, a gap of 2, so they differ. 12.345 and 12.349 become about 1234.5 and 1234.9, a
        ''' gap under 1, so they do not.
        ''' </summary>
        Private Shared Function ChiffreEstDifferent(ByVal chiffre1 As Decimal, ByVal chiffre2 As Decimal, ByVal nbDecimales As Int32) As Boolean
            'Comparaison Décimale via String Invariant.
            Dim neutralisateurChiffre1 As New Decimal(CDbl(chiffre1) * Math.Pow(10, nbDecimales))
            Dim neutralisateurChiffre2 As New Decimal(CDbl(chiffre2) * Math.Pow(10, nbDecimales))
            If neutralisateurChiffre1 = neutralisateurChiffre2 Then Return False
            Dim strChiffre1 As String = neutralisateurChiffre1.ToNumberInvariantString(0)
            Dim strChiffre2 As String = neutralisateurChiffre2.ToNumberInvariantString(0)
            If strChiffre1 = strChiffre2 Then Return False

            Return (Math.Abs(Decimal.Subtract(neutralisateurChiffre1, neutralisateurChiffre2)) >= 1)
        End Function

        ''' <summary>
        ''' Fills the cached date and label once from the parent. NonDefini returns without marking
        ''' the cache as loaded, so each later read tries again.
        ''' </summary>
        Private Sub LoadInfoPiece()
            If _LoadedInfoPiece = True Then Exit Sub
            If _TypeBilanCvo = TypeBilanCvo.NonDefini Then Exit Sub

            Select Case _TypeBilanCvo
                Case TypeBilanCvo.Facture
                    ' Goes through the Element property, which loads the invoice lazily. Invoices
                    ' with a title use the title date and full title number; otherwise the
                    ' creation date and full order number are used.
                    Dim fact As Facture = CType(Element, Facture)
                    If fact IsNot Nothing Then
                        If fact.HasTitre = True Then
                            _DtPiece = fact.DateTitre
                            _LibellePiece = fact.LibelleNumeroTitreComplet
                        Else
                            _DtPiece = fact.DateCreation
                            _LibellePiece = fact.LibelleNumeroOrdreComplet
                        End If
                    End If

                Case TypeBilanCvo.Cotisation
                    ' A contribution comes through ElementTransDette; its creation date and the
                    ' order number of its invoice are used.
                    Dim cotis As Cotisation = CType(ElementTransDette, Cotisation)
                    If cotis IsNot Nothing Then
                        _DtPiece = cotis.DateCreation
                        _LibellePiece = cotis.FactureLibelleNumeroOrdreComplet
                    End If

                Case TypeBilanCvo.Bordereau
                    Dim borderT As Bordereau = CType(Element, Bordereau)
                    If borderT IsNot Nothing Then
                        _DtPiece = borderT.DateEmission
                        _LibellePiece = borderT.LibelleNumeroBordereauComplet
                    End If

                Case TypeBilanCvo.BordereauAtm
                    ' ATM types are never kept by LoadRelatedElement, so each is loaded here
                    ' straight from _CdExterne, used for its date and label, and not retained.
                    Dim borderAtm As BordereauAtm = BordereauAtm.Load(_CdExterne)
                    If borderAtm IsNot Nothing Then
                        _DtPiece = borderAtm.DateCreation
                        _LibellePiece = borderAtm.LibelleNumeroBordereauAtmComplet
                    End If

                Case TypeBilanCvo.BordereauAtmDetail
                    ' A detail line supplies its own DatePiece and LibellePiece.
                    Dim borderAtmDetail As BordereauAtmDetail = BordereauAtmDetail.Load(_CdExterne)
                    If borderAtmDetail IsNot Nothing Then
                        _DtPiece = borderAtmDetail.DatePiece
                        _LibellePiece = borderAtmDetail.LibellePiece
                    End If

                Case TypeBilanCvo.BordereauTransfertDetteAtm
                    ' A debt-transfer bordereau supplies its creation date and its full number
                    ' label.
                    Dim borderdette As BordereauTransDetteAtm = BordereauTransDetteAtm.Load(_CdExterne)
                    If borderdette IsNot Nothing Then
                        _DtPiece = borderdette.DateCreation
                        _LibellePiece = borderdette.LibelleNumeroBordereauTransDetteAtmComplet
                    End If

                Case TypeBilanCvo.NonDefini

                Case Else
                    'nop
            End Select

            ' Marked as loaded even when the parent was not found, so a missing parent leaves the
            ' previous values and is not looked up again.
            _LoadedInfoPiece = True
        End Sub

        ''' <summary>
        ''' Any parent state change to something other than Unchanged is relayed as a DataState
        ''' change of this bilan, so editing the parent also marks the bilan for attention. A parent
        ''' returning to Unchanged is not relayed.
        ''' </summary>
        Private Sub Elements_DataStateChanged(ByVal sender As Object, ByVal e As GallaTor.Objets.Core.DataStateChangedEventArgs) Handles _Element.DataStateChanged, _ElementTransfert.DataStateChanged
            If e.NewState <> GallaTor.Objets.Core.DataState.Unchanged Then
                OnPropertyChanging("DataState")
                OnPropertyChanged("DataState")
            End If
        End Sub
#End Region

#Region " Chargement des données avec DataRow ou direct avec identifiant ; délégation du chargement auprès du DBWorker "
        ''' <summary>
        ''' Reads one bilan row by key through the stored procedure on a fresh data worker instance.
        ''' ReloadDataRow uses it, and it is also reachable from subclasses and from the assembly.
        ''' </summary>
        Protected Friend Shared Function ReadDataFromId(ByVal idBilanCvo As Integer) As DataRow
            Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
                                                                                               "dbo.sp_get_FAC_BILAN_CVO", _
                                                                                               New SqlParameter("@IdBilanCvo", idBilanCvo))
        End Function
#End Region

    End Class 'BaseBilanCvo

End Namespace 'Lordaren.Facturation.Objets
