' Represents one TypeCotisation record and carries its whole lifecycle: it is filled from a
' DataRow, saved through the single stored procedure dbo.Action_FAC_TYPE_COTISATION, validated in
' OnValidating and serialized field by field with the GallaTor fast serializer. Two child
' collections, Articles and DetailsCoupDurVolaille, are loaded lazily on first access. They are
' saved after the parent on insert, and before the parent on modification or deletion. Most
' setters raise OnPropertyChanging/OnPropertyChanged for the property and for every read-only
' property derived from it, and a few setters reset a dependent value so the validation rules keep
' holding. A shared cache keyed by id backs GetTypeCotisation and TypeCotisationExists and fills
' itself from the database on a miss.
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.DataStates
Imports GallaTor.Objets.References
Imports GallaTor.Data.DBWorker
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions.Int32Extensions
Imports GallaTor.UI.Core

Imports Lordaren.Core.Objets
Imports Lordaren.Facturation.Donnees
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports System.Runtime.CompilerServices
Imports GallaTor.FastSerializer
Imports Microsoft.Data.SqlClient

Namespace Objets
''' <summary>
''' Serializable entity built on BaseLordarenUpdatableDataEntity. The base class drives loading,
''' saving, validation and deletion through the overrides below, and ICopyable exposes Copy.
''' </summary>
<Serializable()>
Public NotInheritable Class TypeCotisation
    Inherits BaseLordarenUpdatableDataEntity
    Implements ICopyable(Of TypeCotisation)


