' Holds one contribution (cotisation) record for a third party and a campaign year. It keeps the
' livestock counts, species UBE values, optional share and subscription flags, and ear-tag counts
' that the record is billed on, plus cached links to its CVO summary, invoice, third party and
' debt-transfer data. A custom binary writer and reader persist every field in one fixed order, so
' the two routines must stay mirror images. The ITiersInformation members pass through to the
' linked third party and return empty text when there is none. The IElementTransfertDetteAtm
' members pass through to the CVO summary, so a cotisation can stand as a piece in a debt
' transfer.
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Diagnostic
Imports GallaTor.ExceptionManagement
Imports GallaTor.FastSerializer
Imports GallaTor.ObjectTracking
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.ObservationTracking
Imports GallaTor.StringHelpers
Imports GallaTor.Thread
Imports GallaTor.UI.Core
Imports Lordaren.Core
Imports Lordaren.Core.Comparaison
Imports Lordaren.Core.Objets
Imports Lordaren.Facturation.BinaryPersistence
Imports Lordaren.Facturation.Comparaison
Imports Lordaren.Facturation.Objets.Extensions
Imports Lordaren.Facturation.References
Imports Lordaren.InterServices.Objets


Namespace Objets
<Serializable>
Partial Public Class Cotisation
    Inherits BaseLordarenUpdatableDataEntity
    Implements ITiersInformation, ICopyable(Of Cotisation), IFactureEntity, IElementTransfertDetteAtm, IScinderCvo

#Region "Attributs privés non mappés"

    ''' <summary>
    ''' Per-species UBE values kept outside the mapped columns. The binary serializer still writes
    ''' and reads them, so they survive a serialized copy of the object.
    ''' </summary>
    Private _ValeurUbeVache As Decimal
    Private _ValeurUbeAutreBovin As Decimal
    Private _ValeurUbeOvinRepro As Decimal
    Private _ValeurUbeOvinEngrais As Decimal
    Private _ValeurUbeCaprinRepro As Decimal
    Private _ValeurUbeCaprinEngrais As Decimal

    ''' <summary>
    ''' Third-party key, read directly by the IdentifiantTiers property through its Numero member.
    ''' It is written as an object, so it can round-trip as Nothing.
    ''' </summary>
    Private _NumeroTiers As IdentifiantTiers

#End Region '### Attributs privés non mappés

#Region "Attributs privés mappés"

    ''' <summary>
    ''' Campaign year; the public constructor copies it from the type's Campagne.
    ''' </summary>
    Private _Annee As Annee

    ''' <summary>
    ''' Identifier of the contribution type, copied from TypeCotisation.IdTypeCotisation when built
    ''' from a type.
    ''' </summary>
    Private _CdTypeCotisation As Int32

    Private _TypeFacture As String 'CodeVisible dans la table REF_FACTURATION_DIVERS

    ' propriété d'accès à la table de REF FacturationDivers dont on s'inspire pour alimenter la colonne "TypeFacture" de la table Cotisations 
    Private _RefTypeFacture As RefFacturationDivers

    ''' <summary>
    ''' Creation day. The constructors store Date.Now.Date, so the time part is always midnight.
    ''' </summary>
    Private _DtCreation As DateTime
    Private _Commentaire As String
    Private _Categorie As String

    Private _AdhNotifElectronique As Boolean
    Private _SecteurCL As String 'non utilisé

    'SPEC-64473
    Private _DtEditLivreBovin As Date
    ''' <summary>
    ''' Bovine count kept as Decimal, so a fractional value can be stored; it is serialized with
    ''' WriteOptimized.
    ''' </summary>
    Private _NbBovins As Decimal
    ''' <summary>
    ''' A Byte holds 0 to 255. It is written with Write and read back with ReadByte, one byte each
    ''' way.
    ''' </summary>
    Private _NbPagesLivreBovin As Byte 'valeur supérieure atteinte à ce jour = 147
    Private _NbMvtPapier As Int32
    Private _NbMvtElectronique As Int32
    Private _NbMvtIgnore As Int32

    'SPEC-108779
    Private _AvecRemise As Boolean
    Private _QuantiteRemise As Decimal
    Private _AvecRemiseNotifElectronique As Boolean

    'SPEC-140033
    Private _AvecPartASDA As Boolean
    Private _AvecPartGDS As Boolean
    Private _AvecPartFDSEA As Boolean
    Private _AvecPartEDE As Boolean
    Private _AvecPartCaisseSolidarite As Boolean

    'SPEC-148994
    Private _AvecRemboursementN98 As Boolean
    Private _NbTotalN98 As Decimal
    Private _NbRemboursementN98 As Decimal

    'SPEC-154460
    Private _UbeVache As Decimal
    Private _UbeAutreBovins As Decimal

    Private _AvecForfaitBovins As Boolean
    Private _AvecNbBovins As Boolean

    'SPEC-227229
    Private _AvecForfaitOC As Boolean
    ''' <summary>
    ''' Census year for sheep and goats, a reference type like _Annee, so the serializer writes it
    ''' with WriteObject and it can be Nothing.
    ''' </summary>
    Private _AnneeRecensementOC As Annee
    Private _OvinsLaitReproducteurs As Decimal
    Private _OvinsViandeReproducteurs As Decimal
    Private _CaprinsLaitReproducteurs As Decimal
    Private _CaprinsViandeReproducteurs As Decimal
    Private _OvinsEngraissesAnneePassee As Decimal
    Private _CaprinsEngraissesAnneePassee As Decimal

    'SPEC-238272 "Traçabilité de la raison de la modification de la valeur de l'UBE"
    Private _DtValeur As Date 'date de la valeur saisie par l'utilisateur
    Private _ModeNbBovins As String

    'SPEC-255307
    Private _AvecAboNotifElec As Boolean
    Private _EstAboEstElevageBovin As Boolean
    Private _EstAboEstElevageOvin As Boolean
    Private _EstAboSiteNeutreBovin As Boolean
    Private _EstAboSiteNeutreOvin As Boolean
    Private _EstAboFTP As Boolean
    Private _AvecAboCPB As Boolean

    'SPEC-260789
    Private _AvecDocCircOC As Boolean
    Private _NbDocCircOC As Int32

    'SPEC-147477
    'Code du transfert de dette ATM
    Private _CdTransfertDetteAtm As Int32

    'SPEC-303022
    Private _AvecForfaitElevageBovin As Boolean
    Private _AvecForfaitElevageBovinGDS As Boolean

    'SPEC-303021
    Private _AvecForfaitElevageVolaille As Boolean
    Private _AvecCvoVolaille As Boolean

    Private _AvecPartCaisseSolidarite2 As Boolean

    'SPEC-306401 - Gestion des forfaits pour boucle/collier/licol conventionnel ET électronique
    Private _AvecFactBouclesN10 As Boolean
    ''' <summary>
    ''' Short counts. They are written with WriteOptimized and must be read back with
    ''' ReadOptimizedInt16 to keep the stream aligned.
    ''' </summary>
    Private _NbBouclesN10HDX As Short
    Private _NbBouclesN10FDX As Short

    Private _AvecFactBouclesR2Elec As Boolean
    Private _NbBouclesR2HDX As Short
    Private _NbBouclesR2FDX As Short

    Private _CdComplCotisTrfAtm As Int32

    '-------------------------------------------------------------------------------------
    Private _CdOrganismePrest As String

    'SPEC-495578
    Private _AvecPartGdsAsdaRech As Boolean

    'SPEC-526432
    Private _AvecPartFMSE As Boolean

    'SPEC-632855
    Private _AvecPartCaisseCoupDur As Boolean

    'SPEC-685525
    Private _AvecForfaitElevageOcGds As Boolean

    'SPEC-686781
    Private _AvecPartGdsOC As Boolean
    Private _AvecPartFmseOC As Boolean

    'SPEC-685525
    Private _OvinsLaitNesAnneePassee As Decimal
    Private _OvinsViandeNesAnneePassee As Decimal
    Private _CaprinsLaitNesAnneePassee As Decimal
    Private _CaprinsViandeNesAnneePassee As Decimal

    'SPEC-763987
    Private _AvecPartAsdaVerte As Boolean
    Private _AvecPartAsdaJaune As Boolean

    Private _AvecPartAsdaVerteJaune As Boolean

    Private _AvecCaisseCoupDurVolaille As Boolean
    Private _NbCaisseCoupDurVolaille As Decimal

    Private _AvecFactMouvements As Boolean

    'SPEC-791131
    Private _DtMinAboNotifBovin As Date

    'SPEC-765286
    Private _AvecFactBouclesNaisBov As Boolean
    Private _AvecFactBouclesR2 As Boolean
    Private _AvecFactBouclesN98 As Boolean
    Private _NbBouclesN98 As Short

    'SPEC-765288
    Private _AvecFactBouclesR2Conv As Boolean
    Private _NbBouclesR2Conv As Short

    Private _AvecFactVeauxCpb As Boolean
    Private _NbVeauxCpb As Short

    'SPEC-765290
    Private _AvecCieEquarrissage As Boolean
    Private _AvecForfaitCie As Boolean
    Private _EspeceRegroupement As String

#End Region '### Attributs privés mappés

#Region "Attributs privés Read/WriteOnLoad mappés"

    'SPEC-280302
    Private _ModeSpecial As Boolean

#End Region '### Attributs privés Read/WriteOnLoad mappés