#Region " Champs privés "

    ''' <summary>
    ''' Annee built by prefixing "20" to the two-digit CdCampagne column and written back through
    ''' Notation2Chiffres. It is Nothing only until set, and OnValidating rejects Nothing.
    ''' </summary>
    Private _Campagne As Annee

    ''' <summary>
    ''' Entry of CotisationEspeceDictionary looked up by trimmed code. Its ValRef ("BO", "OC", "MI"
    ''' or "VO") selects the species rules in OnValidating and the HasEspece* properties.
    ''' </summary>
    Private _Espece As RefFacturationDivers

    ''' <summary>
    ''' Holds the IdPrestation of the linked Prestation, because the Prestation setter stores
    ''' value.IdPrestation here. The value 0 means no prestation, and OnValidating refuses it.
    ''' </summary>
    Private _CdPrestation As Integer

    ''' <summary>
    ''' Lazy-load flag for _Articles. FillEntityFromDataRow resets it to False so the next access
    ''' re-reads the articles, and it is serialized so a deserialized copy keeps its loaded state.
    ''' </summary>
    Private _Loaded_Articles As Boolean

    ''' <summary>
    ''' Article collection owned by this entity. While it is loaded, LoadRelatedArticles keeps
    ''' HandleSubCollectionsListChanged attached to its ListChanged event.
    ''' </summary>
    Private _Articles As TypeCotisationArticleCollection

    ''' <summary>
    ''' Lazy-load flag for _DetailsCoupDurVolaille, handled exactly like _Loaded_Articles.
    ''' </summary>
    Private _Loaded_DetailsCoupDurVolaille As Boolean

    ''' <summary>
    ''' Detail collection loaded by LoadRelatedCoupDurVolailleDetails. OnValidating requires at
    ''' least one entry when _AvecCaisseCoupDurVolaille is set.
    ''' </summary>
    Private _DetailsCoupDurVolaille As TypeCotisationCoupDurVolailleDetailCollection

    ''' <summary>
    ''' Read as 0 when the column is NULL. OnValidating refuses a positive rate while
    ''' _AvecRemiseNotifElectronique is False, and that flag's setter forces the rate back to 0.
    ''' </summary>
    Private _TauxMinRemiseNotifElectronique As Integer

    Private _AvecRemiseNotifElectronique As Boolean

    ''' <summary>
    ''' Lower bound on the number of bovines, saved as decimal(8,2). The value 0 together with a 0
    ''' maximum means no limit, and OnValidating requires both bounds to be set or both to be 0.
    ''' </summary>
    Private _MinNbBovins As Decimal

    ''' <summary>
    ''' Upper bound paired with _MinNbBovins. A NULL column is read as 0.
    ''' </summary>
    Private _MaxNbBovins As Decimal

    ''' <summary>
    ''' Required label. OnValidating rejects Nothing or an empty string, and it is saved as
    ''' varchar(100).
    ''' </summary>
    Private _Libelle As String

    ''' <summary>
    ''' Entry of CotisationModeSelectionDictionary. Its ValRef is what gets saved, as varchar(4).
    ''' </summary>
    Private _ModeSelection As RefFacturationDivers

    ''' <summary>
    ''' Entry of CotisationDeptSelectionDictionary. Its ValRef is mapped to the Departement enum by
    ''' DepartementSelectionEnum, and the reverse mapping is used by the public Load.
    ''' </summary>
    Private _DepartementSelection As RefFacturationDivers

    ''' <summary>
    ''' Entry of CotisationSousTypeDictionary. Its ValRef picks the TypeDocEdit returned by
    ''' CompatibleEdition.
    ''' </summary>
    Private _SousTypeCotisation As RefFacturationDivers

    Private _AvecRemboursementN98 As Boolean

    ''' <summary>
    ''' A NULL column is read as 0. OnValidating rejects a positive value while
    ''' _AvecRemboursementN98 is False, and that flag's setter resets this value to 0.
    ''' </summary>
    Private _FranchiseRemboursementN98 As Integer

    ''' <summary>
    ''' Date.MinValue stands for a NULL column. OnValidating requires a real date when the species
    ''' is "OC" or "MI".
    ''' </summary>
    Private _DtRechActifOC As Date

    Private _OnlyActifsDtJour As Boolean

    Private _AvecForfaitNotifElec As Boolean

    Private _AvecCotisationCPB As Boolean

    Private _AvecDocCircOC As Boolean

    Private _AvecForfaitElevageVolaille As Boolean

    Private _AvecDetailVolaille As Boolean

    Private _AvecFactBouclesN10 As Boolean

    Private _AvecFactBouclesR2Elec As Boolean

    Private _NbBovinsArrondi As Boolean

    Private _AvecArticleFacultatif As Boolean

    ''' <summary>
    ''' Stored as an Int column and serialized as an Int32. MajCodeBarreVersion keeps it at 1 or 2
    ''' according to _AvecArticleFacultatif, unless it is NoVersion.
    ''' </summary>
    Private _CodeBarreVersion As CodeBarreCotisationVersion

    ''' <summary>
    ''' Empty when the column is NULL. OnValidating requires it to be filled exactly when
    ''' _AvecArticleFacultatif is True, and it is saved as varchar(30).
    ''' </summary>
    Private _TitreArticleFacultatif As String

    ''' <summary>
    ''' Id of the linked ATM transfer TypeCotisation. The value 0 means no link: it is read from
    ''' NULL and saved back as DBNull.
    ''' </summary>
    Private _CdTypeCotisTrfAtm As Integer

    ''' <summary>
    ''' Organism code of the prestation. The CodeOrganismePrestation setter only keeps codes that
    ''' Organisme.OrganismeExists accepts, or an empty string.
    ''' </summary>
    Private _CdOrganismePrest As String

    Private _ForcerDateValeur As Boolean

    ''' <summary>
    ''' Date.MinValue stands for a NULL column, the same way as _DtRechActifOC.
    ''' </summary>
    Private _DateValeurForcee As Date

    ''' <summary>
    ''' Mapped to the column and parameter named UseDtMiseFact rather than to its own name.
    ''' </summary>
    Private _UtiliserDateMiseFacturation As Boolean

    ''' <summary>
    ''' When True, OnValidating requires a matching article and at least one entry in
    ''' DetailsCoupDurVolaille.
    ''' </summary>
    Private _AvecCaisseCoupDurVolaille As Boolean

    Private _AvecFactMouvements As Boolean

    ''' <summary>
    ''' OnValidating refuses this flag together with _AvecFactBouclesN10 or _AvecFactBouclesN98.
    ''' </summary>
    Private _AvecFactBouclesNaisBov As Boolean

    ''' <summary>
    ''' OnValidating refuses this flag together with _AvecFactBouclesR2Conv or
    ''' _AvecFactBouclesR2Elec.
    ''' </summary>
    Private _AvecFactBouclesR2 As Boolean

    Private _AvecFactBouclesN98 As Boolean

    Private _AvecFactBouclesR2Conv As Boolean

    Private _AvecFactVeauxCPB As Boolean

#End Region

#Region " Constructeurs "

    ''' <summary>
    ''' Creates an unsaved entity with every field at its default. Save, modify and delete are all
    ''' marked Modifiable in the base call.
    ''' </summary>
    Public Sub New()

        MyBase.New(RegleAutorisationEntite.Autorise, _
                   RegleAutorisationEntite.Modifiable, _
                   RegleAutorisationEntite.Modifiable, _
                   RegleAutorisationEntite.Modifiable)

    End Sub

    ''' <summary>
    ''' Used only by the shared Load functions, with rowPosition 1. The base constructor receives
    ''' the row, which presumably reaches FillEntityFromDataRow.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)

        MyBase.New(RegleAutorisationEntite.Autorise, _
                   RegleAutorisationEntite.Modifiable, _
                   RegleAutorisationEntite.Modifiable, _
                   RegleAutorisationEntite.Modifiable, _
                   dRow, _
                   rowPosition)

    End Sub

    ' -------------------------------------------------
    '' Constructeur utilisé lors de la désérialisation
    ' -------------------------------------------------
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
    ''' <summary>
    ''' Only forwards to the base class. The entity's own fields travel through
    ''' InternalSerializeOwnedData, not through SerializationInfo.
    ''' </summary>
    <System.Security.SecurityCritical(), System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' The write order here must match the read order in InternalDeserializeOwnedData one for one.
    ''' Adding, removing or moving a field on one side only shifts every later value and corrupts
    ''' the object.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
        If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

        MyBase.InternalSerializeOwnedData(writer, context)
        writer.WriteObject(Me._Campagne)
        writer.WriteObject(Me._Espece)
        writer.WriteOptimized(Me._CdPrestation)
        ' The loaded flags are written next to their collections so that a deserialized entity
        ' does not trigger a fresh database load when the collection is already present.
        writer.Write(Me._Loaded_Articles)
        writer.WriteObject(Me._Articles)

        writer.Write(Me._Loaded_DetailsCoupDurVolaille)
        writer.WriteObject(Me._DetailsCoupDurVolaille)
        writer.WriteOptimized(Me._TauxMinRemiseNotifElectronique)
        writer.Write(Me._AvecRemiseNotifElectronique)
        writer.WriteOptimized(Me._MinNbBovins)
        writer.WriteOptimized(Me._MaxNbBovins)
        writer.WriteOptimized(Me._Libelle)
        writer.WriteObject(Me._ModeSelection)
        writer.WriteObject(Me._DepartementSelection)
        writer.WriteObject(Me._SousTypeCotisation)
        writer.Write(Me._AvecRemboursementN98)
        writer.WriteOptimized(Me._FranchiseRemboursementN98)
        writer.WriteOptimized(Me._DtRechActifOC)
        writer.Write(Me._OnlyActifsDtJour)
        writer.Write(Me._AvecForfaitNotifElec)
        writer.Write(Me._AvecCotisationCPB)
        writer.Write(Me._AvecDocCircOC)
        writer.Write(Me._AvecForfaitElevageVolaille)
        writer.Write(Me._AvecDetailVolaille)
        writer.Write(Me._AvecFactBouclesN10)
        writer.Write(Me._AvecFactBouclesR2Elec)
        writer.Write(Me._NbBovinsArrondi)
        writer.Write(Me._AvecArticleFacultatif)
        ' The enum is written as its Int32 value and cast back on read, so reordering enum members
        ' changes what deserializes.
        writer.WriteOptimized(CInt(Me._CodeBarreVersion))
        writer.WriteOptimized(Me._TitreArticleFacultatif)

        writer.WriteOptimized(Me._CdTypeCotisTrfAtm)
        writer.WriteOptimized(Me._CdOrganismePrest)
        writer.Write(Me._ForcerDateValeur)
        writer.WriteOptimized(Me._DateValeurForcee)
        writer.Write(Me._UtiliserDateMiseFacturation)
        writer.Write(Me._AvecCaisseCoupDurVolaille)
        writer.Write(Me._AvecFactMouvements)
        writer.Write(Me._AvecFactBouclesNaisBov)
        writer.Write(Me._AvecFactBouclesR2)
        writer.Write(Me._AvecFactBouclesN98)
        writer.Write(Me._AvecFactBouclesR2Conv)
        writer.Write(Me._AvecFactVeauxCPB)
    End Sub

    ''' <summary>
    ''' Mirrors InternalSerializeOwnedData in exactly the same order. The base data is read first
    ''' because the base wrote it first.
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
        If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

        MyBase.InternalDeserializeOwnedData(reader, context)
        With reader
            Me._Campagne = DirectCast(.ReadObject, Annee)
            Me._Espece = DirectCast(.ReadObject(), RefFacturationDivers)
            Me._CdPrestation = .ReadOptimizedInt32()
            Me._Loaded_Articles = .ReadBoolean()
            Me._Articles = DirectCast(.ReadObject(), TypeCotisationArticleCollection)

            Me._Loaded_DetailsCoupDurVolaille = .ReadBoolean()
            Me._DetailsCoupDurVolaille = DirectCast(.ReadObject(), TypeCotisationCoupDurVolailleDetailCollection)
            Me._TauxMinRemiseNotifElectronique = .ReadOptimizedInt32()
            Me._AvecRemiseNotifElectronique = .ReadBoolean()
            Me._MinNbBovins = .ReadOptimizedDecimal()
            Me._MaxNbBovins = .ReadOptimizedDecimal()
            Me._Libelle = .ReadOptimizedString()
            Me._ModeSelection = DirectCast(.ReadObject(), RefFacturationDivers)
            Me._DepartementSelection = DirectCast(.ReadObject(), RefFacturationDivers)
            Me._SousTypeCotisation = DirectCast(.ReadObject(), RefFacturationDivers)
            Me._AvecRemboursementN98 = .ReadBoolean()
            Me._FranchiseRemboursementN98 = .ReadOptimizedInt32()
            Me._DtRechActifOC = .ReadOptimizedDateTime()
            Me._OnlyActifsDtJour = .ReadBoolean()
            Me._AvecForfaitNotifElec = .ReadBoolean()

            Me._AvecCotisationCPB = .ReadBoolean()
            Me._AvecDocCircOC = .ReadBoolean()
            Me._AvecForfaitElevageVolaille = .ReadBoolean()
            Me._AvecDetailVolaille = .ReadBoolean()
            Me._AvecFactBouclesN10 = .ReadBoolean()
            Me._AvecFactBouclesR2Elec = .ReadBoolean()
            Me._NbBovinsArrondi = .ReadBoolean()
            Me._AvecArticleFacultatif = .ReadBoolean()
            ' Casts the Int32 back to the enum without checking that the value is a defined
            ' member.
            Me._CodeBarreVersion = CType(.ReadOptimizedInt32(), CodeBarreCotisationVersion)
            Me._TitreArticleFacultatif = .ReadOptimizedString()

            Me._CdTypeCotisTrfAtm = .ReadOptimizedInt32()
            Me._CdOrganismePrest = .ReadOptimizedString()
            Me._ForcerDateValeur = .ReadBoolean()
            Me._DateValeurForcee = .ReadOptimizedDateTime()
            Me._UtiliserDateMiseFacturation = .ReadBoolean()
            Me._AvecCaisseCoupDurVolaille = .ReadBoolean()
            Me._AvecFactMouvements = .ReadBoolean()
            Me._AvecFactBouclesNaisBov = .ReadBoolean()
            Me._AvecFactBouclesR2 = .ReadBoolean()
            Me._AvecFactBouclesN98 = .ReadBoolean()
            Me._AvecFactBouclesR2Conv = .ReadBoolean()
            Me._AvecFactVeauxCPB = .ReadBoolean()
        End With
    End Sub
#End Region

#Region " Ajout spécifique à la duplication d'entité "

    ''' <summary>
    ''' Duplicates the entity through the base CopyCore and narrows the result to TypeCotisation.
    ''' </summary>
    Public Function Copy() As TypeCotisation Implements ICopyable(Of TypeCotisation).Copy
        Return DirectCast(MyBase.CopyCore(), TypeCotisation)
    End Function

#End Region

#Region " Implémentation des membres de BaseLordarenUpdatableDataEntity "

    ''' <summary>
    ''' Re-reads the current row by the key held in DatabasePrimaryKeyValue, through
    ''' dbo.sp_get_FAC_TYPE_COTISATION_Id.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
        Get
            Return ReadData(Me.IdTypeCotisation)
        End Get
    End Property

    ''' <summary>
    ''' Returns a new InterServicesDataWorker on each access. The same worker type is used by
    ''' ReadData, Load and IsUsed.
    ''' </summary>
    Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
        Get
            Return InterServicesDataWorker.NewInstance()
        End Get
    End Property

    ''' <summary>
    ''' Maps one row of the type-cotisation table onto the fields, bypassing the setters so that no
    ''' per-property change notification is raised for the bulk load. Nullable numeric and date
    ''' columns fall back to 0 or Date.MinValue, which the save path and the validation treat as
    ''' "not set".
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

        Dim dicEspece As CotisationEspeceDictionary
        Dim dicModeSelect As CotisationModeSelectionDictionary
        Dim dicDeptSelect As CotisationDeptSelectionDictionary
        Dim dicSousType As CotisationSousTypeDictionary

        ' The four reference dictionaries are obtained through NewInstance on every fill. Codes
        ' are trimmed before lookup, so a fixed-width value padded with spaces still matches its
        ' key.
        dicEspece = CotisationEspeceDictionary.NewInstance()
        dicModeSelect = CotisationModeSelectionDictionary.NewInstance()
        dicDeptSelect = CotisationDeptSelectionDictionary.NewInstance()
        dicSousType = CotisationSousTypeDictionary.NewInstance()

        ' The primary key is set first, so IdTypeCotisation is valid for everything that follows,
        ' including the lazy child loads.
        Me.SetObjectDatabasePrimaryKeyValue(CInt(dRow.Item("IdTypeCotisation")))
        ' Builds the four-digit year string from the stored two-digit code, for example "15"
        ' becomes "2015".
        Me._Campagne = New Annee("20" & dRow.Item("CdCampagne").ToString)
        Me._Espece = dicEspece.Item(dRow.Item("Espece").ToString.Trim())
        Me.CodeOrganisme = dRow.Item("CdOrganisme").ToString
        Me._CdPrestation = CInt(dRow.Item("CdPrestation"))
        ' A NULL rate becomes 0, which matches the rule that the rate is 0 while
        ' remote-notification discount is off.
        Me._TauxMinRemiseNotifElectronique = If(Not dRow.IsNull("TauxMinRemiseNotifElectronique"), CInt(dRow.Item("TauxMinRemiseNotifElectronique")), 0)
        Me._AvecRemiseNotifElectronique = CBool(dRow.Item("AvecRemiseNotifElectronique"))
        Me._MinNbBovins = If(Not dRow.IsNull("MinNbBovins"), CDec(dRow.Item("MinNbBovins")), 0D)
        Me._MaxNbBovins = If(Not dRow.IsNull("MaxNbBovins"), CDec(dRow.Item("MaxNbBovins")), 0D)
        Me._Libelle = dRow.Item("Libelle").ToString
        Me._ModeSelection = dicModeSelect.Item(dRow.Item("ModeSelection").ToString().Trim())
        Me._DepartementSelection = dicDeptSelect.Item(dRow.Item("DepartementSelection").ToString().Trim())
        Me._SousTypeCotisation = dicSousType.Item(dRow.Item("SousTypeCotisation").ToString().Trim())
        Me._AvecRemboursementN98 = CBool(dRow.Item("AvecRemboursementN98"))
        Me._FranchiseRemboursementN98 = If(Not dRow.IsNull("FranchiseRemboursementN98"), CInt(dRow.Item("FranchiseRemboursementN98")), 0)
        ' Date.MinValue marks a missing date, and OnValidating tests for exactly this value.
        Me._DtRechActifOC = If(Not dRow.IsNull("DtRechActifOC"), CDate(dRow.Item("DtRechActifOC")), Date.MinValue)
        Me._OnlyActifsDtJour = CBool(dRow.Item("OnlyActifsDtJour"))
        Me._AvecForfaitNotifElec = CBool(dRow.Item("AvecForfaitNotifElec"))

        Me._AvecCotisationCPB = CBool(dRow.Item("AvecCotisationCPB"))
        Me._AvecDocCircOC = CBool(dRow.Item("AvecDocCircOC"))
        Me._AvecForfaitElevageVolaille = CBool(dRow.Item("AvecForfaitElevageVolaille"))
        Me._AvecDetailVolaille = CBool(dRow.Item("AvecDetailVolaille"))
        Me._AvecFactBouclesN10 = CBool(dRow.Item("AvecFactBouclesN10"))
        Me._AvecFactBouclesR2Elec = CBool(dRow.Item("AvecFactBouclesR2Elec"))
        Me._NbBovinsArrondi = CBool(dRow.Item("NbbovinsArrondi"))
        Me._AvecArticleFacultatif = CBool(dRow.Item("AvecArticleFacultatif"))
        ' The column is cast through Integer into the enum. MajCodeBarreVersion below may still
        ' change it.
        Me._CodeBarreVersion = CType(CInt(dRow.Item("CodeBarreVersion")), CodeBarreCotisationVersion)
        Me._TitreArticleFacultatif = If(Not dRow.IsNull("TitreArticleFacultatif"), dRow.Item("TitreArticleFacultatif").ToString, String.Empty)

        ' A NULL transfer id becomes 0, so HasTransfertAtm reads False.
        Me._CdTypeCotisTrfAtm = If(Not dRow.IsNull("CdTypeCotisTrfAtm"), CInt(dRow.Item("CdTypeCotisTrfAtm")), 0)
        Me._CdOrganismePrest = dRow.Item("CdOrganismePrest").ToString
        Me._ForcerDateValeur = CBool(dRow.Item("ForcerDateValeur"))
        Me._DateValeurForcee = If(Not dRow.IsNull("DateValeurForcee"), CDate(dRow.Item("DateValeurForcee")), Date.MinValue)
        Me._UtiliserDateMiseFacturation = CBool(dRow.Item("UseDtMiseFact"))
        Me._AvecCaisseCoupDurVolaille = CBool(dRow.Item("AvecCaisseCoupDurVolaille"))

        Me._AvecFactMouvements = CBool(dRow.Item("AvecFactMouvements"))
        Me._AvecFactBouclesNaisBov = CBool(dRow.Item("AvecFactBouclesNaisBov"))
        Me._AvecFactBouclesR2 = CBool(dRow.Item("AvecFactBouclesR2"))
        Me._AvecFactBouclesN98 = CBool(dRow.Item("AvecFactBouclesN98"))
        Me._AvecFactBouclesR2Conv = CBool(dRow.Item("AvecFactBouclesR2Conv"))
        Me._AvecFactVeauxCPB = CBool(dRow.Item("AvecFactVeauxCPB"))

        ' Both lazy flags are cleared so that a refreshed row also reloads its children on next
        ' access, instead of keeping collections from an earlier state.
        Me._Loaded_Articles = False
        Me._Loaded_DetailsCoupDurVolaille = False

        ' Recomputes the barcode version from _AvecArticleFacultatif right after loading. For
        ' example, a row with version 1 and AvecArticleFacultatif set becomes version 2, with
        ' change notifications raised.
        MajCodeBarreVersion()
    End Sub

    ''' <summary>Sauvegarder en base cette entité métier</summary>
    Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
        ' InputOutput parameter: on insert it is sent as DBNull and the procedure returns the new
        ' key in it. Otherwise it carries the current IdTypeCotisation.
        Dim pIdTypeCotisation As New SqlParameter("@IdTypeCotisation", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdTypeCotisation))}
        ' The same procedure serves every mode through @MODE. Code values come from the reference
        ' entries' ValRef through the Code* properties, and Notation2Chiffres requires _Campagne
        ' to be set, which OnValidating enforces.
        Dim qr As GallaTor.Data.QueryResult = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_TYPE_COTISATION",
            New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
            pIdTypeCotisation,
            New SqlParameter("@CdCampagne", SqlDbType.Char, 2) With {.Value = FillParameter(Me._Campagne.Notation2Chiffres)},
            New SqlParameter("@Espece", SqlDbType.Char, 2) With {.Value = FillParameter(Me.CodeEspece)},
            New SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(Me.CodeOrganisme)},
            New SqlParameter("@CdPrestation", SqlDbType.Int) With {.Value = FillParameter(Me._CdPrestation)},
            New SqlParameter("@TauxMinRemiseNotifElectronique", SqlDbType.Int) With {.Value = FillParameter(Me._TauxMinRemiseNotifElectronique)},
            New SqlParameter("@AvecRemiseNotifElectronique", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecRemiseNotifElectronique)},
            New SqlParameter("@MinNbBovins", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Me._MinNbBovins)},
            New SqlParameter("@MaxNbBovins", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Me._MaxNbBovins)},
            New SqlParameter("@Libelle", SqlDbType.VarChar, 100) With {.Value = FillParameter(Me._Libelle)},
            New SqlParameter("@ModeSelection", SqlDbType.VarChar, 4) With {.Value = FillParameter(Me.CodeModeSelection)},
            New SqlParameter("@DepartementSelection", SqlDbType.VarChar, 2) With {.Value = FillParameter(Me.CodeDepartementSelection)},
            New SqlParameter("@SousTypeCotisation", SqlDbType.VarChar, 4) With {.Value = FillParameter(Me.CodeSousTypeCotisation)},
            New SqlParameter("@AvecRemboursementN98", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecRemboursementN98)},
            New SqlParameter("@FranchiseRemboursementN98", SqlDbType.Int) With {.Value = FillParameter(Me._FranchiseRemboursementN98)},
            New SqlParameter("@DtRechActifOC", SqlDbType.DateTime) With {.Value = FillParameter(Me._DtRechActifOC)},
            New SqlParameter("@OnlyActifsDtJour", SqlDbType.Bit) With {.Value = FillParameter(Me._OnlyActifsDtJour)},
            New SqlParameter("@AvecForfaitNotifElec", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecForfaitNotifElec)},
            New SqlParameter("@AvecCotisationCPB", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecCotisationCPB)},
            New SqlParameter("@AvecDocCircOC", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecDocCircOC)},
            New SqlParameter("@AvecForfaitElevageVolaille", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecForfaitElevageVolaille)},
            New SqlParameter("@AvecDetailVolaille", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecDetailVolaille)},
            New SqlParameter("@AvecFactBouclesN10", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactBouclesN10)},
            New SqlParameter("@AvecFactBouclesR2Elec", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactBouclesR2Elec)},
            New SqlParameter("@NbBovinsArrondi", SqlDbType.Bit) With {.Value = FillParameter(Me._NbBovinsArrondi)},
            New SqlParameter("@AvecArticleFacultatif", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecArticleFacultatif)},
            New SqlParameter("@CodeBarreVersion", SqlDbType.Int) With {.Value = FillParameter(CInt(Me._CodeBarreVersion))},
            New SqlParameter("@TitreArticleFacultatif", SqlDbType.VarChar, 30) With {.Value = FillParameter(Me._TitreArticleFacultatif)},
            New SqlParameter("@CdTypeCotisTrfAtm", SqlDbType.Int) With {.Value = If(Me._CdTypeCotisTrfAtm = 0, DBNull.Value, CObj(Me._CdTypeCotisTrfAtm))},
            New SqlParameter("@CdOrganismePrest", SqlDbType.Char, 5) With {.Value = FillParameter(Me._CdOrganismePrest)},
            New SqlParameter("@ForcerDateValeur", SqlDbType.Bit) With {.Value = FillParameter(Me._ForcerDateValeur)},
            New SqlParameter("@DateValeurForcee", SqlDbType.DateTime) With {.Value = FillParameter(Me._DateValeurForcee)},
            New SqlParameter("@UseDtMiseFact", SqlDbType.Bit) With {.Value = FillParameter(Me._UtiliserDateMiseFacturation)},
            New SqlParameter("@AvecCaisseCoupDurVolaille", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecCaisseCoupDurVolaille)},
            New SqlParameter("@AvecFactMouvements", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactMouvements)},
            New SqlParameter("@AvecFactBouclesNaisBov", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactBouclesNaisBov)},
            New SqlParameter("@AvecFactBouclesR2", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactBouclesR2)},
            New SqlParameter("@AvecFactBouclesN98", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactBouclesN98)},
            New SqlParameter("@AvecFactBouclesR2Conv", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactBouclesR2Conv)},
            New SqlParameter("@AvecFactVeauxCPB", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactVeauxCPB)})
        ' The base class interprets the QueryResult. The new key is only applied when it reports
        ' success and the mode is an insert.
        Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
        ' Sur une insertion, la procédure rend la clé créée.
        If success AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdTypeCotisation.Value))
        Return success
    End Function

    ''' <summary>
    ''' Runs after the parent insert, once IdTypeCotisation holds the key from the procedure. Each
    ''' child is re-pointed to this instance and saved in turn, and the method stops with False at
    ''' the first failed child save.
    ''' </summary>
    Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
        For Each item As TypeCotisationArticle In Me.Articles
            ' Deleted children are skipped, because nothing exists in the database yet for them
            ' under a freshly inserted parent.
            If item.DataState <> DataState.Deleted Then
                item.TypeCotisation = Me
                If Not item.SaveToDatabase Then
                    Return False
                End If
            End If
        Next

        ' Same loop for the detail collection. It only runs once every article has saved
        ' successfully.
        For Each item As TypeCotisationCoupDurVolailleDetail In Me.DetailsCoupDurVolaille
            If item.DataState <> DataState.Deleted Then
                item.TypeCotisation = Me
                If Not item.SaveToDatabase Then
                    Return False
                End If
            End If
        Next

        Return MyBase.DependanceUpdateAfterAdding()
    End Function

    ''' <summary>
    ''' Before the parent row is updated, each collection is saved as a whole, but only if it was
    ''' already loaded and is dirty. An untouched collection is never loaded just to be saved.
    ''' </summary>
    Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
        If Me._Loaded_Articles AndAlso Me.Articles IsNot Nothing Then
            If Me.Articles.IsDirty Then
                If Me.Articles.SaveToDatabase = False Then
                    Return False
                End If
            End If
        End If

        If Me._Loaded_DetailsCoupDurVolaille AndAlso Me.DetailsCoupDurVolaille IsNot Nothing Then
            If Me.DetailsCoupDurVolaille.IsDirty Then
                If Me.DetailsCoupDurVolaille.SaveToDatabase = False Then
                    Return False
                End If
            End If
        End If

        Return MyBase.DependanceUpdateBeforeModifying()
    End Function

    ''' <summary>
    ''' Before the parent row is deleted, dirty collections are saved first, so pending child
    ''' removals such as those queued by Delete reach the database ahead of the parent. Reading
    ''' Articles here loads the collection if it was not loaded yet.
    ''' </summary>
    Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
        If Me.Articles IsNot Nothing Then
            If Me.Articles.IsDirty Then
                If Me.Articles.SaveToDatabase = False Then
                    Return False
                End If
            End If
        End If

        If Me.DetailsCoupDurVolaille IsNot Nothing Then
            If Me.DetailsCoupDurVolaille.IsDirty Then
                If Me.DetailsCoupDurVolaille.SaveToDatabase = False Then
                    Return False
                End If
            End If
        End If

        Return MyBase.DependanceUpdateBeforeDeleting()
    End Function

    ''' <summary>
    ''' Runs the base validation, then the entity checks in a fixed order. The first failing rule
    ''' shows one warning through UserMessage, sets e.Validated to False and returns, so the user
    ''' sees only the earliest problem.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
        If e Is Nothing Then Throw New ArgumentNullException("e")

        MyBase.OnValidating(e)

        If (Me._Campagne Is Nothing) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La campagne de ce type de cotisation est obligatoire !")
            e.Validated = False
            Return
        End If

        If (String.IsNullOrEmpty(Me.CodeOrganisme)) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code organisme propiétaire de ce type de cotisation est obligatoire !")
            e.Validated = False
            Return
        End If

        If (String.IsNullOrEmpty(Me.CodeOrganismePrestation)) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code organisme de prestation de ce type de cotisation est obligatoire !")
            e.Validated = False
            Return
        End If

        If (Me._Espece Is Nothing) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "L'espèce concernée par ce type de cotisation est obligatoire !")
            e.Validated = False
            Return
        End If

        If (String.IsNullOrEmpty(Me._Libelle)) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le libelle de ce type de cotisation est obligatoire !")
            e.Validated = False
            Return
        End If

        If (Me._ModeSelection Is Nothing) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le mode de selection pour ce type de cotisation est obligatoire !")
            e.Validated = False
            Return
        End If

        If (Me._DepartementSelection Is Nothing) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le département sélectionné pour ce type de cotisation est obligatoire !")
            e.Validated = False
            Return
        End If

        If (Me._SousTypeCotisation Is Nothing) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le sous-type pour ce type de cotisation est obligatoire !")
            e.Validated = False
            Return
        End If

        ' Together with the next check this makes the title required exactly when
        ' AvecArticleFacultatif is True, so the two must always agree.
        If (String.IsNullOrEmpty(Me._TitreArticleFacultatif) And Me._AvecArticleFacultatif) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le titre du groupe d'articles facultatifs de ce type de cotisation est obligatoire si des articles facultatifs sont présents !")
            e.Validated = False
            Return
        End If

        If (Not String.IsNullOrEmpty(Me._TitreArticleFacultatif) And (Not Me._AvecArticleFacultatif)) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le titre du groupe d'articles facultatifs de ce type de cotisation ne doit être renseigné que si des articles facultatifs sont présents !")
            e.Validated = False
            Return
        End If

        ' Stays False unless one of the species branches below matches. An unknown ValRef
        ' therefore falls through to the "not recognised" warning.
        Dim flgEspeceValide As Boolean = False
        '-- Si l'espece est un bovins (differentes caractéristiques possibles propres aux bovins)
        If (Me._Espece.ValRef = "BO" Or Me._Espece.ValRef = "MI") Then
            flgEspeceValide = True
            ' The checks run in order. For example, Min 10 and Max 0 fails here. Min -5 and Max 0
            ' also fails here, before the negative check. Min 50 and Max 20 passes the first three
            ' checks and fails the min-greater-than-max check.
            If (Me._MinNbBovins <> 0 And Me._MaxNbBovins = 0) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le nombre maximun de bovins doit aussi être renseigné si le nombre minimum est renseigné pour ce type de cotisation !")
                e.Validated = False
                Return
            End If

            If (Me._MinNbBovins = 0 And Me._MaxNbBovins <> 0) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le nombre minimum de bovins doit aussi être renseigné si le nombre maximum est renseigné pour ce type de cotisation !")
                e.Validated = False
                Return
            End If

            If (Me._MinNbBovins < 0 Or Me._MaxNbBovins < 0) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le nombre minimum ou maximum de bovins ne doit pas être négatif pour ce type de cotisation !")
                e.Validated = False
                Return
            End If

            If (Me._MinNbBovins <> 0 And Me._MaxNbBovins <> 0 And Me._MinNbBovins > Me._MaxNbBovins) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le nombre minimum de bovins ne peut être supérieur au maximum de bovins pour ce type de cotisation !")
                e.Validated = False
                Return
            End If
        End If
            '--Si l'espece est un ovin caprin (differentes caractéristiques possibles propres aux ovins ou caprins)
        If (Me._Espece.ValRef = "OC" Or Me._Espece.ValRef = "MI") Then
            flgEspeceValide = True
            If (Me._DtRechActifOC = Date.MinValue) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Pour une cotisation Ovine/Caprine, une date de recherche des cheptels actifs doit être définie !")
                e.Validated = False
                Return
            End If

            '--Si l'espece est volaille (différentes caractéristiques possibles propres aux volailles)
        ElseIf (Me._Espece.ValRef = "VO") Then
            flgEspeceValide = True
            If Not Me._AvecDetailVolaille Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Pour une cotisation Volaille, l'utilisation du <Détail volaille> est obligatoire !")
                e.Validated = False
                Return
            End If
        End If

        ' Reached only when ValRef is none of "BO", "MI", "OC" or "VO". _Espece is known to be
        ' non-Nothing here from the earlier check.
        If Not flgEspeceValide Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "L'espèce <{0}> n'est pas reconnue !", Me._Espece.ValRef)
            e.Validated = False
            Return
        End If

        ' _CdPrestation is 0 when no prestation was ever set or when the Prestation setter
        ' received Nothing.
        If (Me._CdPrestation = 0) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La prestation rattachée à ce type de cotisation est obligatoire !")
            e.Validated = False
            Return
        End If

        ' This rule and the next one match the resets done by the AvecRemboursementN98 and
        ' AvecRemiseNotifElectronique setters, which force the linked number back to 0 when their
        ' flag is turned off.
        If (Not Me._AvecRemboursementN98 And Me._FranchiseRemboursementN98 > 0) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecRemboursementN98' activée si une franchise de remboursement N98 est définie !")
            e.Validated = False
            Return
        End If

        If (Not Me._AvecRemiseNotifElectronique And Me._TauxMinRemiseNotifElectronique > 0) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecRemiseNotifElectronique' activée si un taux de remise pour notification électronique est défini !")
            e.Validated = False
            Return
        End If

        ' The article rules are skipped for a deleted entity. Delete clears Articles, so the "at
        ' least one article" rule would otherwise block every deletion.
        If (Me.DataState <> DataState.Deleted) Then

            '-- Vérifier que au moins un article est défini --
            If (Me.Articles.Count = 0) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Au moins un article doit être défini pour ce type de cotisation !")
                e.Validated = False
                Return
            End If

            '-- Vérifier qu'un même article n'est utilisé pour 2 entrées ou plus --
            Dim hsh As New HashSet(Of Integer)
            ' The HashSet catches a second article with the same CodeTarifArticle. For example,
            ' codes 12, 15 and 12 fail on the third entry.
            For Each artCotis As TypeCotisationArticle In Me.Articles
                If hsh.Contains(artCotis.CodeTarifArticle) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Pour un même type de cotisation, chaque article doit faire référence à un tarif différent !")
                    e.Validated = False
                    Return
                End If

                hsh.Add(artCotis.CodeTarifArticle)
            Next
            '-- Vérifier les cas d'incompatibilité entre les paramètres du type de cotisation et les articles le contenant --
            If (Not Me._AvecRemiseNotifElectronique And Me.Articles.HasRemiseNotificationElectronique) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecRemiseNotifElectronique' activée étant donné qu'un article de remise pour notification électronique est défini !")
                e.Validated = False
                Return
            End If
            If (Me._AvecRemiseNotifElectronique And (Not Me.Articles.HasRemiseNotificationElectronique)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un article de remise pour notification électronique doit être défini car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If
            If (Not Me._AvecRemboursementN98 And Me.Articles.HasRemboursementBouclesN98) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecRemboursementN98' activée étant donné qu'un article de remboursement N98 est défini !")
                e.Validated = False
                Return
            End If
            If (Me._AvecRemboursementN98 And (Not Me.Articles.HasRemboursementBouclesN98)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un article de remboursement N98 doit être défini car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If

            If (Not Me._AvecForfaitNotifElec And Me.Articles.HasForfaitNotificationElectronique) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecForfaitNotifElec' activée étant donné qu'un article de forfait notification électronique est défini !")
                e.Validated = False
                Return
            End If
            If (Me._AvecForfaitNotifElec And (Not Me.Articles.HasForfaitNotificationElectronique)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un article de forfait notification électronique doit être défini car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If

            If (Not Me._AvecCotisationCPB And Me.Articles.HasCotisationCpb) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecCotisationCPB' activée étant donné qu'un article de cotisation C.P.B est défini !")
                e.Validated = False
                Return
            End If
            If (Me._AvecCotisationCPB And (Not Me.Articles.HasCotisationCpb)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un article de cotistion C.P.B doit être défini car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If

            If (Not Me._AvecDocCircOC And Me.Articles.HasDocumentCirculationOC) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecDocumentCirculationOC' activée étant donné qu'un article de facturation de document de circulation Ovin/Caprin est défini !")
                e.Validated = False
                Return
            End If
            If (Me._AvecDocCircOC And (Not Me.Articles.HasDocumentCirculationOC)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un article de facturation de document de circulation Ovin/Caprin doit être défini car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If

            If (Not Me._AvecForfaitElevageVolaille And Me.Articles.HasForfaitElevageVolaille) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecForfaitElevageVolaille' activée étant donné qu'un article de forfait élevage volailles est défini !")
                e.Validated = False
                Return
            End If
            If (Me._AvecForfaitElevageVolaille And (Not Me.Articles.HasForfaitElevageVolaille)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un article de forfait élevage volailles doit être défini car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If

            If (Not Me._AvecDetailVolaille And Me.Articles.HasDetailVolaille) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecDetailVolaille' activée étant donné qu'un article de C.V.O volailles est défini !")
                e.Validated = False
                Return
            End If
            If (Me._AvecDetailVolaille And (Not Me.Articles.HasDetailVolaille)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un article de C.V.O volailles doit être défini car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If

            If (Not Me._AvecFactBouclesN10 And Me.Articles.HasFactBouclesN10) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecFactBouclesN10' activée étant donné qu'un article de facturation de boucles N10 est défini !")
                e.Validated = False
                Return
            End If
            If (Me._AvecFactBouclesN10 And (Not Me.Articles.HasFactBouclesN10)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un ou plusieurs articles de facturation de boucles N10 doivent être définis car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If

            If (Not Me._AvecFactBouclesR2Elec And Me.Articles.HasFactBouclesR2Elec) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecFactBouclesR2Elec' activée étant donné qu'un article de facturation de boucle R2 électronique est défini !")
                e.Validated = False
                Return
            End If
            If (Me._AvecFactBouclesR2Elec And (Not Me.Articles.HasFactBouclesR2Elec)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un ou plusieurs articles de facturation de boucle R2 électronique doivent être définis car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If

            If (Not Me._AvecArticleFacultatif And Me.Articles.HasArticleFacultatif) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecArticleFacultatif' activée étant donné qu'un article de facturation facultatif est défini !")
                e.Validated = False
                Return
            End If
            If (Me._AvecArticleFacultatif And Not Me.Articles.HasArticleFacultatif) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un article de facturation facultatif doit être défini car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If

            If (Not Me._AvecCaisseCoupDurVolaille And Me.Articles.HasFactCaisseCoupDurVolailles) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecCaisseCoupDurVolaille' activée étant donné qu'un article de facturation de 'Caisse Coup Dur - Volailles' est défini !")
                e.Validated = False
                Return
            End If
            If (Me._AvecCaisseCoupDurVolaille And Not Me.Articles.HasFactCaisseCoupDurVolailles) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un article de 'Caisse Coup Dur - Volailles' doit être défini car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If
            ' Reading DetailsCoupDurVolaille loads the detail collection if needed, so this check
            ' always counts database entries plus pending ones.
            If (Me._AvecCaisseCoupDurVolaille And Me.DetailsCoupDurVolaille.Count = 0) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Au moins un type de volaille pour 'Caisse Coup Dur - Volailles' doit être défini car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If

            If (Not Me._AvecFactMouvements And Me.Articles.HasFactMouvements) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecFactMouvements' activée étant donné qu'un article de facturation de 'Mouvement' est défini !")
                e.Validated = False
                Return
            End If
            If (Me._AvecFactMouvements And Not Me.Articles.HasFactMouvements) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un article de 'Facturation Mouvements' doit être défini car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If

            ' These four flags are only checked one way: setting one requires its article, but an
            ' article of that kind without the flag is not rejected here.
            If (Me._AvecFactBouclesNaisBov And Not Me.Articles.HasFactBouclesNaisBovin) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un ou plusieurs articles de facturation de boucles bovines de naissance doivent être définis car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If
            If (Me._AvecFactBouclesR2 And Not Me.Articles.HasFactBouclesR2) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un ou plusieurs articles de facturation de boucles bovines de rebouclage doivent être définis car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If
            If (Me._AvecFactBouclesN98 And Not Me.Articles.HasFactBouclesN98) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un ou plusieurs articles de facturation de boucles N98 doivent être définis car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If
            If (Me._AvecFactBouclesR2Conv And Not Me.Articles.HasFactBouclesR2Conv) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un ou plusieurs articles de facturation de boucles R2 conventionnelles doivent être définis car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If
            ' Mutual exclusions between the whole-family flags and their subset flags. For
            ' example, AvecFactBouclesNaisBov with AvecFactBouclesN10 fails even when matching
            ' articles exist.
            If (Me._AvecFactBouclesNaisBov And (Me._AvecFactBouclesN10 Or Me._AvecFactBouclesN98)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La facturation de toutes les boucles de naissance bovines ne peut être activée conjointement à une facturation des boucles N10 et/ou N98 !")
                e.Validated = False
                Return
            End If
            If (Me._AvecFactBouclesR2 And (Me._AvecFactBouclesR2Conv Or Me._AvecFactBouclesR2Elec)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La facturation de toutes les boucles de rebouclage R2 ne peut être activée conjointement à une facturation des boucles R2 conventionnelles et/ou électroniques !")
                e.Validated = False
                Return
            End If

            If (Not Me._AvecFactVeauxCPB And Me.Articles.HasFactVeauxCPB) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de cotisation doit avoir l'option 'AvecFactVeauxCPB' activée étant donné qu'un article de facturation de 'Veaux soumis à la CPB' est défini !")
                e.Validated = False
                Return
            End If

            If (Me._AvecFactVeauxCPB And Not Me.Articles.HasFactVeauxCPB) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un article de facturation de veaux soumis à la CPB doit être défini car cette option est activée dans les paramètres généraux de ce type de cotisation !")
                e.Validated = False
                Return
            End If

        End If
    End Sub

    ''' <summary>
    ''' Refuses deletion when IsUsed reports linked records in the database. Otherwise it empties
    ''' Articles so the children are removed with the parent, then lets the base class mark the
    ''' entity deleted.
    ''' </summary>
    Public Overrides Function Delete() As Boolean

        If Me.EstUtilise Then
            UserMessage.MessageCritical(Me.WarnTitleSuppressionImpossible, "Le type de cotisation '{0}' ne peut être supprimé car il y a des élements qui y sont rattachés !", Me.DatabasePrimaryKeyValue)
            Return False
        End If

        ' Set before Clear so that removing each article from the list counts as deleting it,
        ' rather than only detaching it from the collection.
        Me.Articles.DeleteOnListRemove = True
        Me.Articles.Clear()
        Return MyBase.Delete()
    End Function

#End Region

#Region " Implémentation des membres de UpdatableDataEntity "

    ''' <summary>
    ''' Identity shown in messages: the numeric key formatted through ToNumberInvariantString.
    ''' </summary>
    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            Return Me.IdTypeCotisation.ToNumberInvariantString
        End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Type de cotisation"
        End Get
    End Property

#End Region

#Region " Propriétés "

    ''' <summary>
    ''' Obtient (ne peut pas définir) l'ID relationnel.
    ''' </summary>
    Public ReadOnly Property IdTypeCotisation() As Integer
        Get
            ' The base stores the key as an object, and this property narrows it to Integer.
            Return CType(MyBase.DatabasePrimaryKeyValue, Integer)
        End Get
    End Property

    ''' <summary>
    ''' Obtient ou définit le 2 chiffres de l'année de la campagne.
    ''' </summary>
    Public Property CodeCampagne() As String
        Get
            ' Returns an empty string when no campaign is set, so callers can compare codes
            ' without a null check.
            If (Me.Campagne Is Nothing) Then
                Return String.Empty
            End If

            Return Me._Campagne.Notation2Chiffres
        End Get
        Set(ByVal value As String)
            ' Compares with the current code rather than the Annee, so setting the same two digits
            ' again does nothing. Any change goes through Campagne to raise its notifications.
            If (Not Object.Equals(Me.CodeCampagne, value)) Then
                Me.Campagne = New Annee(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient (ne peut pas définir) le libelle de la campagne.
    ''' </summary>
    Public ReadOnly Property LibelleCampagne() As String
        Get
            If (Me.Campagne Is Nothing) Then
                Return String.Empty
            End If

            ' Notation4Chiffres gives the four-digit form, which is also what
            ' CreateTypeCotisationPourTransfertAtm appends to its labels.
            Return Me._Campagne.Notation4Chiffres
        End Get
    End Property

    ''' <summary>
    ''' Obtient ou définit le code campagne du type de cotisation
    ''' </summary>
    Public Property Campagne() As Annee
        Get
            Return Me._Campagne
        End Get
        Set(ByVal value As Annee)
            ' Notifies CodeCampagne and LibelleCampagne together with Campagne, because both are
            ' computed from _Campagne.
            If (Not Object.Equals(Me.Campagne, value)) Then
                MyBase.OnPropertyChanging("Campagne", "CodeCampagne", "LibelleCampagne")
                Me._Campagne = value
                MyBase.OnPropertyChanged("Campagne", "CodeCampagne", "LibelleCampagne")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit l'instance Organisme de l'organisme propriétaire de ce type de cotisation.
    ''' Le 5 lettres code de l'organisme n'est pas géré en option, il est obligatoire.
    ''' </summary>
    Public Shadows Property Organisme() As Organisme
        Get
            ' Shadows the base member and simply forwards to it, so both names reach the same
            ' stored organism.
            Return MyBase.Organisme
        End Get
        Set(ByVal value As Organisme)
            MyBase.Organisme = value
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit le code Organisme propriétaire de ce type de cotisation.
    ''' Le 5 lettres code de l'organisme n'est pas géré en option, il est obligatoire.
    ''' </summary>
    Public Shadows Property CodeOrganisme() As String
        Get
            ' Forwards to the base code. FillEntityFromDataRow writes the CdOrganisme column
            ' through this property, and OnValidating requires it to be non-empty.
            Return MyBase.CodeOrganisme
        End Get
        Set(ByVal value As String)
            MyBase.CodeOrganisme = value
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit le code espèce du type de cotisation.
    ''' </summary>
    Public Property CodeEspece() As String
        Get
            ' Returns "" when no species is set. HasEspeceBovins and the other HasEspece*
            ' properties rely on this so they read False instead of failing.
            If (Me._Espece IsNot Nothing) Then
                Return Me._Espece.ValRef
            Else : Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            ' Only codes present in CotisationEspeceDictionary are applied. An unknown code leaves
            ' the current species unchanged without any message.
            If (Not Object.Equals(Me.CodeEspece, value)) Then
                Dim dic As CotisationEspeceDictionary = CotisationEspeceDictionary.NewInstance
                If (dic.ContainsKey(value)) Then
                    Me.Espece = dic.Item(value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient le libellé de l'Espece du type de cotisation.
    ''' </summary>
    Public ReadOnly Property LibelleEspece() As String
        Get
            If (Me._Espece IsNot Nothing) Then
                Return Me._Espece.LibRef
            End If

            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Obtient ou définit l'espece du type de cotistion
    ''' </summary>
    Public Overloads Property Espece() As RefFacturationDivers
        Get
            Return Me._Espece
        End Get
        Set(ByVal value As RefFacturationDivers)
            If (Not Object.Equals(Me.Espece, value)) Then
                ' Notifies every property derived from _Espece, including the three HasEspece*
                ' flags, so bound views refresh together.
                MyBase.OnPropertyChanging("Espece", "CodeEspece", "LibelleEspece", "HasEspeceBovins", "HasEspeceOvinsCaprins", "HasEspeceVolailles")
                Me._Espece = value
                MyBase.OnPropertyChanged("Espece", "CodeEspece", "LibelleEspece", "HasEspeceBovins", "HasEspeceOvinsCaprins", "HasEspeceVolailles")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient si l'espèce concernée est un bovins
    ''' </summary>
    Public ReadOnly Property HasEspeceBovins() As Boolean
        Get
            ' "MI" counts as bovine here and as ovine/caprine in the next property, the same way
            ' OnValidating treats it.
            Return (Me.CodeEspece = "BO" Or Me.CodeEspece = "MI")
        End Get
    End Property

    ''' <summary>
    ''' Obtient si l'espèce concernée est un ovins/caprins
    ''' </summary>
    Public ReadOnly Property HasEspeceOvinsCaprins() As Boolean
        Get
            Return (Me.CodeEspece = "OC" Or Me.CodeEspece = "MI")
        End Get
    End Property

    ''' <summary>
    ''' Obtient si l'espèce concernée est une volaille
    ''' </summary>
    Public ReadOnly Property HasEspeceVolailles() As Boolean
        Get
            Return (Me.CodeEspece = "VO")
        End Get
    End Property

    ''' <summary>
    ''' Obtient ou définit le CODE de la prestation relié à ce type de cotisation.
    ''' </summary>
    Public Property CodePrestation() As Integer
        Get
            Return Me._CdPrestation
        End Get
        Set(ByVal value As Integer)
            ' A new code is accepted only if Prestation.GetPrestation finds it. Otherwise the
            ' value is silently ignored.
            If (Not Object.Equals(Me._CdPrestation, value)) Then
                If Prestation.GetPrestation(value) IsNot Nothing Then
                    MyBase.OnPropertyChanging("Prestation", "CodePrestation")
                    Me._CdPrestation = value
                    MyBase.OnPropertyChanged("Prestation", "CodePrestation")
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtientou définit l'instance de la Prestation reliée à ce type de cotisation 
    '''  </summary>
    ''' <remarks>
    ''' valeur possible  Prestation A01, ce qui définit la prestation comme entière
    ''' Dans ce cas là, les cotisations rattachées se diviseront entre caisse et ATM conjointement.
    ''' valeur possible Prestation A90, ce qui définit la prestation comme caisse
    ''' valeur possible Prestation A95, ce qui définit la prestation comme ATM
    ''' </remarks>
    Public Property Prestation() As Prestation
        Get
            ' Resolved on every read from _CdPrestation rather than cached.
            Return Prestation.GetPrestation(Me._CdPrestation)
        End Get
        Set(ByVal value As Prestation)
            ' Nothing is stored as 0, which OnValidating then rejects as a missing prestation.
            Dim idPrestation As Integer = If(value Is Nothing, 0, value.IdPrestation)
            If (Not Object.Equals(Me._CdPrestation, idPrestation)) Then
                MyBase.OnPropertyChanging("Prestation", "CodePrestation")
                Me._CdPrestation = idPrestation
                MyBase.OnPropertyChanged("Prestation", "CodePrestation")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient un booléen indiquant si des facturations (via catégorie ou article) sont appliquées sur ce type de cotisation
    ''' </summary>
    Public ReadOnly Property EstUtilise() As Boolean
        Get
            ' Each read runs a database query through IsUsed. Delete relies on it to refuse
            ' removing a type that is in use.
            Return IsUsed(Me)
        End Get
    End Property

    ''' <summary>
    ''' Obtient une collection d'entité TYPE COTISATION ARTICLE rattachée au type de cotisation.
    ''' </summary>
    ''' <remarks>Récupère les articles propres au type de cotisation</remarks>
    Public ReadOnly Property Articles() As TypeCotisationArticleCollection
        Get
            ' The first read loads the collection from the database, and later reads return the
            ' same instance until FillEntityFromDataRow clears the loaded flag.
            Me.LoadRelatedArticles()
            Return Me._Articles
        End Get
    End Property

    ''' <summary>
    ''' Obtient ou définit le taux maximum de la remise attribuée en cas de notification éléctronique concernant ce type de cotisation
    ''' </summary>
    ''' <remarks>valeurs possibles : 30, 40 ou 50</remarks>
    Public Property TauxMinRemiseNotifElectronique() As Integer
        Get
            Return Me._TauxMinRemiseNotifElectronique
        End Get
        Set(ByVal value As Integer)
            ' Stores the value as given, with no range check. Only OnValidating ties it to
            ' AvecRemiseNotifElectronique.
            If (Not Object.Equals(Me._TauxMinRemiseNotifElectronique, value)) Then
                MyBase.OnPropertyChanging("TauxMinRemiseNotifElectronique")
                Me._TauxMinRemiseNotifElectronique = value
                MyBase.OnPropertyChanged("TauxMinRemiseNotifElectronique")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit un boolean spécifiant si une remise peut être attribuée pour notifications électroniques
    ''' </summary>
    ''' <remarks>La valeur TauxMinRemiseNotifElectronique est forcée à Zéro si cette option est spécifiée à False</remarks>
    Public Property AvecRemiseNotifElectronique() As Boolean
        Get
            Return Me._AvecRemiseNotifElectronique
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecRemiseNotifElectronique, value)) Then
                MyBase.OnPropertyChanging("AvecRemiseNotifElectronique")
                Me._AvecRemiseNotifElectronique = value
                ' Turning the option off also resets the rate through its property, so the rate's
                ' own notifications fire inside this change and the rule checked at validation
                ' stays satisfied.
                If (Not Me._AvecRemiseNotifElectronique) Then Me.TauxMinRemiseNotifElectronique = 0
                MyBase.OnPropertyChanged("AvecRemiseNotifElectronique")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit la valeur minimum du nombre de Bovins sur laquelle s'applique ce type de cotisation
    ''' </summary>
    ''' <remarks>Si aucune limite n'est spécifiée, MinimumNombreBovins et MaximumNombreBovins sont à 0</remarks>
    Public Property MinimumNombreBovins() As Decimal
        Get
            Return Me._MinNbBovins
        End Get
        Set(ByVal value As Decimal)
            ' Also notifies HasLimiteNombreBovins, which is computed from both bounds.
            If (Not Object.Equals(Me._MinNbBovins, value)) Then
                MyBase.OnPropertyChanging("MinimumNombreBovins", "HasLimiteNombreBovins")
                Me._MinNbBovins = value
                MyBase.OnPropertyChanged("MinimumNombreBovins", "HasLimiteNombreBovins")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit la valeur maximum du nombre de Bovins sur laquelle s'applique ce type de cotisation
    ''' </summary>
    ''' <remarks>Si aucune limite n'est spécifiée, MinimumNombreBovins et MaximumNombreBovins sont à 0</remarks>
    Public Property MaximumNombreBovins() As Decimal
        Get
            Return Me._MaxNbBovins
        End Get
        Set(ByVal value As Decimal)
            If (Not Object.Equals(Me._MaxNbBovins, value)) Then
                MyBase.OnPropertyChanging("MaximumNombreBovins", "HasLimiteNombreBovins")
                Me._MaxNbBovins = value
                MyBase.OnPropertyChanged("MaximumNombreBovins", "HasLimiteNombreBovins")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient si une limite de quantité de bovins à été définie pour ce type de cotisation
    ''' </summary>
    ''' <remarks>MinimumNombreBovins et MaximumNombreBovins sont simultanément à 0. Si une des deux propriétés sont non-nulles, alors elles
    ''' existent simultanément</remarks>
    Public ReadOnly Property HasLimiteNombreBovins() As Boolean
        Get
            ' True only when both bounds are non-zero. For example, Min 10 and Max 0 reads False,
            ' a state that OnValidating rejects for bovine species.
            Return (Me._MinNbBovins <> 0 And Me._MaxNbBovins <> 0)
        End Get
    End Property

    ''' <summary>
    ''' Obtient ou définit le libelle complet du type de cotisation
    ''' </summary>
    Public Property Libelle() As String
        Get
            Return Me._Libelle
        End Get
        Set(ByVal value As String)
            If (Not Object.Equals(Me._Libelle, value)) Then
                MyBase.OnPropertyChanging("Libelle")
                Me._Libelle = value
                MyBase.OnPropertyChanged("Libelle")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit le mode de sélection des cheptels pour la facturation des appels de cotisation. 
    ''' </summary>
    Public Property CodeModeSelection() As String
        Get
            If (Me._ModeSelection IsNot Nothing) Then
                Return Me._ModeSelection.ValRef
            End If
            Return String.Empty
        End Get
        Set(ByVal value As String)
            ' Same pattern as CodeEspece: only codes known to CotisationModeSelectionDictionary
            ' are applied, and others are ignored.
            If (Not Object.Equals(Me.CodeModeSelection, value)) Then
                Dim dic As CotisationModeSelectionDictionary = CotisationModeSelectionDictionary.NewInstance
                If (dic.ContainsKey(value)) Then
                    Me.ModeSelection = dic.Item(value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit le mode de sélection des cheptels pour la facturation des appels de cotisation. 
    ''' </summary>
    Public Overloads Property ModeSelection() As RefFacturationDivers
        Get
            Return Me._ModeSelection
        End Get
        Set(ByVal value As RefFacturationDivers)
            ' Notifies the code and label properties that are derived from this reference.
            If (Not Object.Equals(Me._ModeSelection, value)) Then
                MyBase.OnPropertyChanging("ModeSelection", "CodeModeSelection", "LibelleModeSelection")
                Me._ModeSelection = value
                MyBase.OnPropertyChanged("ModeSelection", "CodeModeSelection", "LibelleModeSelection")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient (ne peut pas définir) le libellé du mode de sélection des cheptels pour la facturation des appels de cotisation. 
    ''' </summary>
    Public ReadOnly Property LibelleModeSelection() As String
        Get
            If (Me._ModeSelection IsNot Nothing) Then
                Return Me._ModeSelection.LibRef
            End If
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Obtient ou définit le code du departement concerné par une limite sur les cheptels sélectionnés.
    ''' String vide ou 0, si aucun departement ne doit être sélectionné
    ''' </summary>
    Public Property CodeDepartementSelection() As String
        Get
            If (Me._DepartementSelection IsNot Nothing) Then
                Return Me._DepartementSelection.ValRef
            End If
            Return String.Empty
        End Get
        Set(ByVal value As String)
            ' Nothing is normalised to "" so that it compares equal to the getter's empty result
            ' and no lookup is attempted when both are empty.
            If (String.IsNullOrEmpty(value)) Then
                value = String.Empty
            End If

            If (Not Object.Equals(Me.CodeDepartementSelection, value)) Then
                Dim dic As CotisationDeptSelectionDictionary = CotisationDeptSelectionDictionary.NewInstance
                If (dic.ContainsKey(value)) Then
                    Me.DepartementSelection = dic.Item(value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit le code du departement concerné par une limite sur les cheptels sélectionnés.
    ''' null si aucun departement ne doit être sélectionné
    ''' </summary>
    Public Overloads Property DepartementSelection() As RefFacturationDivers
        Get
            Return Me._DepartementSelection
        End Get
        Set(ByVal value As RefFacturationDivers)
            If (Not Object.Equals(Me._DepartementSelection, value)) Then
                ' DepartementSelectionEnum is notified as well, since it is computed from this
                ' reference's ValRef.
                MyBase.OnPropertyChanging("DepartementSelection", "CodeDepartementSelection", "LibelleDepartementSelection", "DepartementSelectionEnum")
                Me._DepartementSelection = value
                MyBase.OnPropertyChanged("DepartementSelection", "CodeDepartementSelection", "LibelleDepartementSelection", "DepartementSelectionEnum")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient (ne peut pas définir) le libellé du departement concerné par une limite sur les cheptels sélectionnés.
    ''' </summary>
    Public ReadOnly Property LibelleDepartementSelection() As String
        Get
            If (Me._DepartementSelection IsNot Nothing) Then
                Return Me._DepartementSelection.LibRef
            End If
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Obtient (ne peut pas définir) le departement enuméré concerné par une limite sur les cheptels sélectionnés.
    ''' </summary>
    Public ReadOnly Property DepartementSelectionEnum() As Departement
        Get
            ' No reference and any unlisted ValRef both map to Departement.Aucun. The public Load
            ' uses the reverse mapping and sends "%" for Aucun.
            If Me._DepartementSelection Is Nothing Then Return Departement.Aucun

            Select Case Me._DepartementSelection.ValRef
                Case "67" : Return Departement.Dalterio
                Case "68" : Return Departement.Haut_rhin
                Case "AL" : Return Departement.Quarelia
                Case "TD" : Return Departement.Toutdept
                Case Else : Return Departement.Aucun
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Obtient ou définit le sous-type de type de cotisation. Spécifique à la facturation des appels de cotisation. 
    ''' </summary>
    ''' <remarks>
    ''' Ceci est utilisé pour connaître l'édigraphe a utiliser.
    ''' Quelques exemples de sous-type : cotiosation, remboursement, prise en charge. 
    ''' Pour connaitre l'édigraphe auquel ce type de cotisation est appliqué, se référer à la propriété CompatibleEdition.</remarks>
    Public Property CodeSousTypeCotisation() As String
        Get
            If (Me._SousTypeCotisation IsNot Nothing) Then
                Return Me._SousTypeCotisation.ValRef
            End If
            Return String.Empty
        End Get
        Set(ByVal value As String)
            ' Normalises Nothing to "" before the comparison, as CodeDepartementSelection does.
            If (String.IsNullOrEmpty(value)) Then
                value = String.Empty
            End If

            If (Not Object.Equals(Me.CodeSousTypeCotisation, value)) Then
                Dim dic As CotisationSousTypeDictionary = CotisationSousTypeDictionary.NewInstance()
                If (dic.ContainsKey(value)) Then
                    Me.SousTypeCotisation = dic.Item(value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit le sous-type de type de cotisation. Spécifique à la facturation des appels de cotisation. 
    ''' </summary>
    ''' <remarks>
    ''' Ceci est utilisé pour connaître l'édigraphe a utiliser.
    ''' Quelques exemples de sous-type : cotiosation, remboursement, prise en charge. 
    ''' Pour connaitre l'édigraphe auquel ce type de cotisation est appliqué, se référer à la propriété CompatibleEdition.</remarks>
    Public Overloads Property SousTypeCotisation() As RefFacturationDivers
        Get
            Return Me._SousTypeCotisation
        End Get
        Set(ByVal value As RefFacturationDivers)
            If (Not Object.Equals(Me._SousTypeCotisation, value)) Then
                ' CompatibleEdition is notified because it is a switch on this reference's code.
                MyBase.OnPropertyChanging("SousTypeCotisation", "CodeSousTypeCotisation", "CompatibleEdition")
                Me._SousTypeCotisation = value
                MyBase.OnPropertyChanged("SousTypeCotisation", "CodeSousTypeCotisation", "CompatibleEdition")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient (ne peut pas définir) le type de cotisation compatible.
    ''' </summary>
    Public ReadOnly Property CompatibleEdition() As TypeDocEdit
        Get
            ' Maps each known sub-type code to the edition type it belongs to. An empty or
            ' unlisted code, including no sub-type, gives TypeDocEdit.NonDefini.
            Select Case Me.CodeSousTypeCotisation
                Case "COBG", "COBO", "FOGD", "FOIP", "GDS", "IPG"
                    Return TypeDocEdit.AppelCotisationBovin

                Case "COOC", "COOG"
                    Return TypeDocEdit.AppelCotisationOC

                Case "COVC", "COVL", "COVO"
                    Return TypeDocEdit.AppelCotisationVolaille

                Case Else
                    Return TypeDocEdit.NonDefini
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Obtient ou définit si ce type de cotisation concerne le remboursement des boucles N98.
    ''' </summary>
    Public Property AvecRemboursementN98() As Boolean
        Get
            Return Me._AvecRemboursementN98
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecRemboursementN98, value)) Then
                MyBase.OnPropertyChanging("AvecRemboursementN98")
                Me._AvecRemboursementN98 = value
                ' Turning the option off also resets the deductible to 0, matching the rule in
                ' OnValidating.
                If (Not Me._AvecRemboursementN98) Then Me.FranchiseRemboursementN98 = 0
                MyBase.OnPropertyChanged("AvecRemboursementN98")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit la valeur de franchise applicable pour le remboursement des boucles N98. Ce nombre ne sera pas remboursé.
    ''' </summary>
    Public Property FranchiseRemboursementN98() As Integer
        Get
            Return Me._FranchiseRemboursementN98
        End Get
        Set(ByVal value As Integer)
            If (Not Object.Equals(Me._FranchiseRemboursementN98, value)) Then
                MyBase.OnPropertyChanging("FranchiseRemboursementN98")
                Me._FranchiseRemboursementN98 = value
                MyBase.OnPropertyChanged("FranchiseRemboursementN98")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit la date de recherhe des cheptels actifs, dans le cas d'un spécifique ovin/caprin
    ''' </summary>
    Public Property DateRechercheActifOC() As DateTime
        Get
            Return Me._DtRechActifOC
        End Get
        Set(ByVal value As DateTime)
            ' No check here. OnValidating requires a value other than Date.MinValue for "OC" and
            ' "MI" species.
            If (Not Object.Equals(Me._DtRechActifOC, value)) Then
                MyBase.OnPropertyChanging("DateRechercheActifOC")
                Me._DtRechActifOC = value
                MyBase.OnPropertyChanged("DateRechercheActifOC")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit si seul les cheptels actifs au jour du traitement sont utilisés pour trouver des mouvements. Spécifique au type de cotisation Ovin/Caprin
    ''' </summary>
    ''' <remarks>Si ceci est à True, la propriété DateRechercheActifOC sera ignorée.</remarks>
    Public Property OnlyActifsDateJourTraitement() As Boolean
        Get
            Return Me._OnlyActifsDtJour
        End Get
        Set(ByVal value As Boolean)
            ' OnValidating still requires DateRechercheActifOC for "OC" and "MI" species even when
            ' this flag is True.
            If (Not Object.Equals(Me._OnlyActifsDtJour, value)) Then
                MyBase.OnPropertyChanging("OnlyActifsDateJourTraitement")
                Me._OnlyActifsDtJour = value
                MyBase.OnPropertyChanged("OnlyActifsDateJourTraitement")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit si une remise forfaitaire pour les cotisations avec notifications éléctroniques attribuée peut être attribuée.
    ''' </summary>
    Public Property AvecForfaitNotificationElectronique() As Boolean
        Get
            Return Me._AvecForfaitNotifElec
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecForfaitNotifElec, value)) Then
                MyBase.OnPropertyChanging("AvecForfaitNotificationElectronique")
                Me._AvecForfaitNotifElec = value
                MyBase.OnPropertyChanged("AvecForfaitNotificationElectronique")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit si une facturation de cotisation C.P.B est appliquée sur ce type de cotisation
    ''' </summary>
    Public Property AvecCotisationCpb() As Boolean
        Get
            Return Me._AvecCotisationCPB
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecCotisationCPB, value)) Then
                MyBase.OnPropertyChanging("AvecCotisationCpb")
                Me._AvecCotisationCPB = value
                MyBase.OnPropertyChanged("AvecCotisationCpb")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit si une facturation de document de circulation Ovin Caprin est appliquée sur ce type de cotisation
    ''' </summary>
    Public Property AvecDocumentCirculationOC() As Boolean
        Get
            Return Me._AvecDocCircOC
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecDocCircOC, value)) Then
                MyBase.OnPropertyChanging("AvecDocumentCirculationOC")
                Me._AvecDocCircOC = value
                MyBase.OnPropertyChanged("AvecDocumentCirculationOC")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit si une facturation de forfait élevage volaille C.P.B est appliquée sur ce type de cotisation 
    ''' </summary>
    Public Property AvecForfaitElevageVolaille() As Boolean
        Get
            Return Me._AvecForfaitElevageVolaille
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecForfaitElevageVolaille, value)) Then
                MyBase.OnPropertyChanging("AvecForfaitElevageVolaille")
                Me._AvecForfaitElevageVolaille = value
                MyBase.OnPropertyChanged("AvecForfaitElevageVolaille")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit si une facturation de détail volaille C.P.B est appliquée sur ce type de cotisation 
    ''' </summary>
    Public Property AvecDetailVolaille() As Boolean
        Get
            Return Me._AvecDetailVolaille
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecDetailVolaille, value)) Then
                MyBase.OnPropertyChanging("AvecDetailVolaille")
                Me._AvecDetailVolaille = value
                MyBase.OnPropertyChanged("AvecDetailVolaille")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit si une facturation de boucles N10 est appliquée sur ce type de cotisation 
    ''' </summary>
    Public Property AvecFactBouclesN10() As Boolean
        Get
            Return Me._AvecFactBouclesN10
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecFactBouclesN10, value)) Then
                MyBase.OnPropertyChanging("AvecFactBouclesN10")
                Me._AvecFactBouclesN10 = value
                MyBase.OnPropertyChanged("AvecFactBouclesN10")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit si une facturation de boucles R2 électronique est appliquée sur ce type de cotisation 
    ''' </summary>
    Public Property AvecFactBouclesR2Elec() As Boolean
        Get
            Return Me._AvecFactBouclesR2Elec
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecFactBouclesR2Elec, value)) Then
                MyBase.OnPropertyChanging("AvecFactBouclesR2Elec")
                Me._AvecFactBouclesR2Elec = value
                MyBase.OnPropertyChanged("AvecFactBouclesR2Elec")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit si le calcul de la cotisation effectue un arrondi supérieur pour le nombre de bovins
    ''' </summary>
    Public Property NombreBovinsArrondi() As Boolean
        Get
            Return Me._NbBovinsArrondi
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._NbBovinsArrondi, value)) Then
                MyBase.OnPropertyChanging("NombreBovinsArrondi")
                Me._NbBovinsArrondi = value
                MyBase.OnPropertyChanged("NombreBovinsArrondi")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Obtient ou définit si ce type de cotisation gère des articles facultatifs.
    ''' </summary>
    Public Property AvecArticleFacultatif() As Boolean
        Get
            Return Me._AvecArticleFacultatif
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecArticleFacultatif, value)) Then
                ' CodeBarreVersion is notified together with this flag because
                ' MajCodeBarreVersion, called between the two notifications, may change it.
                MyBase.OnPropertyChanging("AvecArticleFacultatif", "CodeBarreVersion")
                Me._AvecArticleFacultatif = value
                MajCodeBarreVersion()
                MyBase.OnPropertyChanged("AvecArticleFacultatif", "CodeBarreVersion")

                ' Clearing the title after the notification pair keeps the rule that the title
                ' exists only when optional articles are enabled.
                If (Not Me._AvecArticleFacultatif) Then Me.TitreArticleFacultatif = String.Empty
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient (sans définir) le numéro de version de code barre rattaché au type de cotisation.
    ''' </summary>
    Public ReadOnly Property CodeBarreVersion() As CodeBarreCotisationVersion
        Get
            ' Read-only. It only changes through FillEntityFromDataRow, deserialization or
            ' MajCodeBarreVersion.
            Return Me._CodeBarreVersion
        End Get
    End Property

    ''' <summary>
    ''' Obtient ou définit le libellé de la catégorie des articles facultatifs.
    ''' </summary>
    Public Property TitreArticleFacultatif() As String
        Get
            Return Me._TitreArticleFacultatif
        End Get
        Set(ByVal value As String)
            If (Not Object.Equals(Me._TitreArticleFacultatif, value)) Then
                MyBase.OnPropertyChanging("TitreArticleFacultatif")
                Me._TitreArticleFacultatif = value
                MyBase.OnPropertyChanged("TitreArticleFacultatif")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit le code type de cotisation de transfert ATM, rattaché au type de cotisation Caisse du transfert.
    ''' </summary>
    Public Property CodeTypeCotisationTransfertAtm() As Integer
        Get
            Return Me._CdTypeCotisTrfAtm
        End Get
        Set(ByVal value As Integer)

            ' Also notifies HasTransfertAtm. CreateTypeCotisationPourTransfertAtm sets this
            ' property to the id of the new linked entity.
            If (Not Object.Equals(Me._CdTypeCotisTrfAtm, value)) Then
                MyBase.OnPropertyChanging("CodeTypeCotisationTransfertAtm", "HasTransfertAtm")
                Me._CdTypeCotisTrfAtm = value
                MyBase.OnPropertyChanged("CodeTypeCotisationTransfertAtm", "HasTransfertAtm")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient (sans définir) un indicateur permettant de savoir si le type de cotisation est transféré à l'ATM.
    ''' </summary>
    Public ReadOnly Property HasTransfertAtm() As Boolean
        Get
            ' Any non-zero id counts as a transfer, whether or not that id still exists.
            Return Me.CodeTypeCotisationTransfertAtm <> 0
        End Get
    End Property

    ''' <summary>
    ''' Obtient (ne peut pas définir) l'organisme de traitement (celui qui traite une cotisation délivrée par un organisme défini par CodeOrganisme (qui lui est la source du document de cotisation))
    ''' ce code organisme désigne l'interlocuteur à recontacter pour de futurs mouvements cotisés ou pour demander un remboursement
    ''' </summary>
    ''' <remarks>ce code organisme de traitement détermine si une cotisation sera payée services-agricoles ou en notifications électroniques MSA</remarks>
    Public ReadOnly Property OrganismePrestation() As Organisme
        Get
            ' Returns Nothing for an empty or unknown code instead of calling GetOrganisme with
            ' it.
            If Not Organisme.OrganismeExists(Me._CdOrganismePrest) Then Return Nothing

            Return Organisme.GetOrganisme(Me._CdOrganismePrest)
        End Get
    End Property

    ''' <summary>
    ''' Obtient ou définit le code organisme de traitement  (celui qui traite une cotisation délivrée par un organisme défini par CodeOrganisme (qui lui est la source du document de cotisation))
    ''' ce code organisme désigne l'interlocuteur à recontacter pour de futurs mouvements cotisés ou pour demander un remboursement
    ''' </summary>
    ''' <remarks>ce code organisme de traitement détermine si une cotisation sera payée services-agricoles ou en notifications électroniques MSA</remarks>
    Public Property CodeOrganismePrestation() As String
        Get
            Return Me._CdOrganismePrest
        End Get
        Set(ByVal value As String)
            ' A non-empty code that Organisme.OrganismeExists rejects is replaced by "", so an
            ' invalid entry clears the field and OnValidating then reports it as missing.
            If (Not String.IsNullOrEmpty(value) And (Not Organisme.OrganismeExists(value))) Then value = String.Empty

            If (Not Object.Equals(Me._CdOrganismePrest, value)) Then
                MyBase.OnPropertyChanging("OrganismePrestation", "CodeOrganismePrestation")
                Me._CdOrganismePrest = value
                MyBase.OnPropertyChanged("OrganismePrestation", "CodeOrganismePrestation")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit une valeur définissant si la date de valeur de la facturation doit être forcée pour ce type de cotisation.
    ''' </summary>
    Public Property ForcerDateValeur() As Boolean
        Get
            Return Me._ForcerDateValeur
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._ForcerDateValeur, value)) Then
                MyBase.OnPropertyChanging("ForcerDateValeur")
                Me._ForcerDateValeur = value
                MyBase.OnPropertyChanged("ForcerDateValeur")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit la date de valeur de la facturation à laquelle la date du jour de l'édition doit être forcée pour ce type de cotisation.
    ''' </summary>
    Public Property DateValeurForcee() As Date
        Get
            Return Me._DateValeurForcee
        End Get
        Set(ByVal value As Date)
            If (Not Object.Equals(Me._DateValeurForcee, value)) Then
                MyBase.OnPropertyChanging("DateValeurForcee")
                Me._DateValeurForcee = value
                MyBase.OnPropertyChanged("DateValeurForcee")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit une valeur earant la date de valeur par celle de mise en facturation.
    ''' </summary>
    Public Property UtiliserDateMiseFacturation() As Boolean
        Get
            Return Me._UtiliserDateMiseFacturation
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._UtiliserDateMiseFacturation, value)) Then
                MyBase.OnPropertyChanging("UtiliserDateMiseFacturation")
                Me._UtiliserDateMiseFacturation = value
                MyBase.OnPropertyChanged("UtiliserDateMiseFacturation")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient (ne peut pas définir) le type d'adresse de l'interlocuteur sur l'appel de cotisation
    ''' </summary>
    Public ReadOnly Property TypeAdresseFacturation() As CotisTypeAdresseFact
        Get
            ' Without an owner organism the address type defaults to Detenteur.
            If Me.Organisme Is Nothing Then Return CotisTypeAdresseFact.Detenteur

            ' Casts 1 when the owner organism's EstGds is True and 0 otherwise, relying on the
            ' numeric values of CotisTypeAdresseFact.
            Return CType(If(Me.Organisme.EstGds, 1, 0), CotisTypeAdresseFact)
        End Get
    End Property

    ''' <summary>
    ''' Obtient ou définit si le type de cotisation est lié au calcul du montant de la caisse coup dur - volaille 
    ''' </summary>
    Public Property AvecCaisseCoupDurVolaille() As Boolean
        Get
            Return Me._AvecCaisseCoupDurVolaille
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecCaisseCoupDurVolaille, value)) Then
                MyBase.OnPropertyChanging("AvecCaisseCoupDurVolaille")
                Me._AvecCaisseCoupDurVolaille = value
                MyBase.OnPropertyChanged("AvecCaisseCoupDurVolaille")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient une collection d'entité TypeCotisationCoupDurVolailleDetail reliés à ce type de cotisation
    ''' </summary>
    Public ReadOnly Property DetailsCoupDurVolaille() As TypeCotisationCoupDurVolailleDetailCollection
        Get
            ' Lazily loaded on first read, like Articles.
            Me.LoadRelatedCoupDurVolailleDetails()
            Return Me._DetailsCoupDurVolaille
        End Get
    End Property

    ''' <summary>
    ''' Obtient ou définit si une facturation de mouvement est appliquée sur ce type de cotisation
    ''' </summary>
    Public Property AvecFactMouvements() As Boolean
        Get
            Return Me._AvecFactMouvements
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecFactMouvements, value)) Then
                MyBase.OnPropertyChanging("AvecFactMouvements")
                Me._AvecFactMouvements = value
                MyBase.OnPropertyChanged("AvecFactMouvements")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Obtient ou définit si une facturation de boucles de naissance bovins est appliquée sur ce type de cotisation 
    ''' </summary>
    Public Property AvecFactBouclesNaisBovin() As Boolean
        Get
            Return Me._AvecFactBouclesNaisBov
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecFactBouclesNaisBov, value)) Then
                MyBase.OnPropertyChanging("AvecFactBouclesNaisBovin")
                Me._AvecFactBouclesNaisBov = value
                MyBase.OnPropertyChanged("AvecFactBouclesNaisBovin")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit si une facturation de boucles de rebouclages bovins est appliquée sur ce type de cotisation 
    ''' </summary>
    Public Property AvecFactBouclesR2() As Boolean
        Get
            Return Me._AvecFactBouclesR2
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecFactBouclesR2, value)) Then
                MyBase.OnPropertyChanging("AvecFactBouclesR2")
                Me._AvecFactBouclesR2 = value
                MyBase.OnPropertyChanged("AvecFactBouclesR2")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit si une facturation de boucles N98 est appliquée sur ce type de cotisation 
    ''' </summary>
    Public Property AvecFactBouclesN98() As Boolean
        Get
            Return Me._AvecFactBouclesN98
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecFactBouclesN98, value)) Then
                MyBase.OnPropertyChanging("AvecFactBouclesN98")
                Me._AvecFactBouclesN98 = value
                MyBase.OnPropertyChanged("AvecFactBouclesN98")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit si une facturation de boucles R2 convetionnelles est appliquée sur ce type de cotisation 
    ''' </summary>
    Public Property AvecFactBouclesR2Conv() As Boolean
        Get
            Return Me._AvecFactBouclesR2Conv
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecFactBouclesR2Conv, value)) Then
                MyBase.OnPropertyChanging("AvecFactBouclesR2Conv")
                Me._AvecFactBouclesR2Conv = value
                MyBase.OnPropertyChanged("AvecFactBouclesR2Conv")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit si une facturation des veaux soumis à la CPB est appliquée sur ce type de cotisation
    ''' </summary>
    Public Property AvecFactVeauxCPB() As Boolean
        Get
            Return Me._AvecFactVeauxCPB
        End Get
        Set(ByVal value As Boolean)
            If (Not Object.Equals(Me._AvecFactVeauxCPB, value)) Then
                MyBase.OnPropertyChanging("AvecFactVeauxCPB")
                Me._AvecFactVeauxCPB = value
                MyBase.OnPropertyChanged("AvecFactVeauxCPB")
            End If
        End Set
    End Property

#End Region

#Region " Méthodes publiques "

    ''' <summary>
    ''' Créer une nouvelle instance d'article relié au type de cotisation courant.
    ''' </summary>
    Public Function NewArticle() As TypeCotisationArticle
        ' The new article is linked to this instance through its constructor. Adding it to
        ' Articles is left to the caller.
        Return New TypeCotisationArticle(Me)
    End Function

    ''' <summary>
    ''' Same pattern for a detail entry. The caller adds it to DetailsCoupDurVolaille.
    ''' </summary>
    Public Function NewDetailCoupDurVolaille() As TypeCotisationCoupDurVolailleDetail
        Return New TypeCotisationCoupDurVolailleDetail(Me)
    End Function

#End Region

#Region " Méthodes privées "

#Region " Méthodes relatives au contenu des collections "

    ''' <summary>
    ''' Loads at most once until the flag is cleared. The handler is detached from the previous
    ''' collection before it is replaced, so an abandoned collection no longer forwards events and
    ''' none is wired twice.
    ''' </summary>
    Private Sub LoadRelatedArticles()
        If (Not Me._Loaded_Articles) Then
            If Me._Articles IsNot Nothing Then RemoveHandler Me._Articles.ListChanged, AddressOf Me.HandleSubCollectionsListChanged
            Me._Articles = TypeCotisationArticleCollection.Load(Me)
            ' When Load returns Nothing an empty collection is used instead, so Articles never
            ' returns Nothing once loaded.
            If (Me._Articles Is Nothing) Then Me._Articles = TypeCotisationArticleCollection.NewInstance
            AddHandler Me._Articles.ListChanged, AddressOf Me.HandleSubCollectionsListChanged
            Me._Loaded_Articles = True
        End If
    End Sub

    ''' <summary>
    ''' Same lazy-load and handler swap as LoadRelatedArticles, for the detail collection.
    ''' </summary>
    Private Sub LoadRelatedCoupDurVolailleDetails()
        If (Not Me._Loaded_DetailsCoupDurVolaille) Then
            If Me._DetailsCoupDurVolaille IsNot Nothing Then RemoveHandler Me._DetailsCoupDurVolaille.ListChanged, AddressOf Me.HandleSubCollectionsListChanged
            Me._DetailsCoupDurVolaille = TypeCotisationCoupDurVolailleDetailCollection.Load(Me)
            If (Me._DetailsCoupDurVolaille Is Nothing) Then Me._DetailsCoupDurVolaille = TypeCotisationCoupDurVolailleDetailCollection.NewInstance
            AddHandler Me._DetailsCoupDurVolaille.ListChanged, AddressOf Me.HandleSubCollectionsListChanged
            Me._Loaded_DetailsCoupDurVolaille = True
        End If
    End Sub

    ''' <summary>
    ''' NoVersion is left alone. Any other value is forced to 2 when optional articles are enabled
    ''' and to 1 otherwise, with notifications only when it actually changes.
    ''' </summary>
    Private Sub MajCodeBarreVersion()
        If Me._CodeBarreVersion = CodeBarreCotisationVersion.NoVersion Then Return

        Dim versionActuelle As CodeBarreCotisationVersion = CType(If(Me._AvecArticleFacultatif, 2, 1), CodeBarreCotisationVersion)
        If Not Object.Equals(Me._CodeBarreVersion, versionActuelle) Then
            MyBase.OnPropertyChanging("CodeBarreVersion")
            Me._CodeBarreVersion = versionActuelle
            MyBase.OnPropertyChanged("CodeBarreVersion")
        End If
    End Sub

#End Region

#Region " Méthodes publiques liées aux facturations Ovins/caprins "

    ''' <summary>
    ''' Créer un type de cotisation à l'organisme ATM pour le transfert ATM.
    ''' </summary>
    ''' <remarks>Le type de cotisation est modifié afin de le rattacher au tpye de cotisation créé.</remarks>
    Public Function CreateTypeCotisationPourTransfertAtm() As Boolean
        ' Refuses to create a second transfer type when this one already points to one.
        If Me.HasTransfertAtm Then
            UserMessage.MessageCritical("Erreur Transfert ATM", "La création d'un type de cotisation associé au type de cotisation n°{0} pour le transfert ATM ne peut se faire car ce type de cotisation a déjà un transfert associé.", Me.IdTypeCotisation)
            Return False
        End If

        ' Builds the ATM counterpart as a new entity owned by organism "ATMRU". This entity's
        ' owner becomes its prestation organism, and campaign, species, prestation, selection
        ' settings and sub-type are copied while every billing option is turned off.
        Dim typeCotis As New TypeCotisation
        With typeCotis
            .CodeCampagne = Me.CodeCampagne
            .Espece = Me.Espece
            .Organisme = Organisme.GetOrganisme("ATMRU")
            .CodeOrganismePrestation = Me.CodeOrganisme
            .Prestation = Me.Prestation
            ' Only "BO", "OC" and "MI" receive a label here. For other species the label is left
            ' unset.
            If (Me.CodeEspece = "BO") Then
                .Libelle = "Transfert C.V.O Bovins " & Me.LibelleCampagne

            ElseIf (Me.CodeEspece = "OC") Then
                .Libelle = "Transfert C.V.O Ovins/Caprins " & Me.LibelleCampagne

            ElseIf (Me.CodeEspece = "MI") Then
                .Libelle = "Transfert C.V.O Bov/Ov/Cap " & Me.LibelleCampagne
            End If

            .TauxMinRemiseNotifElectronique = 0
            .AvecRemiseNotifElectronique = False
            .MinimumNombreBovins = 0D
            .MaximumNombreBovins = 0D
            .ModeSelection = Me.ModeSelection
            .DepartementSelection = Me.DepartementSelection
            .SousTypeCotisation = Me.SousTypeCotisation
            .AvecRemboursementN98 = False
            .FranchiseRemboursementN98 = 0
            .DateRechercheActifOC = Me.DateRechercheActifOC
            .OnlyActifsDateJourTraitement = Me.OnlyActifsDateJourTraitement
            .AvecForfaitNotificationElectronique = False
            .AvecCotisationCpb = False
            .AvecDocumentCirculationOC = False
            .AvecForfaitElevageVolaille = False
            .AvecDetailVolaille = False
            .AvecFactBouclesN10 = False
            .AvecFactBouclesR2Elec = False
            .NombreBovinsArrondi = False
            .AvecArticleFacultatif = False
            .TitreArticleFacultatif = String.Empty
        End With

        ' Article
        For Each art As TypeCotisationArticle In Me.Articles
            ' Only articles whose ModeDecompteEstCvo is True are copied, and each copy is a fresh
            ' TypeCotisationArticle with the counting mode, tariff, fixed quantity and optional
            ' settings carried over.
            If art.ModeDecompteEstCvo Then
                Dim newArt As New TypeCotisationArticle
                newArt.ModeDecompte = art.ModeDecompte
                newArt.TarifArticle = art.TarifArticle
                newArt.QuantiteFixe = art.QuantiteFixe
                newArt.Facultatif = art.Facultatif
                newArt.FacultatifActiveDefaut = art.FacultatifActiveDefaut
                typeCotis.Articles.Add(newArt)
            End If
        Next

        ' On sauvegarde le nouvel objet
        ' Si OK, on sauvegarde le type de cotisation initial
        If Not typeCotis.SaveToDatabase Then Return False
        ' The new entity must be saved first, because its IdTypeCotisation only exists once the
        ' insert has returned the key. That id is then stored here and this entity is saved.
        Me.CodeTypeCotisationTransfertAtm = typeCotis.IdTypeCotisation
        If Not Me.SaveToDatabase Then Return False

        Return True
    End Function
#End Region

#Region " Gestionnaires d'événements "

    ''' <summary>
    ''' Forwards ListChanged from either child collection as a property change named after that
    ''' collection, so editing a child also marks the parent as changed.
    ''' </summary>
    Private Sub HandleSubCollectionsListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        ' When the event reports a sync update in progress, OnPropertyChangedWithKeepDatastate is
        ' used instead of OnPropertyChanged.
        Dim processingMajSync As Boolean = UpdatableDataEntity.GetElementIsProcessingMajSync(e)

        If (sender Is Me._Articles) Then
            If processingMajSync Then
                MyBase.OnPropertyChangedWithKeepDatastate("Articles")
            Else
                MyBase.OnPropertyChanged("Articles")
            End If
        End If

        If (sender Is Me._DetailsCoupDurVolaille) Then
            If processingMajSync Then
                MyBase.OnPropertyChangedWithKeepDatastate("DetailsCoupDurVolaille")
            Else
                MyBase.OnPropertyChanged("DetailsCoupDurVolaille")
            End If
        End If
    End Sub

#End Region

#Region " Méthodes évènementielles "

    ''' <summary>
    ''' Fetches one row by id through dbo.sp_get_FAC_TYPE_COTISATION_Id. It is shared by
    ''' ReloadDataRow and the private Load.
    ''' </summary>
    Private Shared Function ReadData(ByVal idTypeCotis As Integer) As DataRow
        Dim dbw As SqlServerWorker = InterServicesDataWorker.NewInstance()

        Return dbw.GetDataRow(CommandType.StoredProcedure, _
                                           "dbo.sp_get_FAC_TYPE_COTISATION_Id", _
                                           New SqlParameter("@IdTypeCotisation", idTypeCotis))
    End Function

    ''' <summary>
    ''' Returns Nothing when no row exists for the id, and UpdateDictionary then caches nothing.
    ''' </summary>
    Private Shared Function Load(ByVal idTypeCotis As Integer) As TypeCotisation
        Dim dr As DataRow = TypeCotisation.ReadData(idTypeCotis)
        If (dr IsNot Nothing) Then Return New TypeCotisation(dr, 1)

        Return Nothing
    End Function

    ''' <summary>
    ''' Obtient un type de cotisation à partir d'une année de campagne, une espèce, un code organisme et un type de cotisation
    ''' </summary>
    ''' <param name="an">Année de la campagne</param>
    ''' <param name="espece">Code espèce</param>
    ''' <param name="cdOrganisme">le code Organisme sur le document de cotisation</param>
    ''' <param name="dept">Code departement de selection</param>
    ''' <param name="sousTypeCotisation">Code sous-type de la cotisation</param>
    Public Shared Function Load(ByVal an As Annee, ByVal espece As String, ByVal cdOrganisme As String, ByVal dept As Departement, ByVal sousTypeCotisation As String) As TypeCotisation
        ' The Departement value is turned into the selection code stored in the table, the reverse
        ' of DepartementSelectionEnum. Aucun and any unlisted value send "%".
        If (an Is Nothing) Then Throw New ArgumentNullException("an")

        Dim param_dept As String
        Select Case dept
            Case Departement.Dalterio : param_dept = "67"
            Case Departement.Haut_rhin : param_dept = "68"
            Case Departement.Quarelia : param_dept = "AL"
            Case Departement.Toutdept : param_dept = "TD"
            Case Else : param_dept = "%"
        End Select

        Dim dbw As SqlServerWorker = InterServicesDataWorker.NewInstance()
        ' The campaign is sent in its two-digit form, the same as in the save procedure. Only the
        ' first row returned is used.
        Dim dr As DataRow = dbw.GetDataRow(CommandType.StoredProcedure, _
                                            "dbo.sp_get_FAC_TYPE_COTISATION", _
                                           New SqlParameter("@CdCampagne", an.Notation2Chiffres), _
                                           New SqlParameter("@Espece", espece), _
                                           New SqlParameter("@CdOrganisme", cdOrganisme), _
                                           New SqlParameter("@DepartementSelection", param_dept), _
                                           New SqlParameter("@SousTypeCotisation", sousTypeCotisation))

        If dr IsNot Nothing Then Return New TypeCotisation(dr, 1)

        Return Nothing
    End Function

    ''' <summary>
    ''' Indique si le type de cotisation est utilisé
    ''' </summary>
    Public Shared Function IsUsed(ByVal typeCotis As TypeCotisation) As Boolean
        ' The procedure returns a count of linked records, and any positive count means the type
        ' is in use.
        If (typeCotis Is Nothing) Then Throw New ArgumentNullException("typeCotis")

        Dim dbw As SqlServerWorker = InterServicesDataWorker.NewInstance()
        Dim res As Integer = CInt(dbw.ExecuteScalar(CommandType.StoredProcedure, _
                                                    "dbo.sp_getused_FAC_TYPE_COTISATION", _
                                                    New SqlParameter("@CdTypeCotisation", typeCotis.IdTypeCotisation)))
        Return (res > 0)
    End Function

#End Region

#Region " Méthodes de dictionnaire "

    ''' <summary>
    ''' Private Dictionary subclass caching loaded entities by id. Its constructors only forward to
    ''' Dictionary so it can be serialized.
    ''' </summary>
    <Serializable()> _
    Private NotInheritable Class TypeCotisationDictionary
        Inherits Dictionary(Of Integer, TypeCotisation)

        Public Sub New()
            MyBase.New()
        End Sub

        ' -----------------------------------------------
        ' Constructeur utilisé lors de la désérialisation
        ' -----------------------------------------------
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.new(info, context)
        End Sub
        <System.Security.SecurityCritical(), System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Shared across all callers in the process. It is created on first use and dropped by
    ''' ResetDictionary.
    ''' </summary>
    Private Shared _DicTypeCotisation As TypeCotisationDictionary

    ''' <summary>
    ''' Lazily creates the cache, so code after a ResetDictionary always finds an empty dictionary
    ''' rather than Nothing.
    ''' </summary>
    Private Shared ReadOnly Property Dictionary() As TypeCotisationDictionary
        Get
            If (_DicTypeCotisation Is Nothing) Then _DicTypeCotisation = New TypeCotisationDictionary()

            Return _DicTypeCotisation
        End Get
    End Property

    ''' <summary>
    ''' On a miss the entity is loaded from the database and cached. An id with no row is not
    ''' cached, so each lookup for it queries the database again and returns Nothing.
    ''' </summary>
    Public Shared Function GetTypeCotisation(ByVal idTypeCotis As Integer) As TypeCotisation

        If (Dictionary.ContainsKey(idTypeCotis) = False) Then
            UpdateDictionary(idTypeCotis)
        End If

        ' Checked again because UpdateDictionary adds nothing when the id has no row.
        Return If(Dictionary.ContainsKey(idTypeCotis), Dictionary.Item(idTypeCotis), Nothing)
    End Function

    ''' <summary>
    ''' Same lookup as GetTypeCotisation: a found entity stays cached, and a missing one costs one
    ''' query per call.
    ''' </summary>
    Public Shared Function TypeCotisationExists(ByVal idTypeCotis As Integer) As Boolean
        If (Dictionary.ContainsKey(idTypeCotis)) Then
            Return True
        Else
            UpdateDictionary(idTypeCotis)
            Return Dictionary.ContainsKey(idTypeCotis)
        End If
    End Function

    ''' <summary>
    ''' Called only after ContainsKey returned False, so Add does not meet an existing key.
    ''' </summary>
    Private Shared Sub UpdateDictionary(ByVal idTypeCotis As Integer)
        Dim typeCotis As TypeCotisation = Load(idTypeCotis)
        If (typeCotis IsNot Nothing) Then Dictionary.Add(idTypeCotis, typeCotis)
    End Sub

    ''' <summary>
    ''' Redémarre le dictionnaire. On le réinitialise donc à rien du tout.
    ''' </summary>
    ''' <remarks>
    ''' Ceci est uniquement à utiliser si l'on compte des problèmes d'autres process qui se servent du dictionnaire; 
    ''' par contre, ce sera toujours résolu plus à fond dans le moteur. 
    ''' Donc à utiliser avec précaution pour corriger les problèmes en moteur.
    ''' MAIS à ne pas utiliser dans le moteur.
    ''' </remarks>
    Public Shared Sub ResetDictionary()
        ' Drops the whole cache. The next access through Dictionary creates a new empty one, and
        ' entities are reloaded from the database on demand.
        _DicTypeCotisation = Nothing
    End Sub

    ''' <summary>
    ''' Supprime la référence d'un type de cotisation dans le dictionnaire. Ce peut donc pas être externe.
    ''' </summary>
    Private Shared Sub ResetDictionary(ByVal idTypeCotis As Integer)
        ' Removes a single id from the cache when the cache exists. A later GetTypeCotisation for
        ' that id reloads it from the database.
        If _DicTypeCotisation IsNot Nothing Then
            If _DicTypeCotisation.ContainsKey(idTypeCotis) Then
                _DicTypeCotisation.Remove(idTypeCotis)
            End If
        End If
    End Sub

#End Region

#End Region

End Class
End Namespace