#Region "Attributs privés non mappés avec Lazy Loading"

    ''' <summary>
    ''' Each lazily loaded link pairs a _Loaded_ flag with its cached value. Both are serialized
    ''' together, so a restored copy keeps whether the link was already fetched along with the value
    ''' itself.
    ''' </summary>
    Private _Loaded_BilanCvo As Boolean
    Private _BilanCvo As BilanCvoCotisation

    Private _Loaded_BordereauTransDetteATM As Boolean
    Private _BordereauTransDetteATM As BordereauTransDetteAtm

    Private _Loaded_CotisationTrfATM As Boolean
    ''' <summary>
    ''' Another Cotisation instance. Serializing it runs this class's own writer again, nested
    ''' inside the outer one.
    ''' </summary>
    Private _CotisationTrfATM As Cotisation

    Private _Loaded_DetailVolailles As Boolean
    Private _DetailVolailles As DetailCotisationVolailleCollection

    Private _Loaded_Tiers As Boolean
    Private _Tiers As Tiers

    ''' <summary>
    ''' Invoice code kept beside the lazily loaded _Facture object; both are serialized.
    ''' </summary>
    Private _CdFacture As Int32

    Private _Loaded_Facture As Boolean
    Private _Facture As Facture

    Private _FactureAdresse As Adresse

    ''' <summary>
    ''' Cancellation state (flag, date, reason, user), serialized as a group after the invoice data.
    ''' </summary>
    Private _Annule As Boolean
    Private _DtAnnulation As Date
    Private _MotifAnnulation As String
    Private _UserAnnulation As String

#End Region '### Attributs privés non mappés avec Lazy Loading

#Region "Attributs privés non mappés et non Lazy Loading"

    ''' <summary>
    ''' One flag guards all four HT CVO amounts below, so they are cached together rather than one
    ''' by one.
    ''' </summary>
    Private _Loaded_MontantsCvoHT As Boolean
    Private _MontantCvoForfaitHT As Decimal
    Private _MontantCvoBovinHT As Decimal
    Private _MontantCvoOvinHT As Decimal
    Private _MontantCvoCaprinHT As Decimal

    Private _TarifsForfaitCvo As TarifArticleCollection

    ''' <summary>
    ''' Article dictionaries. Only _DicArticlesTous gets its update handler reattached after
    ''' deserialization.
    ''' </summary>
    Private _DicArticlesTous As CotisationArticleDictionary
    Private _DicArticlesFacultatifs As CotisationArticleDictionary

    ''' <summary>
    ''' Working flags for regeneration, validation and article updates. They are serialized too, so
    ''' a copy taken while one is set carries it over.
    ''' </summary>
    Private _LockRegenererFacture As Boolean

    Private _CotisationValidee As Boolean
    Private _EvaluationCotisationValidee_EnCours As Boolean
    Private _MajArticlesEnCours As Boolean
    Private _Lock_MajArticles As Boolean

    ''' <summary>
    ''' Cached totals: complete, without optional articles, and optional articles only.
    ''' </summary>
    Private _TotalComplet As Total
    Private _TotalSansFacultatif As Total
    Private _TotalFacultatifSeul As Total

#End Region '### Attributs privés non mappés et non Lazy Loading

#Region "Constructeurs"

    ''' <summary>
    ''' Parameterless constructor. It sets only the creation day and _ModeSpecial; the type code,
    ''' year and UBE setup stay at their defaults.
    ''' </summary>
    Protected Sub New()
        ' Every constructor passes the same four authorization rules to the base: Tous first, then
        ' Gestionnaire three times.
        MyBase.New(RegleAutorisationEntite.Tous, RegleAutorisationEntite.Gestionnaire, RegleAutorisationEntite.Gestionnaire, RegleAutorisationEntite.Gestionnaire)
        ' Date.Now.Date drops the time. A record built at 14:35 gets today's date at 00:00.
        _DtCreation = Date.Now.Date
        _ModeSpecial = False
    End Sub

    ''' <summary>
    ''' Public constructor that ties the record to a contribution type. It sets the type code,
    ''' campaign year and creation day before calling InitUbe.
    ''' </summary>
    Public Sub New(typeCotis As TypeCotisation)
        MyBase.New(RegleAutorisationEntite.Tous, RegleAutorisationEntite.Gestionnaire, RegleAutorisationEntite.Gestionnaire, RegleAutorisationEntite.Gestionnaire)
        ' Rejects a missing type before any field is read from it, so no partially initialized
        ' object escapes.
        If typeCotis Is Nothing Then
            Throw New ArgumentNullException("typeCotis")
        End If
        _CdTypeCotisation = typeCotis.IdTypeCotisation
        _CdTypeCotisation = typeCotis.IdTypeCotisation
        _Annee = typeCotis.Campagne
        _DtCreation = Date.Now.Date
        _ModeSpecial = False
        ' InitUbe is called only after the type code and year have been assigned, and only from
        ' this constructor.
        InitUbe()
    End Sub

    ''' <summary>
    ''' Row-based constructor. It sets no fields itself and does not call InitUbe; everything beyond
    ''' language defaults depends on what the base constructor does with the row and its position.
    ''' </summary>
    Protected Sub New(dRow As DataRow, rowPosition As Int32)
        MyBase.New(RegleAutorisationEntite.Tous, RegleAutorisationEntite.Gestionnaire, RegleAutorisationEntite.Gestionnaire, RegleAutorisationEntite.Gestionnaire, dRow, rowPosition)
    End Sub

#End Region '### Constructeurs

#Region "Sérialisation"

    ''' <summary>
    ''' Standard ISerializable constructor. It only forwards to the base and restores none of this
    ''' class's fields itself.
    ''' </summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Adds nothing to the SerializationInfo beyond what the base writes. This class's own fields
    ''' travel through InternalSerializeOwnedData instead.
    ''' </summary>
    <SecurityCritical>
    Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Writes every field of this class after the base data, in a fixed order that
    ''' InternalDeserializeOwnedData reads back one for one. A new field must be added at the same
    ''' position in both routines, with matching write and read kinds; otherwise every later field
    ''' is read from the wrong bytes.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        ' The base data goes first, and the reader also calls its base first, so the two streams
        ' line up.
        MyBase.InternalSerializeOwnedData(writer, context)
        writer.WriteOptimized(_ValeurUbeVache)
        writer.WriteOptimized(_ValeurUbeAutreBovin)
        writer.WriteOptimized(_ValeurUbeOvinRepro)
        writer.WriteOptimized(_ValeurUbeOvinEngrais)
        writer.WriteOptimized(_ValeurUbeCaprinRepro)
        writer.WriteOptimized(_ValeurUbeCaprinEngrais)
        ' Reference types go through WriteObject and can round-trip as Nothing. Value fields use
        ' Write or WriteOptimized.
        writer.WriteObject(_NumeroTiers)
        writer.WriteObject(_Annee)
        writer.WriteOptimized(_CdTypeCotisation)
        writer.WriteOptimized(_TypeFacture)
        writer.WriteObject(_RefTypeFacture)
        writer.WriteOptimized(_DtCreation)
        writer.WriteOptimized(_Commentaire)
        writer.WriteOptimized(_Categorie)
        ' Booleans use plain Write here and ReadBoolean on the way back. Numbers, strings and
        ' dates use WriteOptimized paired with the matching ReadOptimized call.
        writer.Write(_AdhNotifElectronique)
        writer.WriteOptimized(_SecteurCL)
        writer.WriteOptimized(_DtEditLivreBovin)
        writer.WriteOptimized(_NbBovins)
        ' The Byte uses plain Write to match ReadByte, not an optimized form.
        writer.Write(_NbPagesLivreBovin)
        writer.WriteOptimized(_NbMvtPapier)
        writer.WriteOptimized(_NbMvtElectronique)
        writer.WriteOptimized(_NbMvtIgnore)
        writer.Write(_AvecRemise)
        writer.WriteOptimized(_QuantiteRemise)
        writer.Write(_AvecRemiseNotifElectronique)
        writer.Write(_AvecPartASDA)
        writer.Write(_AvecPartGDS)
        writer.Write(_AvecPartFDSEA)
        writer.Write(_AvecPartEDE)
        writer.Write(_AvecPartCaisseSolidarite)
        writer.Write(_AvecRemboursementN98)
        writer.WriteOptimized(_NbTotalN98)
        writer.WriteOptimized(_NbRemboursementN98)
        writer.WriteOptimized(_UbeVache)
        writer.WriteOptimized(_UbeAutreBovins)
        writer.Write(_AvecForfaitBovins)
        writer.Write(_AvecNbBovins)
        writer.Write(_AvecForfaitOC)
        writer.WriteObject(_AnneeRecensementOC)
        writer.WriteOptimized(_OvinsLaitReproducteurs)
        writer.WriteOptimized(_OvinsViandeReproducteurs)
        writer.WriteOptimized(_CaprinsLaitReproducteurs)
        writer.WriteOptimized(_CaprinsViandeReproducteurs)
        writer.WriteOptimized(_OvinsEngraissesAnneePassee)
        writer.WriteOptimized(_CaprinsEngraissesAnneePassee)
        writer.WriteOptimized(_DtValeur)
        writer.WriteOptimized(_ModeNbBovins)
        writer.Write(_AvecAboNotifElec)
        writer.Write(_EstAboEstElevageBovin)
        writer.Write(_EstAboEstElevageOvin)
        writer.Write(_EstAboSiteNeutreBovin)
        writer.Write(_EstAboSiteNeutreOvin)
        writer.Write(_EstAboFTP)
        writer.Write(_AvecAboCPB)
        writer.Write(_AvecDocCircOC)
        writer.WriteOptimized(_NbDocCircOC)
        writer.WriteOptimized(_CdTransfertDetteAtm)
        writer.Write(_AvecForfaitElevageBovin)
        writer.Write(_AvecForfaitElevageBovinGDS)
        writer.Write(_AvecForfaitElevageVolaille)
        writer.Write(_AvecCvoVolaille)
        writer.Write(_AvecPartCaisseSolidarite2)
        writer.Write(_AvecFactBouclesN10)
        writer.WriteOptimized(_NbBouclesN10HDX)
        writer.WriteOptimized(_NbBouclesN10FDX)
        writer.Write(_AvecFactBouclesR2Elec)
        writer.WriteOptimized(_NbBouclesR2HDX)
        writer.WriteOptimized(_NbBouclesR2FDX)
        writer.WriteOptimized(_CdComplCotisTrfAtm)
        writer.WriteOptimized(_CdOrganismePrest)
        writer.Write(_AvecPartGdsAsdaRech)
        writer.Write(_AvecPartFMSE)
        writer.Write(_AvecPartCaisseCoupDur)
        writer.Write(_AvecForfaitElevageOcGds)
        writer.Write(_AvecPartGdsOC)
        writer.Write(_AvecPartFmseOC)
        writer.WriteOptimized(_OvinsLaitNesAnneePassee)
        writer.WriteOptimized(_OvinsViandeNesAnneePassee)
        writer.WriteOptimized(_CaprinsLaitNesAnneePassee)
        writer.WriteOptimized(_CaprinsViandeNesAnneePassee)
        writer.Write(_AvecPartAsdaVerte)
        writer.Write(_AvecPartAsdaJaune)
        writer.Write(_AvecPartAsdaVerteJaune)
        writer.Write(_AvecCaisseCoupDurVolaille)
        writer.WriteOptimized(_NbCaisseCoupDurVolaille)
        writer.Write(_AvecFactMouvements)
        writer.WriteOptimized(_DtMinAboNotifBovin)
        writer.Write(_AvecFactBouclesNaisBov)
        writer.Write(_AvecFactBouclesR2)
        writer.Write(_AvecFactBouclesN98)
        writer.WriteOptimized(_NbBouclesN98)
        writer.Write(_AvecFactBouclesR2Conv)
        writer.WriteOptimized(_NbBouclesR2Conv)
        writer.Write(_AvecFactVeauxCpb)
        writer.WriteOptimized(_NbVeauxCpb)
        writer.Write(_AvecCieEquarrissage)
        writer.Write(_AvecForfaitCie)
        writer.WriteOptimized(_EspeceRegroupement)
        writer.Write(_ModeSpecial)
        ' Each _Loaded_ flag is written just before its object, and the reader takes them in the
        ' same pairs.
        writer.Write(_Loaded_BilanCvo)
        writer.WriteObject(_BilanCvo)
        writer.Write(_Loaded_BordereauTransDetteATM)
        writer.WriteObject(_BordereauTransDetteATM)
        writer.Write(_Loaded_CotisationTrfATM)
        ' Writes the linked transfer cotisation through WriteObject, which serializes it with this
        ' same method.
        writer.WriteObject(_CotisationTrfATM)
        writer.Write(_Loaded_DetailVolailles)
        writer.WriteObject(_DetailVolailles)
        writer.Write(_Loaded_Tiers)
        writer.WriteObject(_Tiers)
        writer.WriteOptimized(_CdFacture)
        writer.Write(_Loaded_Facture)
        writer.WriteObject(_Facture)
        writer.WriteObject(_FactureAdresse)
        writer.Write(_Annule)
        writer.WriteOptimized(_DtAnnulation)
        writer.WriteOptimized(_MotifAnnulation)
        writer.WriteOptimized(_UserAnnulation)
        ' The amounts' cache flag comes before the four amounts, mirroring the reader.
        writer.Write(_Loaded_MontantsCvoHT)
        writer.WriteOptimized(_MontantCvoForfaitHT)
        writer.WriteOptimized(_MontantCvoBovinHT)
        writer.WriteOptimized(_MontantCvoOvinHT)
        writer.WriteOptimized(_MontantCvoCaprinHT)
        writer.WriteObject(_TarifsForfaitCvo)
        ' Only the dictionary contents are written; event subscriptions are not part of the
        ' stream.
        writer.WriteObject(_DicArticlesTous)
        writer.WriteObject(_DicArticlesFacultatifs)
        writer.Write(_LockRegenererFacture)
        writer.Write(_CotisationValidee)
        writer.Write(_EvaluationCotisationValidee_EnCours)
        writer.Write(_MajArticlesEnCours)
        writer.Write(_Lock_MajArticles)
        ' The three cached totals close the stream, so the reader must end with them too.
        writer.WriteObject(_TotalComplet)
        writer.WriteObject(_TotalSansFacultatif)
        writer.WriteObject(_TotalFacultatifSeul)
    End Sub

    ''' <summary>
    ''' Restores this class's fields in exactly the order InternalSerializeOwnedData wrote them.
    ''' Each Read call must match the kind of the corresponding Write.
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
        If reader Is Nothing Then
            Throw New ArgumentNullException("reader")
        End If
        ' Base data is read first, mirroring the writer.
        MyBase.InternalDeserializeOwnedData(reader, context)
        With reader
            _ValeurUbeVache = .ReadOptimizedDecimal()
            _ValeurUbeAutreBovin = .ReadOptimizedDecimal()
            _ValeurUbeOvinRepro = .ReadOptimizedDecimal()
            _ValeurUbeOvinEngrais = .ReadOptimizedDecimal()
            _ValeurUbeCaprinRepro = .ReadOptimizedDecimal()
            _ValeurUbeCaprinEngrais = .ReadOptimizedDecimal()
            ' DirectCast leaves a stored Nothing as Nothing. It throws InvalidCastException if the
            ' stored object is of another type, which signals a writer and reader out of step.
            _NumeroTiers = DirectCast(.ReadObject(), IdentifiantTiers)
            _Annee = DirectCast(.ReadObject(), Annee)
            _CdTypeCotisation = .ReadOptimizedInt32()
            _TypeFacture = .ReadOptimizedString()
            _RefTypeFacture = DirectCast(.ReadObject(), RefFacturationDivers)
            _DtCreation = .ReadOptimizedDateTime()
            _Commentaire = .ReadOptimizedString()
            _Categorie = .ReadOptimizedString()
            _AdhNotifElectronique = .ReadBoolean()
            _SecteurCL = .ReadOptimizedString()
            _DtEditLivreBovin = .ReadOptimizedDateTime()
            _NbBovins = .ReadOptimizedDecimal()
            ' Matches the plain Write of the Byte page count.
            _NbPagesLivreBovin = .ReadByte()
            _NbMvtPapier = .ReadOptimizedInt32()
            _NbMvtElectronique = .ReadOptimizedInt32()
            _NbMvtIgnore = .ReadOptimizedInt32()
            _AvecRemise = .ReadBoolean()
            _QuantiteRemise = .ReadOptimizedDecimal()
            _AvecRemiseNotifElectronique = .ReadBoolean()
            _AvecPartASDA = .ReadBoolean()
            _AvecPartGDS = .ReadBoolean()
            _AvecPartFDSEA = .ReadBoolean()
            _AvecPartEDE = .ReadBoolean()
            _AvecPartCaisseSolidarite = .ReadBoolean()
            _AvecRemboursementN98 = .ReadBoolean()
            _NbTotalN98 = .ReadOptimizedDecimal()
            _NbRemboursementN98 = .ReadOptimizedDecimal()
            _UbeVache = .ReadOptimizedDecimal()
            _UbeAutreBovins = .ReadOptimizedDecimal()
            _AvecForfaitBovins = .ReadBoolean()
            _AvecNbBovins = .ReadBoolean()
            _AvecForfaitOC = .ReadBoolean()
            _AnneeRecensementOC = DirectCast(.ReadObject(), Annee)
            _OvinsLaitReproducteurs = .ReadOptimizedDecimal()
            _OvinsViandeReproducteurs = .ReadOptimizedDecimal()
            _CaprinsLaitReproducteurs = .ReadOptimizedDecimal()
            _CaprinsViandeReproducteurs = .ReadOptimizedDecimal()
            _OvinsEngraissesAnneePassee = .ReadOptimizedDecimal()
            _CaprinsEngraissesAnneePassee = .ReadOptimizedDecimal()
            _DtValeur = .ReadOptimizedDateTime()
            _ModeNbBovins = .ReadOptimizedString()
            _AvecAboNotifElec = .ReadBoolean()
            _EstAboEstElevageBovin = .ReadBoolean()
            _EstAboEstElevageOvin = .ReadBoolean()
            _EstAboSiteNeutreBovin = .ReadBoolean()
            _EstAboSiteNeutreOvin = .ReadBoolean()
            _EstAboFTP = .ReadBoolean()
            _AvecAboCPB = .ReadBoolean()
            _AvecDocCircOC = .ReadBoolean()
            _NbDocCircOC = .ReadOptimizedInt32()
            _CdTransfertDetteAtm = .ReadOptimizedInt32()
            _AvecForfaitElevageBovin = .ReadBoolean()
            _AvecForfaitElevageBovinGDS = .ReadBoolean()
            _AvecForfaitElevageVolaille = .ReadBoolean()
            _AvecCvoVolaille = .ReadBoolean()
            _AvecPartCaisseSolidarite2 = .ReadBoolean()
            _AvecFactBouclesN10 = .ReadBoolean()
            ' Short fields come back through ReadOptimizedInt16, pairing with the WriteOptimized
            ' of a Short.
            _NbBouclesN10HDX = .ReadOptimizedInt16()
            _NbBouclesN10FDX = .ReadOptimizedInt16()
            _AvecFactBouclesR2Elec = .ReadBoolean()
            _NbBouclesR2HDX = .ReadOptimizedInt16()
            _NbBouclesR2FDX = .ReadOptimizedInt16()
            _CdComplCotisTrfAtm = .ReadOptimizedInt32()
            _CdOrganismePrest = .ReadOptimizedString()
            _AvecPartGdsAsdaRech = .ReadBoolean()
            _AvecPartFMSE = .ReadBoolean()
            _AvecPartCaisseCoupDur = .ReadBoolean()
            _AvecForfaitElevageOcGds = .ReadBoolean()
            _AvecPartGdsOC = .ReadBoolean()
            _AvecPartFmseOC = .ReadBoolean()
            _OvinsLaitNesAnneePassee = .ReadOptimizedDecimal()
            _OvinsViandeNesAnneePassee = .ReadOptimizedDecimal()
            _CaprinsLaitNesAnneePassee = .ReadOptimizedDecimal()
            _CaprinsViandeNesAnneePassee = .ReadOptimizedDecimal()
            _AvecPartAsdaVerte = .ReadBoolean()
            _AvecPartAsdaJaune = .ReadBoolean()
            _AvecPartAsdaVerteJaune = .ReadBoolean()
            _AvecCaisseCoupDurVolaille = .ReadBoolean()
            _NbCaisseCoupDurVolaille = .ReadOptimizedDecimal()
            _AvecFactMouvements = .ReadBoolean()
            _DtMinAboNotifBovin = .ReadOptimizedDateTime()
            _AvecFactBouclesNaisBov = .ReadBoolean()
            _AvecFactBouclesR2 = .ReadBoolean()
            _AvecFactBouclesN98 = .ReadBoolean()
            _NbBouclesN98 = .ReadOptimizedInt16()
            _AvecFactBouclesR2Conv = .ReadBoolean()
            _NbBouclesR2Conv = .ReadOptimizedInt16()
            _AvecFactVeauxCpb = .ReadBoolean()
            _NbVeauxCpb = .ReadOptimizedInt16()
            _AvecCieEquarrissage = .ReadBoolean()
            _AvecForfaitCie = .ReadBoolean()
            _EspeceRegroupement = .ReadOptimizedString()
            ' The Read/WriteOnLoad flag is restored here, after all mapped fields, at the position
            ' the writer used.
            _ModeSpecial = .ReadBoolean()
            ' Each lazy-load flag is read before its cached object, restoring both halves of the
            ' pair.
            _Loaded_BilanCvo = .ReadBoolean()
            _BilanCvo = DirectCast(.ReadObject(), BilanCvoCotisation)
            _Loaded_BordereauTransDetteATM = .ReadBoolean()
            _BordereauTransDetteATM = DirectCast(.ReadObject(), BordereauTransDetteAtm)
            _Loaded_CotisationTrfATM = .ReadBoolean()
            ' Reads a nested Cotisation, which runs this same routine for the inner object.
            _CotisationTrfATM = DirectCast(.ReadObject(), Cotisation)
            _Loaded_DetailVolailles = .ReadBoolean()
            _DetailVolailles = DirectCast(.ReadObject(), DetailCotisationVolailleCollection)
            _Loaded_Tiers = .ReadBoolean()
            _Tiers = DirectCast(.ReadObject(), Tiers)
            ' The invoice code comes between the third party and the invoice object, as in the
            ' writer.
            _CdFacture = .ReadOptimizedInt32()
            _Loaded_Facture = .ReadBoolean()
            _Facture = DirectCast(.ReadObject(), Facture)
            _FactureAdresse = DirectCast(.ReadObject(), Adresse)
            _Annule = .ReadBoolean()
            _DtAnnulation = .ReadOptimizedDateTime()
            _MotifAnnulation = .ReadOptimizedString()
            _UserAnnulation = .ReadOptimizedString()
            _Loaded_MontantsCvoHT = .ReadBoolean()
            _MontantCvoForfaitHT = .ReadOptimizedDecimal()
            _MontantCvoBovinHT = .ReadOptimizedDecimal()
            _MontantCvoOvinHT = .ReadOptimizedDecimal()
            _MontantCvoCaprinHT = .ReadOptimizedDecimal()
            _TarifsForfaitCvo = DirectCast(.ReadObject(), TarifArticleCollection)
            _DicArticlesTous = DirectCast(.ReadObject(), CotisationArticleDictionary)
            ' Reading the dictionary does not subscribe this object to its updates. The handler is
            ' attached again here, otherwise article updates on a restored instance would not
            ' reach HandleCotisationArticleUpdated.
            ' A cotisation copied before its articles were read has no dictionary yet.
            If _DicArticlesTous IsNot Nothing Then
                _DicArticlesTous.ReconnectEvents()
                AddHandler _DicArticlesTous.CotisationArticleUpdated, AddressOf HandleCotisationArticleUpdated
            End If
            ' The optional-articles dictionary is assigned as read, with no handler attached.
            _DicArticlesFacultatifs = DirectCast(.ReadObject(), CotisationArticleDictionary)
            ' The working flags are restored as they were written, including any that were set
            ' when the copy was taken.
            _LockRegenererFacture = .ReadBoolean()
            _CotisationValidee = .ReadBoolean()
            _EvaluationCotisationValidee_EnCours = .ReadBoolean()
            _MajArticlesEnCours = .ReadBoolean()
            _Lock_MajArticles = .ReadBoolean()
            ' The cached totals are restored last, ending the stream.
            _TotalComplet = DirectCast(.ReadObject(), Total)
            _TotalSansFacultatif = DirectCast(.ReadObject(), Total)
            _TotalFacultatifSeul = DirectCast(.ReadObject(), Total)
        End With
    End Sub

#End Region '### Sérialisation

#Region "ITiersInformation"

    ''' <summary>
    ''' Returns the linked third party's name, or String.Empty when there is none. Callers therefore
    ''' always get a string, never Nothing.
    ''' </summary>
    Public ReadOnly Property DenominationTiers As String Implements ITiersInformation.DenominationTiers
        Get
            If Tiers IsNot Nothing Then
                Return Tiers.DenominationTiers
            End If
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Same fallback as DenominationTiers, for the short name.
    ''' </summary>
    Public ReadOnly Property DenominationCourteTiers As String Implements ITiersInformation.DenominationCourteTiers
        Get
            If Tiers IsNot Nothing Then
                Return Tiers.DenominationCourteTiers
            End If
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Maps to Tiers.Commune, a different member name from the interface property. Returns
    ''' String.Empty without a third party.
    ''' </summary>
    Public ReadOnly Property CommuneTiers As String Implements ITiersInformation.CommuneTiers
        Get
            If Tiers IsNot Nothing Then
                Return Tiers.Commune
            End If
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Reads the stored key instead of going through Tiers, so it does not depend on the linked
    ''' third party. It expects _NumeroTiers to hold a value.
    ''' </summary>
    Public ReadOnly Property IdentifiantTiers As String Implements ITiersInformation.IdentifiantTiers
        Get
            Return _NumeroTiers.Numero
        End Get
    End Property

#End Region '### ITiersInformation

#Region "IElementTransfertDetteAtm"

    ''' <summary>
    ''' Constant kind: marks this element as a cotisation piece in a debt transfer.
    ''' </summary>
    Public ReadOnly Property TypePiece As TypeBilanCvo Implements IElementTransfertDetteAtm.TypePiece
        Get
            Return TypeBilanCvo.Cotisation
        End Get
    End Property

    ''' <summary>
    ''' Fixed display label for the piece type.
    ''' </summary>
    Public ReadOnly Property LibelleTypePiece As String Implements IElementTransfertDetteAtm.LibelleTypePiece
        Get
            Return "Cotisation"
        End Get
    End Property

    ''' <summary>
    ''' The piece date is the record's DateCreation.
    ''' </summary>
    Public ReadOnly Property DatePiece As Date Implements IElementTransfertDetteAtm.DatePiece
        Get
            Return DateCreation
        End Get
    End Property

    ''' <summary>
    ''' The piece label is the full invoice order-number text from FactureLibelleNumeroOrdreComplet.
    ''' </summary>
    Public ReadOnly Property LibellePiece As String Implements IElementTransfertDetteAtm.LibellePiece
        Get
            Return FactureLibelleNumeroOrdreComplet
        End Get
    End Property

    ''' <summary>
    ''' HasCvo and the five CVO amounts below all read through BilanCvo without a null test, so they
    ''' rely on BilanCvo returning an object.
    ''' </summary>
    Public ReadOnly Property HasCvo As Boolean Implements IElementTransfertDetteAtm.HasCvo
        Get
            Return BilanCvo.HasCvo
        End Get
    End Property

    ''' <summary>
    ''' Bovine CVO amount, taken as is from the summary.
    ''' </summary>
    Public ReadOnly Property CvoBovin As MontantCvo Implements IElementTransfertDetteAtm.CvoBovin
        Get
            Return BilanCvo.CvoBovin
        End Get
    End Property

    ''' <summary>
    ''' Flat-rate bovine CVO, kept apart from CvoBovin.
    ''' </summary>
    Public ReadOnly Property CvoForfaitBovin As MontantCvo Implements IElementTransfertDetteAtm.CvoForfaitBovin
        Get
            Return BilanCvo.CvoForfaitBovin
        End Get
    End Property

    Public ReadOnly Property CvoOvin As MontantCvo Implements IElementTransfertDetteAtm.CvoOvin
        Get
            Return BilanCvo.CvoOvin
        End Get
    End Property

    Public ReadOnly Property CvoCaprin As MontantCvo Implements IElementTransfertDetteAtm.CvoCaprin
        Get
            Return BilanCvo.CvoCaprin
        End Get
    End Property

    ''' <summary>
    ''' A separate value supplied by the summary, not computed here from CvoOvin and CvoCaprin.
    ''' </summary>
    Public ReadOnly Property CvoOvinCaprin As MontantCvo Implements IElementTransfertDetteAtm.CvoOvinCaprin
        Get
            Return BilanCvo.CvoOvinCaprin
        End Get
    End Property

#End Region '### IElementTransfertDetteAtm

End Class
End Namespace
