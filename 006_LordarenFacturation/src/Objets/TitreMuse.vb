' Represents a Muse title (titre) that groups one or more payment invoices of a single
' comptabilite and invoice type. It keeps its own totals, remaining amount and reminder state, and
' carries the Muse liquidation fields inherited from BaseLiquidationMuse. Invoices, restes, the
' sale piece and SEPA data are loaded lazily by flag-guarded loaders, then saved as dependents
' around the titre's own stored-procedure save. Most mutations (AjouterFacture, RetirerFacture,
' IntegrerReste, NettoyerRestes, LoadFromMuse) end in RecalculTotaux, which rebuilds totals,
' spreads any gap with the Muse amount over the invoices and sets the synchronisation indicator.
' AppliquerAction acts on the code that DeterminerAction last set; a freshly loaded titre holds
' RienFaire, so AppliquerAction changes nothing until DeterminerAction has run.
Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports GallaTor.NetFx
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.FieldsAttrValidation
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Extensions
Imports Lordaren.ComptaMuse.Objets
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient
Imports GallaTor.Data.SqlServer
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports Lordaren.InterServices.Data

Namespace Objets

    ''' <summary>
    ''' Sealed entity, serializable through both the standard formatter path and the fast
    ''' SerializationWriter path; ICopyable supplies a typed Copy.
    ''' </summary>
    <Serializable> _
    Public NotInheritable Class TitreMuse
        Inherits BaseLiquidationMuse
        Implements ICopyable(Of TitreMuse)

#Region "Membres privés"

        ''' <summary>
        ''' Recency windows read by CheckIfTitreRecent: a type 'F' titre stays recent for one month
        ''' after its date, a type 'P' titre for two months.
        ''' </summary>
        Private Const _NB_MOIS_FACTURE_RECENTE As Integer = 1
        Private Const _NB_MOIS_PRELEVEMENT_RECENT As Integer = 2

        ''' <summary>
        ''' Type code of the titre, sent as a one-character column; the first invoice fixes it in
        ''' FillFromFacture and every later invoice must carry the same code.
        ''' </summary>
        Private _TypeFacture As String

        Private _Exercice As Annee
        Private _NumTitre As Integer
        Private _DtTitre As DateTime

        ''' <summary>
        ''' Totals are rebuilt from the invoices by RecalculTotaux and are only exposed read-only;
        ''' nothing else writes them outside loading.
        ''' </summary>
        Private _TotalHT As Decimal
        Private _TotalTTC As Decimal
        Private _ResteAPayer As Decimal
        ''' <summary>
        ''' Reminder level and last reminder date go together: OnValidating rejects one without the
        ''' other, and RecalculTotaux takes both from the same reste. An absent date is
        ''' DateTime.MinValue, which compares equal to a Nothing DateTime.
        ''' </summary>
        Private _NiveauRelance As String
        Private _DtDerniereRelance As DateTime

        ''' <summary>
        ''' Indicator and difference are written through SetIndicateur from RecalculTotaux, and the
        ''' indicator alone is reset by ReinitSynchroMuse; otherwise they only change when loading.
        ''' </summary>
        Private _IndicateurSynchroMuse As IndicateurSynchroTitreMuse
        Private _DiffMontantMuse As Decimal
        ''' <summary>
        ''' Stored copy of the recency test; the TitreRecent getter refreshes it against the current
        ''' clock on each read.
        ''' </summary>
        Private _TitreRecent As Boolean
        Private _PaiementValideService As Boolean

        Private _DtMaj As DateTime
        ''' <summary>
        ''' The action code is not among the save parameters, and loading from a row resets it to
        ''' RienFaire, so it only lives in memory and in the fast serialization stream.
        ''' </summary>
        Private _CodeAction As ActionTitreMuse

        ''' <summary>
        ''' Each related item has a loaded flag so its loader queries only once. For restes and
        ''' invoices a Nothing result is replaced by an empty collection; for the sale piece and
        ''' SEPA, Nothing after loading means nothing was found.
        ''' </summary>
        Private _Loaded_Restes As Boolean
        Private _Restes As ResteMuseCollection

        Private _Loaded_Factures As Boolean
        Private _Factures As FacturePaiementMuseCollection
        ''' <summary>
        ''' Invoices detached by RetirerFacture, kept so their unlinking is saved with the titre.
        ''' LoadRelatedFactures creates this list, so code using it must read Factures first.
        ''' </summary>
        Private _RemovedFactures As FacturePaiementMuseCollection

        Private _Loaded_Pve As Boolean
        Private _Pve As PieceVente

        Private _Loaded_Sepa As Boolean
        Private _Sepa As SepaMuse

#End Region

#Region "Constructeurs (public / interne)"

        ''' <summary>
        ''' Builds a new, unsaved titre from its first invoice. The exercice is the year of dtTitre,
        ''' and FillFromFacture runs without compatibility checks because comptabilite and type are
        ''' still empty and are taken from this invoice.
        ''' </summary>
        Public Sub New(compta As Comptabilite, fact As FacturePaiementMuse, dtTitre As DateTime, numTitre As Integer)
            MyBase.New(GetType(TitreMuse), dtTitre, numTitre)

            _Exercice = New Annee(dtTitre)
            _NumTitre = numTitre
            _DtTitre = dtTitre

            FillFromFacture(compta, fact, False)
        End Sub

        ''' <summary>
        ''' Row constructor used by every Load overload, always with row position 1.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(GetType(TitreMuse), dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Serialization constructor; it only forwards to the base.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Standard serialization is left entirely to the base.
        ''' </summary>
        <Security.SecurityCritical> _
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes this class's fields after the base's. InternalDeserializeOwnedData reads them
        ''' back in exactly this order, with matching optimized or plain calls. A field added,
        ''' removed or moved here must change there too, or every later value is read from the wrong
        ''' position.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            If (writer Is Nothing) Then
                Throw New ArgumentNullException("writer")
            End If

            MyBase.InternalSerializeOwnedData(writer, context)

            With writer
                .WriteOptimized(_TypeFacture)

                ' Annee has no optimized form here, so it goes through WriteObject and comes back
                ' through ReadObject with a cast.
                .WriteObject(_Exercice)
                .WriteOptimized(_NumTitre)
                .WriteOptimized(_DtTitre)

                .WriteOptimized(_TotalHT)
                .WriteOptimized(_TotalTTC)
                .WriteOptimized(_ResteAPayer)
                .WriteOptimized(_NiveauRelance)
                .WriteOptimized(_DtDerniereRelance)

                ' Enums travel as Int32 and are cast back to their enum types on reading.
                .WriteOptimized(CInt(_IndicateurSynchroMuse))
                .WriteOptimized(_DiffMontantMuse)
                .Write(_TitreRecent)
                .Write(_PaiementValideService)

                .WriteOptimized(_DtMaj)
                .WriteOptimized(CInt(_CodeAction))

                ' Each loaded flag is written just before its object, so a restored titre knows
                ' whether the restored child is authoritative or must be queried again.
                .Write(_Loaded_Restes)
                .WriteObject(_Restes)

                .Write(_Loaded_Factures)
                .WriteObject(_Factures)
                .WriteObject(_RemovedFactures)

                .Write(_Loaded_Pve)
                .WriteObject(_Pve)

                .Write(_Loaded_Sepa)
                .WriteObject(_Sepa)
            End With
        End Sub

        ''' <summary>
        ''' Mirror of InternalSerializeOwnedData: base data first, then the fields in write order. A
        ''' Nothing reader is rejected before the base is touched.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
            If (reader Is Nothing) Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _TypeFacture = .ReadOptimizedString()

                ' DirectCast fails with InvalidCastException if the stream is out of step with the
                ' writer, which is usually the first sign of a mismatched field order.
                _Exercice = DirectCast(.ReadObject(), Annee)
                _NumTitre = .ReadOptimizedInt32()
                _DtTitre = .ReadOptimizedDateTime()

                _TotalHT = .ReadOptimizedDecimal()
                _TotalTTC = .ReadOptimizedDecimal()
                _ResteAPayer = .ReadOptimizedDecimal()
                _NiveauRelance = .ReadOptimizedString()
                _DtDerniereRelance = .ReadOptimizedDateTime

                _IndicateurSynchroMuse = CType(.ReadOptimizedInt32(), IndicateurSynchroTitreMuse)
                _DiffMontantMuse = .ReadOptimizedDecimal()
                _TitreRecent = .ReadBoolean()
                _PaiementValideService = .ReadBoolean()

                _DtMaj = .ReadOptimizedDateTime()
                _CodeAction = CType(.ReadOptimizedInt32(), ActionTitreMuse)

                _Loaded_Restes = .ReadBoolean()
                _Restes = DirectCast(.ReadObject(), ResteMuseCollection)

                _Loaded_Factures = .ReadBoolean()
                _Factures = DirectCast(.ReadObject(), FacturePaiementMuseCollection)
                _RemovedFactures = DirectCast(.ReadObject(), FacturePaiementMuseCollection)

                _Loaded_Pve = .ReadBoolean()
                _Pve = DirectCast(.ReadObject(), PieceVente)

                _Loaded_Sepa = .ReadBoolean()
                _Sepa = DirectCast(.ReadObject(), SepaMuse)

            End With
        End Sub

#End Region

#Region "Méthodes copy & clone"

        ''' <summary>
        ''' Returns CopyCore's result, cast to TitreMuse.
        ''' </summary>
        Public Function Copy() As TitreMuse Implements ICopyable(Of TitreMuse).Copy
            Return DirectCast(CopyCore(), TitreMuse)
        End Function

#End Region

#Region "Overriding"

        ''' <summary>
        ''' Fresh row for this titre, looked up by primary key through the same procedure as
        ''' Load(Integer).
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                Return ReadData(Me.IdMuseTitre)
            End Get
        End Property

        ''' <summary>
        ''' Fills the titre fields from a row, then lets the base fill the liquidation fields.
        ''' Columns are read by name, so a missing column throws.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            If (dRow Is Nothing) Then
                Throw New ArgumentNullException("dRow")
            End If

            ' The primary key is set first, so IdMuseTitre is valid for everything that follows,
            ' including lazy loaders that pass the titre itself.
            Me.SetObjectDatabasePrimaryKeyValue(CType(dRow("IdMuseTitre"), Integer))

            Dim cdCompta As String
            cdCompta = dRow("CdComptabilite").ToString()

            ' A comptabilite code unknown to Comptabilite.ComptabiliteExists is replaced by an
            ' empty string, which OnValidating later rejects as missing.
            Me.InternalCodeComptabilite = If(Comptabilite.ComptabiliteExists(cdCompta), cdCompta, String.Empty)
            _TypeFacture = dRow("TypeFacture").ToString()

            ' The exercice column is read as text and parsed by Annee; the save sends it back in
            ' four-digit notation.
            _Exercice = New Annee(dRow("Exercice").ToString())
            _NumTitre = CType(dRow("NumTitre"), Integer)
            _DtTitre = CType(dRow("DtTitre"), Date)

            _TotalHT = CType(dRow("TotalHT"), Decimal)
            _TotalTTC = CType(dRow("TotalTTC"), Decimal)
            _ResteAPayer = CType(dRow("ResteAPayer"), Decimal)

            ' Nullable reminder columns become an empty string and DateTime.MinValue, the same
            ' "none" values used by validation and HasRelanceCompta.
            _NiveauRelance = If(Not dRow.IsNull("NiveauRelance"), dRow("NiveauRelance").ToString(), String.Empty)
            _DtDerniereRelance = If(Not dRow.IsNull("DtDerniereRelance"), CType(dRow("DtDerniereRelance"), DateTime), DateTime.MinValue)

            ' The indicator column holds the numeric value of the enum; the save sends it as a
            ' TinyInt.
            _IndicateurSynchroMuse = CType(dRow("IndicateurSynchroMuse"), IndicateurSynchroTitreMuse)
            _DiffMontantMuse = CType(dRow("DiffMontantMuse"), Decimal)
            _TitreRecent = CType(dRow("TitreRecent"), Boolean)
            _PaiementValideService = CType(dRow("PaiementValideService"), Boolean)

            _DtMaj = CType(dRow("DtMaj"), DateTime)

            MyBase.FillEntityFromDataRow(dRow, rowPosition)

            ' Clearing the loaded flags makes Restes, Factures, PieceVente and Sepa load again on
            ' next access, so a reloaded row never keeps children read before. The action code is
            ' reset because it is not stored.
            _Loaded_Restes = False
            _Loaded_Factures = False
            _Loaded_Pve = False
            _Loaded_Sepa = False

            _CodeAction = ActionTitreMuse.RienFaire
        End Sub

        ''' <summary>
        ''' Sauvegarde propre au titre : ses données et celles de la liquidation Muse qu'il porte ; la
        ''' date de mise à jour est posée par la procédure.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(mode As String) As Boolean
            ' The id parameter is InputOutput: DBNull on insert, so the procedure can assign an id
            ' and return it, and the current id for the other modes.
            Dim pIdMuseTitre As New SqlParameter("@IdMuseTitre", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, CObj(DBNull.Value), CObj(Me.IdMuseTitre))}
            ' One procedure call carries both the titre's own columns and the full set of
            ' inherited liquidation fields, each passed through FillParameter. The totals are
            ' declared decimal(8,2), so they need at most six integer digits; the remaining amount
            ' and the Muse difference have wider types.
            Dim qr = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_MUSE_TITRE",
                                     New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                                     pIdMuseTitre,
                                     New SqlParameter("@CdComptabilite", SqlDbType.VarChar, 3) With {.Value = FillParameter(Me.InternalCodeComptabilite)},
                                     New SqlParameter("@TypeFacture", SqlDbType.Char, 1) With {.Value = FillParameter(_TypeFacture)},
                                     New SqlParameter("@Exercice", SqlDbType.Char, 4) With {.Value = FillParameter(_Exercice.Notation4Chiffres)},
                                     New SqlParameter("@NumTitre", SqlDbType.Int) With {.Value = FillParameter(_NumTitre)},
                                     New SqlParameter("@DtTitre", SqlDbType.DateTime) With {.Value = FillParameter(_DtTitre)},
                                     New SqlParameter("@TotalHT", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(_TotalHT)},
                                     New SqlParameter("@TotalTTC", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(_TotalTTC)},
                                     New SqlParameter("@ResteAPayer", SqlDbType.Decimal) With {.Precision = 15, .Scale = 2, .Value = FillParameter(_ResteAPayer)},
                                     New SqlParameter("@NiveauRelance", SqlDbType.VarChar, 2) With {.Value = FillParameter(_NiveauRelance)},
                                     New SqlParameter("@DtDerniereRelance", SqlDbType.DateTime) With {.Value = FillParameter(_DtDerniereRelance)},
                                     New SqlParameter("@IndicateurSynchroMuse", SqlDbType.TinyInt) With {.Value = FillParameter(CByte(_IndicateurSynchroMuse))},
                                     New SqlParameter("@DiffMontantMuse", SqlDbType.Decimal) With {.Precision = 15, .Scale = 3, .Value = FillParameter(_DiffMontantMuse)},
                                     New SqlParameter("@TitreRecent", SqlDbType.Bit) With {.Value = FillParameter(_TitreRecent)},
                                     New SqlParameter("@PaiementValideService", SqlDbType.Bit) With {.Value = FillParameter(_PaiementValideService)},
                                     New SqlParameter("@COETAB", SqlDbType.VarChar, 5) With {.Value = FillParameter(MyBase.CodeEtablissement)},
                                     New SqlParameter("@COCOMP", SqlDbType.VarChar, 2) With {.Value = FillParameter(MyBase.CodeComptabiliteMuse)},
                                     New SqlParameter("@TYLIQU", SqlDbType.VarChar, 2) With {.Value = FillParameter(MyBase.TypeLiquidation)},
                                     New SqlParameter("@EXERCI", SqlDbType.SmallInt) With {.Value = FillParameter(MyBase.ExerciceMuse)},
                                     New SqlParameter("@JOLIQU", SqlDbType.VarChar, 2) With {.Value = FillParameter(MyBase.JournalLiquidation)},
                                     New SqlParameter("@NULIQU", SqlDbType.Int) With {.Value = FillParameter(MyBase.NumeroLiquidation)},
                                     New SqlParameter("@NUBORD", SqlDbType.VarChar, 15) With {.Value = FillParameter(MyBase.NumeroBordereau)},
                                     New SqlParameter("@DASAIS", SqlDbType.DateTime) With {.Value = FillParameter(MyBase.DateSaisie)},
                                     New SqlParameter("@NUPRMA", SqlDbType.Int) With {.Value = FillParameter(MyBase.NumeroPreMandat)},
                                     New SqlParameter("@NUMAND", SqlDbType.Int) With {.Value = FillParameter(MyBase.NumeroMandat)},
                                     New SqlParameter("@REMAND", SqlDbType.Int) With {.Value = FillParameter(MyBase.ReferenceMandat)},
                                     New SqlParameter("@COBILA", SqlDbType.VarChar, 10) With {.Value = FillParameter(MyBase.CompteBilan)},
                                     New SqlParameter("@NATIER", SqlDbType.VarChar, 1) With {.Value = FillParameter(MyBase.NatureTiers)},
                                     New SqlParameter("@COTIER", SqlDbType.VarChar, 15) With {.Value = FillParameter(MyBase.CodeTiers)},
                                     New SqlParameter("@ANREMA", SqlDbType.SmallInt) With {.Value = FillParameter(MyBase.AnneeReferenceMarche)},
                                     New SqlParameter("@TYMARC", SqlDbType.VarChar, 1) With {.Value = FillParameter(MyBase.TypeMarche)},
                                     New SqlParameter("@NUMARC", SqlDbType.Int) With {.Value = FillParameter(MyBase.NumeroMarche)},
                                     New SqlParameter("@NUFACT", SqlDbType.VarChar, 20) With {.Value = FillParameter(MyBase.NumeroFacture)},
                                     New SqlParameter("@DAFACT", SqlDbType.DateTime) With {.Value = FillParameter(MyBase.DateFacture)},
                                     New SqlParameter("@MONTTC", SqlDbType.Decimal) With {.Precision = 15, .Scale = 3, .Value = FillParameter(MyBase.MontantTtc)},
                                     New SqlParameter("@CODEVI", SqlDbType.VarChar, 3) With {.Value = FillParameter(MyBase.CodeDevise)},
                                     New SqlParameter("@TACHAN", SqlDbType.Decimal) With {.Precision = 10, .Scale = 6, .Value = FillParameter(MyBase.TauxChange)},
                                     New SqlParameter("@MOTTEU", SqlDbType.Decimal) With {.Precision = 14, .Scale = 2, .Value = FillParameter(MyBase.MontantEuro)},
                                     New SqlParameter("@DAECHE", SqlDbType.DateTime) With {.Value = FillParameter(MyBase.DateEcheance)},
                                     New SqlParameter("@ZOUTI1", SqlDbType.VarChar, 20) With {.Value = FillParameter(MyBase.ZoneUtilitaire1)},
                                     New SqlParameter("@ZOUTI2", SqlDbType.VarChar, 20) With {.Value = FillParameter(MyBase.ZoneUtilitaire2)},
                                     New SqlParameter("@ZOUTI3", SqlDbType.VarChar, 20) With {.Value = FillParameter(MyBase.ZoneUtilitaire3)},
                                     New SqlParameter("@STLIQU", SqlDbType.VarChar, 3) With {.Value = FillParameter(MyBase.StatutLiquidation)},
                                     New SqlParameter("@AVANCE", SqlDbType.VarChar, 1) With {.Value = FillParameter(MyBase.Avancement)},
                                     New SqlParameter("@DENULI", SqlDbType.SmallInt) With {.Value = FillParameter(MyBase.DernierNumeroLigne)},
                                     New SqlParameter("@NOLIGN", SqlDbType.SmallInt) With {.Value = FillParameter(MyBase.NombreLigne)},
                                     New SqlParameter("@MOHTLI", SqlDbType.Decimal) With {.Precision = 15, .Scale = 3, .Value = FillParameter(MyBase.MontantHTLigne)},
                                     New SqlParameter("@MOTTLI", SqlDbType.Decimal) With {.Precision = 15, .Scale = 3, .Value = FillParameter(MyBase.MontantTtcLigne)},
                                     New SqlParameter("@MORETE", SqlDbType.Decimal) With {.Precision = 15, .Scale = 3, .Value = FillParameter(MyBase.MontantRetenues)},
                                     New SqlParameter("@ZOCOCH", SqlDbType.VarChar, 1) With {.Value = FillParameter(MyBase.ZoneACocher)},
                                     New SqlParameter("@CLLIQU", SqlDbType.VarChar, 13) With {.Value = FillParameter(MyBase.ClefLiquidation)},
                                     New SqlParameter("@TYCOMM", SqlDbType.VarChar, 2) With {.Value = FillParameter(MyBase.TypeCommande)},
                                     New SqlParameter("@NUCOMM", SqlDbType.Int) With {.Value = FillParameter(MyBase.NumeroCommande)},
                                     New SqlParameter("@REOPRE", SqlDbType.VarChar, 15) With {.Value = FillParameter(MyBase.ReferenceOpRecouv)},
                                     New SqlParameter("@NUTIPA", SqlDbType.SmallInt) With {.Value = FillParameter(MyBase.NumeroRibTiersPaiement)},
                                     New SqlParameter("@TYTIRE", SqlDbType.VarChar, 2) With {.Value = FillParameter(MyBase.TypeTitreReference)},
                                     New SqlParameter("@ARFACT", SqlDbType.DateTime) With {.Value = FillParameter(MyBase.DateArriveeFact)},
                                     New SqlParameter("@COBUDG", SqlDbType.VarChar, 15) With {.Value = FillParameter(MyBase.CompteBudgetaire)},
                                     New SqlParameter("@NUPIVE", SqlDbType.Int) With {.Value = FillParameter(MyBase.NumeroPieceVente)},
                                     New SqlParameter("@COREPA", SqlDbType.VarChar, 1) With {.Value = FillParameter(MyBase.CodeRegroupementPaiement)},
                                     New SqlParameter("@DESTIN", SqlDbType.VarChar, 40) With {.Value = FillParameter(MyBase.Destinataire)},
                                     New SqlParameter("@LIBEL1", SqlDbType.VarChar, 80) With {.Value = FillParameter(MyBase.Libelle1)},
                                     New SqlParameter("@LIBEL2", SqlDbType.VarChar, 80) With {.Value = FillParameter(MyBase.Libelle2)},
                                     New SqlParameter("@LIBEL3", SqlDbType.VarChar, 80) With {.Value = FillParameter(MyBase.Libelle3)},
                                     New SqlParameter("@LIBEL4", SqlDbType.VarChar, 80) With {.Value = FillParameter(MyBase.Libelle4)},
                                     New SqlParameter("@LIBEL5", SqlDbType.VarChar, 80) With {.Value = FillParameter(MyBase.Libelle5)},
                                     New SqlParameter("@CHPAPR", SqlDbType.TinyInt) With {.Value = FillParameter(MyBase.ChargeAPayerProdARecevoir)},
                                     New SqlParameter("@COCOEX", SqlDbType.VarChar, 10) With {.Value = FillParameter(MyBase.CompteContreExtourne)},
                                     New SqlParameter("@PIREEX", SqlDbType.TinyInt) With {.Value = FillParameter(MyBase.PieceReferenceExtourne)},
                                     New SqlParameter("@PODEST", SqlDbType.TinyInt) With {.Value = FillParameter(MyBase.PositionDestinataire)},
                                     New SqlParameter("@PRINTE", SqlDbType.TinyInt) With {.Value = FillParameter(MyBase.PrestationInterne)},
                                     New SqlParameter("@DASEFA", SqlDbType.DateTime) With {.Value = FillParameter(MyBase.DateServiceFait)},
                                     New SqlParameter("@OBSERV", SqlDbType.VarChar, 80) With {.Value = FillParameter(MyBase.Observations)},
                                     New SqlParameter("@DELAI1", SqlDbType.SmallInt) With {.Value = FillParameter(MyBase.Delai)},
                                     New SqlParameter("@LIINMO", SqlDbType.TinyInt) With {.Value = FillParameter(MyBase.LiquidationInteretMoratoire)},
                                     New SqlParameter("@NUMAIM", SqlDbType.Int) With {.Value = FillParameter(MyBase.NumeroMandatInitInteretMoratoire)},
                                     New SqlParameter("@LIVIRE", SqlDbType.VarChar, 40) With {.Value = FillParameter(MyBase.LibelleVirement)},
                                     New SqlParameter("@NUCHEP", SqlDbType.VarChar, 8) With {.Value = FillParameter(MyBase.NumeroCheptel)},
                                     New SqlParameter("@RASOTI", SqlDbType.VarChar, 30) With {.Value = FillParameter(MyBase.RaisonSociale)},
                                     New SqlParameter("@ADTIE1", SqlDbType.VarChar, 35) With {.Value = FillParameter(MyBase.Adresse1)},
                                     New SqlParameter("@ADTIE2", SqlDbType.VarChar, 35) With {.Value = FillParameter(MyBase.Adresse2)},
                                     New SqlParameter("@ADTIE3", SqlDbType.VarChar, 35) With {.Value = FillParameter(MyBase.Adresse3)},
                                     New SqlParameter("@ADTIE4", SqlDbType.VarChar, 35) With {.Value = FillParameter(MyBase.Adresse4)},
                                     New SqlParameter("@ADTIE5", SqlDbType.VarChar, 35) With {.Value = FillParameter(MyBase.Adresse5)},
                                     New SqlParameter("@COPOTI", SqlDbType.VarChar, 5) With {.Value = FillParameter(MyBase.CodePostal)},
                                     New SqlParameter("@VITIER", SqlDbType.VarChar, 25) With {.Value = FillParameter(MyBase.Ville)},
                                     New SqlParameter("@PATIER", SqlDbType.VarChar, 20) With {.Value = FillParameter(MyBase.Pays)})
            ' Success comes from the base's handling of the call result. The returned id is stored
            ' only after a successful insert that actually filled the output, and
            ' DependanceUpdateAfterAdding relies on IdMuseTitre holding it.
            Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
            If success AndAlso mode = ModeInsert AndAlso pIdMuseTitre.Value IsNot Nothing AndAlso pIdMuseTitre.Value IsNot DBNull.Value Then
                Me.SetObjectDatabasePrimaryKeyValue(CInt(pIdMuseTitre.Value))
            End If
            Return success
        End Function

        ''' <summary>
        ''' Runs once the titre row exists, so the new IdMuseTitre can be stamped on each changed
        ''' invoice, reste and SEPA record before each is saved; unchanged children are left alone.
        ''' Removed invoices are saved first. Reading Factures and Restes loads them if needed. The
        ''' first failing save stops the sequence and returns False without reaching the base.
        ''' </summary>
        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
            If (_RemovedFactures IsNot Nothing AndAlso _RemovedFactures.IsDirty AndAlso Not _RemovedFactures.SaveToDatabase()) Then
                Return False
            End If

            ' An invoice attached to a titre that was not yet saved carries no final id; it
            ' receives the real one here.
            For Each fact As Facture In Factures
                If (fact.DataState <> DataState.Unmodified) Then
                    fact.SetTitreMuse(Me.IdMuseTitre)
                    If Not fact.SaveToDatabase() Then
                        Return False
                    End If
                End If
            Next

            ' Restes are stamped the same way, so a reste integrated before the first save ends up
            ' pointing at the new titre.
            For Each re As ResteMuse In Restes
                If (re.DataState <> DataState.Unmodified) Then
                    re.SetCodeMuseTitre(Me.IdMuseTitre)
                    If Not re.SaveToDatabase() Then
                        Return False
                    End If
                End If
            Next

            ' The SEPA record is saved only when it exists and is not unchanged.
            If (Sepa IsNot Nothing AndAlso Sepa.DataState <> DataState.Unmodified) Then
                Sepa.SetCodeMuseTitre(Me.IdMuseTitre)
                If Not Sepa.SaveToDatabase() Then
                    Return False
                End If
            End If

            Return MyBase.DependanceUpdateAfterAdding()
        End Function

        ''' <summary>
        ''' On update the titre id is already known, so dirty collections are saved as they are,
        ''' without re-stamping. Removed invoices, invoices and restes are saved only when invoices
        ''' were loaded; Restes is read inside that branch and loads if needed. Sepa is checked on
        ''' every update, and reading it loads it.
        ''' </summary>
        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
            If (_Loaded_Factures) Then
                If (_RemovedFactures IsNot Nothing AndAlso _RemovedFactures.IsDirty AndAlso Not _RemovedFactures.SaveToDatabase()) Then
                    Return False
                End If

                If (Factures IsNot Nothing AndAlso Factures.IsDirty AndAlso Not Factures.SaveToDatabase()) Then
                    Return False
                End If

                If (Restes IsNot Nothing AndAlso Restes.IsDirty AndAlso Not Restes.SaveToDatabase()) Then
                    Return False
                End If
            End If

            If (Sepa IsNot Nothing AndAlso Sepa.IsDirty AndAlso Not Sepa.SaveToDatabase()) Then
                Return False
            End If

            Return MyBase.DependanceUpdateBeforeModifying()
        End Function

        ''' <summary>
        ''' Before a delete, every dirty child collection is saved first. This covers the restes and
        ''' SEPA record on which Delete(True) called DeleteAll and Delete, and the invoices that
        ''' RetirerFacture unlinked. Reading each property loads it if it was not loaded yet.
        ''' </summary>
        Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
            If (_RemovedFactures IsNot Nothing AndAlso _RemovedFactures.IsDirty AndAlso Not _RemovedFactures.SaveToDatabase()) Then
                Return False
            End If

            If (Factures IsNot Nothing AndAlso Factures.IsDirty AndAlso Not Factures.SaveToDatabase()) Then
                Return False
            End If

            If (Restes IsNot Nothing AndAlso Restes.IsDirty AndAlso Not Restes.SaveToDatabase()) Then
                Return False
            End If

            If (Sepa IsNot Nothing AndAlso Sepa.IsDirty AndAlso Not Sepa.SaveToDatabase()) Then
                Return False
            End If

            Return MyBase.DependanceUpdateBeforeDeleting()
        End Function

        ''' <summary>
        ''' Checks run in order, and each early failure shows a warning, sets Validated to False and
        ''' stops, so the user sees one message at a time. Required: comptabilite code, exercice, a
        ''' number above zero and a date.
        ''' </summary>
        Protected Overrides Sub OnValidating(e As ValidatingEventArgs)
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnValidating(e)

            If (String.IsNullOrEmpty(Me.InternalCodeComptabilite)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code comptabilite de ce titre est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            If (_Exercice Is Nothing) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "L'exercice comptable de ce titre est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            If (_NumTitre <= 0) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le numero de ce titre est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' A Nothing DateTime equals DateTime.MinValue, which is also what the DateTitre setter
            ' and the row fill store for "no date".
            If (_DtTitre = Nothing) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date d'émission de ce titre est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' The exercice must be the year of the date: a titre numbered in one exercice but
            ' dated in the following year fails here.
            If (_Exercice <> New Annee(_DtTitre)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La date d'émission doit être de la même année que l'exercice comptable !")
                e.Validated = False
                Exit Sub
            End If

            ' The block is entered whenever any of number, date or exercice is set. Its inner
            ' checks repeat the ones above, and it ends with a duplicate check in the database.
            If (_NumTitre <> Nothing Or _DtTitre <> Nothing Or _Exercice IsNot Nothing) Then
                If (_NumTitre = 0) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le date d'émission d'un titre doit être accompagnée de son numéro de titre!")
                    e.Validated = False
                    Exit Sub
                End If
                If (_DtTitre = Nothing) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le numéro de titre doit être accompagné d'une date d'émission !")
                    e.Validated = False
                    Exit Sub
                End If
                If (_Exercice Is Nothing) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le numéro de titre doit être accompagné d'une année d'émission du titre !")
                    e.Validated = False
                    Exit Sub
                End If

                ' Passes the titre's own id with comptabilite, exercice and number. A duplicate
                ' warning does not stop the method, so the reminder checks below still run and may
                ' warn as well.
                If (TitreMuse.NumTitreExists(Me.InternalCodeComptabilite, _Exercice, _NumTitre, Me.IdMuseTitre)) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Il existe déjà un titre n°{0} pour l'année {1} dans la comptabilité '{2}' !", _NumTitre, _Exercice.Notation4Chiffres, Me.InternalCodeComptabilite)
                    e.Validated = False
                End If
            End If

            ' Reminder level and date must be both set or both empty; either one alone fails.
            If (Not String.IsNullOrEmpty(_NiveauRelance) Or _DtDerniereRelance <> Nothing) Then
                If (String.IsNullOrEmpty(_NiveauRelance)) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le date de dernière relance d'un titre doit être accompagnée de son niveau de relance !")
                    e.Validated = False
                    Exit Sub
                End If
                If (_DtDerniereRelance = Nothing) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le niveau de relance d'un titre doit être accompagné de sa date de dernière relance !")
                    e.Validated = False
                    Exit Sub
                End If
            End If
        End Sub

        ''' <summary>
        ''' Public delete always keeps the usage test.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Return Delete(False)
        End Function

        ''' <summary>
        ''' With the test, a titre that IsUsed reports as used is refused with a critical message
        ''' and nothing is deleted. Only RetirerFacture skips the test, after the last invoice
        ''' leaves. In that case the restes and SEPA record are deleted here first, so the titre
        ''' goes with them.
        ''' </summary>
        Private Overloads Function Delete(skipTestUtilisation As Boolean) As Boolean
            If (Not skipTestUtilisation) Then
                If (Me.EstUtilise) Then
                    UserMessage.MessageCritical(Me.WarnTitleSuppressionImpossible, "Le titre MUSE '{0}' ne peut être supprimé car il est utilisé dans des factures et/ou comporte des restes et/ou comporte des informations SEPA !", Me.IdMuseTitre)
                    Return False
                End If
            Else
                Restes.DeleteAll()

                If (Sepa IsNot Nothing) Then
                    Sepa.Delete()
                End If
            End If

            Return MyBase.Delete()
        End Function

        ''' <summary>
        ''' Business identity is the numeric id, formatted without culture-specific separators.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return Me.IdMuseTitre.ToNumberInvariantString()
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Titre Muse"
            End Get
        End Property

#End Region

#Region "Propriétés publiques en lecture seule"

        Public ReadOnly Property IdMuseTitre As Integer
            Get
                Return CType(Me.DatabasePrimaryKeyValue, Integer)
            End Get
        End Property

        Public ReadOnly Property CodeComptabilite As String
            Get
                Return Me.InternalCodeComptabilite
            End Get
        End Property

        Public ReadOnly Property Comptabilite As Comptabilite
            Get
                Return Me.InternalComptabilite
            End Get
        End Property

        Public ReadOnly Property TypeFacture As String
            Get
                Return _TypeFacture
            End Get
        End Property

        ''' <summary>
        ''' Looked up in the type dictionary on each read; an unknown code yields the visible marker
        ''' '# ERROR #' rather than an exception.
        ''' </summary>
        Public ReadOnly Property LibelleTypeFacture As String
            Get
                Dim dic As TypeFactureDictionary = TypeFactureDictionary.NewInstance()
                Dim value As RefFacturationDivers = Nothing
                If (dic.TryGetValue(_TypeFacture, value)) Then
                    Return value.LibRef
                Else
                    Return "# ERROR #"
                End If
            End Get
        End Property

        Public ReadOnly Property Exercice As Annee
            Get
                Return _Exercice
            End Get
        End Property

        Public ReadOnly Property NumeroTitre As Integer
            Get
                Return _NumTitre
            End Get
        End Property

        Public Property DateTitre As DateTime
            Get
                Return _DtTitre
            End Get
            Set(value As DateTime)
                ' Equality is tested on the raw value before truncation.
                If (Not Equals(_DtTitre, value)) Then
                    Me.OnPropertyChanging("DateTitre", "TitreRecent")
                    ' The time of day is dropped and Nothing becomes MinValue. TitreRecent is
                    ' notified alongside DateTitre because recency depends on the date.
                    _DtTitre = If(value = Nothing, DateTime.MinValue, value.Date)
                    Me.OnPropertyChanged("DateTitre", "TitreRecent")
                End If
            End Set
        End Property

        Public ReadOnly Property TotalHT As Decimal
            Get
                Return _TotalHT
            End Get
        End Property

        Public ReadOnly Property TotalTtc As Decimal
            Get
                Return _TotalTTC
            End Get
        End Property

        Public ReadOnly Property ResteAPayer As Decimal
            Get
                Return _ResteAPayer
            End Get
        End Property

        ''' <summary>
        ''' Uses the Muse amount MontantTtc from the base, not the invoice total TotalTtc. With
        ''' MontantTtc 200.00 and ResteAPayer 50.00 it reads 150.00. AppliquerAction distributes
        ''' this amount over the invoices.
        ''' </summary>
        Public ReadOnly Property TotalDejaPaye As Decimal
            Get
                Return Me.MontantTtc - _ResteAPayer
            End Get
        End Property

        Public ReadOnly Property NiveauRelance As String
            Get
                Return _NiveauRelance
            End Get
        End Property

        ''' <summary>
        ''' An empty level gives an empty label; an unknown level gives the '# ERROR #' marker, as
        ''' for the invoice type.
        ''' </summary>
        Public ReadOnly Property LibelleNiveauRelance As String
            Get
                If (String.IsNullOrEmpty(_NiveauRelance)) Then
                    Return String.Empty
                Else
                    Dim dic As NiveauRelanceComptaDictionary = NiveauRelanceComptaDictionary.NewInstance()
                    Dim value As RefFacturationDivers = Nothing
                    If (dic.TryGetValue(_NiveauRelance, value)) Then
                        Return value.LibRef
                    Else
                        Return "# ERROR #"
                    End If
                End If
            End Get
        End Property

        Public ReadOnly Property DateDerniereRelance As DateTime
            Get
                Return _DtDerniereRelance
            End Get
        End Property

        ''' <summary>
        ''' True once any reminder date is stored; MinValue, used for "none", compares equal to
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property HasRelanceCompta As Boolean
            Get
                Return (_DtDerniereRelance <> Nothing)
            End Get
        End Property

        ''' <summary>
        ''' True for two or more invoices; reading it loads them. AppliquerAction uses it to treat
        ''' ATM organismes differently when they share a titre.
        ''' </summary>
        Public ReadOnly Property HasMultipleFactures As Boolean
            Get
                If (Factures Is Nothing) Then
                    Return False
                End If

                Return (Factures.Count > 1)
            End Get
        End Property

        Public ReadOnly Property IndicateurSynchroMuse As IndicateurSynchroTitreMuse
            Get
                Return _IndicateurSynchroMuse
            End Get
        End Property

        ''' <summary>
        ''' SynchroOk also covers differences within the tolerance, so this can be True while
        ''' DifferenceMontantMuse is not zero.
        ''' </summary>
        Public ReadOnly Property EstSynchoniseMuse As Boolean
            Get
                Return (_IndicateurSynchroMuse = IndicateurSynchroTitreMuse.SynchroOk)
            End Get
        End Property

        ''' <summary>
        ''' A titre counts as holding Muse data once its liquidation key is filled. RecalculTotaux
        ''' only adjusts invoice amounts and compares totals in that case.
        ''' </summary>
        Public ReadOnly Property ComporteDonneesMuse As Boolean
            Get
                Return (Not String.IsNullOrEmpty(Me.ClefLiquidation))
            End Get
        End Property

        Public ReadOnly Property DifferenceMontantMuse As Decimal
            Get
                Return _DiffMontantMuse
            End Get
        End Property

        ''' <summary>
        ''' Tolerance for RecalculTotaux: a gap of up to 0.03 in either direction still counts as
        ''' synchronised.
        ''' </summary>
        Public Shared ReadOnly Property DifferenceMontantMuseAcceptable As Decimal
            Get
                Return 0.03D
            End Get
        End Property

        ''' <summary>
        ''' Recomputed from type and date against the current clock on every read, so the same titre
        ''' stops being recent as time passes. When the result differs from the stored flag, the
        ''' flag is updated between Changing and Changed notifications, so a plain read can raise
        ''' them.
        ''' </summary>
        Public ReadOnly Property TitreRecent As Boolean
            Get
                Dim estRecent As Boolean = CType(CheckIfTitreRecent(_TypeFacture, _DtTitre), Boolean)
                If (Not Equals(_TitreRecent, estRecent)) Then
                    Me.OnPropertyChanging("TitreRecent")
                    _TitreRecent = estRecent
                    Me.OnPropertyChanged("TitreRecent")
                End If
                Return _TitreRecent
            End Get
        End Property

        Public ReadOnly Property PaiementValideService As Boolean
            Get
                Return _PaiementValideService
            End Get
        End Property

        Public ReadOnly Property DateMaj As DateTime
            Get
                Return _DtMaj
            End Get
        End Property

        Public ReadOnly Property CodeAction As ActionTitreMuse
            Get
                Return _CodeAction
            End Get
        End Property

        ''' <summary>
        ''' Any unlisted code reads the same as RienFaire.
        ''' </summary>
        Public ReadOnly Property LibelleAction As String
            Get
                Select Case (_CodeAction)
                    Case ActionTitreMuse.MettrePaye
                        Return "Solder le titre"
                    Case ActionTitreMuse.MettreImpaye
                        Return "Noter le titre comme impaye"
                    Case ActionTitreMuse.MajEtatRecouvrement
                        Return "Prendre en compte l'état de recouvrement"
                    Case ActionTitreMuse.RienFaire
                        Return "Pas de mise à jour"
                    Case Else
                        Return "Pas de mise à jour"
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Queries the database on every read; nothing is cached.
        ''' </summary>
        Public ReadOnly Property EstUtilise As Boolean
            Get
                Return TitreMuse.IsUsed(Me)
            End Get
        End Property

#End Region

#Region "Propriétés publiques de ???"

        ''' <summary>
        ''' Restes, Factures, PieceVente and Sepa each run their loader on access, which queries at
        ''' most once until the next row fill.
        ''' </summary>
        Public ReadOnly Property Restes As ResteMuseCollection
            Get
                Me.LoadRelatedRestes()
                Return _Restes
            End Get
        End Property

        Public ReadOnly Property Factures As FacturePaiementMuseCollection
            Get
                Me.LoadRelatedFactures()
                Return _Factures
            End Get
        End Property

        ''' <summary>
        ''' The First* properties describe the first invoice in list order, or return an empty
        ''' string when there is none; each read may trigger the invoice load.
        ''' </summary>
        Public ReadOnly Property FirstFactureDenominationTiers As String
            Get
                If (Not Me.Factures Is Nothing AndAlso Me.Factures.Count() <> 0) Then
                    Return Me.Factures(0).DenominationTiers
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property FirstFactureLibelleTypePrestation As String
            Get
                If (Not Me.Factures Is Nothing AndAlso Me.Factures.Count() <> 0) Then
                    Return Me.Factures(0).LibelleTypePrestation
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property FirstFactureNumeroCheptel As String
            Get
                If (Not Me.Factures Is Nothing AndAlso Me.Factures.Count() <> 0) Then
                    Return Me.Factures(0).NumeroCheptel
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' May stay Nothing after loading; the flag prevents a second query.
        ''' </summary>
        Public ReadOnly Property PieceVente As PieceVente
            Get
                Me.LoadRelatedPieceVente()
                Return _Pve
            End Get
        End Property

        Public ReadOnly Property Sepa As SepaMuse
            Get
                Me.LoadRelatedSepa()
                Return _Sepa
            End Get
        End Property

#End Region

#Region "Chargement des propriétés liées"

        ''' <summary>
        ''' A Nothing result is replaced by an empty collection, so callers can iterate and count
        ''' without checks. Loading raises the KeepDatastate variant of the changed notification,
        ''' unlike the edits in this class.
        ''' </summary>
        Private Sub LoadRelatedRestes()
            If Not _Loaded_Restes Then
                Me.OnPropertyChanging("Restes")
                _Restes = ResteMuseCollection.Load(Me)
                If (_Restes Is Nothing) Then
                    _Restes = ResteMuseCollection.NewInstance()
                End If
                _Loaded_Restes = True
                Me.OnPropertyChangedWithKeepDatastate("Restes")
            End If
        End Sub

        ''' <summary>
        ''' DeleteOnListRemove is turned off on both lists, so removing an invoice from the titre
        ''' only detaches it. The removed-invoices list is created here, fresh on each load; that is
        ''' why FillFromFacture and RetirerFacture read Factures before using it.
        ''' </summary>
        Private Sub LoadRelatedFactures()
            If Not _Loaded_Factures Then
                Me.OnPropertyChanging("Factures")
                _Factures = FacturePaiementMuseCollection.Load(Me)
                If (_Factures Is Nothing) Then
                    _Factures = FacturePaiementMuseCollection.NewInstance()
                End If
                _Factures.DeleteOnListRemove = False

                Dim coll As FacturePaiementMuseCollection = FacturePaiementMuseCollection.NewInstance()
                coll.DeleteOnListRemove = False
                _RemovedFactures = coll

                _Loaded_Factures = True
                Me.OnPropertyChangedWithKeepDatastate("Factures")
            End If
        End Sub

        Private Sub LoadRelatedPieceVente()
            If Not _Loaded_Pve Then
                Me.OnPropertyChanging("PieceVente")
                ' The sale piece is looked up by comptabilite and titre; Nothing is kept when none
                ' exists.
                _Pve = PieceVente.Load(Me.Comptabilite, Me)
                _Loaded_Pve = True
                Me.OnPropertyChangedWithKeepDatastate("PieceVente")
            End If
        End Sub

        Private Sub LoadRelatedSepa()
            If Not _Loaded_Sepa Then
                Me.OnPropertyChanging("Sepa")
                ' SEPA data may also be set by IntegrerSepa, which writes the field directly after
                ' reading Sepa once, so a loaded record is never overwritten by a later load.
                _Sepa = SepaMuse.Load(Me)
                _Loaded_Sepa = True
                Me.OnPropertyChangedWithKeepDatastate("Sepa")
            End If
        End Sub

#End Region

#Region "Modifications propriétés"

        ''' <summary>
        ''' Each setter in this region writes a field only when the value differs, wrapping the
        ''' write in Changing and Changed notifications. RecalculTotaux calls them with every
        ''' freshly computed value, so unchanged results raise nothing.
        ''' </summary>
        Private Sub SetIndicateur(indic As IndicateurSynchroTitreMuse, diffMontantMuse As Decimal)
            If Not Equals(_IndicateurSynchroMuse, indic) Then
                Me.OnPropertyChanging("IndicateurSynchroMuse")
                _IndicateurSynchroMuse = indic
                Me.OnPropertyChanged("IndicateurSynchroMuse")
            End If

            If Not Equals(_DiffMontantMuse, diffMontantMuse) Then
                Me.OnPropertyChanging("DifferenceMontantMuse")
                _DiffMontantMuse = diffMontantMuse
                Me.OnPropertyChanged("DifferenceMontantMuse")
            End If
        End Sub

        Private Sub SetMontants(totHT As Decimal, totTTC As Decimal)
            If Not Equals(_TotalHT, totHT) Then
                Me.OnPropertyChanging("TotalHT")
                _TotalHT = totHT
                Me.OnPropertyChanged("TotalHT")
            End If

            If Not Equals(_TotalTTC, totTTC) Then
                Me.OnPropertyChanging("TotalTtc")
                _TotalTTC = totTTC
                Me.OnPropertyChanged("TotalTtc")
            End If
        End Sub

        Private Sub SetPaiementValideService(paiementValideService As Boolean)
            If (Not Equals(_PaiementValideService, paiementValideService)) Then
                Me.OnPropertyChanging("PaiementValideService")
                _PaiementValideService = paiementValideService
                Me.OnPropertyChanged("PaiementValideService")
            End If
        End Sub

        Private Sub SetRestes(resteImpaye As Decimal, dtDerniereRelance As DateTime, niveauRelance As String)
            If Not Equals(_ResteAPayer, resteImpaye) Then
                Me.OnPropertyChanged("ResteAPayer", "TotalDejaPaye") 'Pas de PCE car le montant de la facture équivalent ne change pas par rapport au titre;
                '-> le reste à payer de la facture est considéré à 0 (zéro) par l'objet FacturePaiementMuse car un rejet est considéré comme aboutissant à un reste à payer de 0,00 €.
                _ResteAPayer = resteImpaye
                Me.OnPropertyChanged("ResteAPayer", "TotalDejaPaye") 'Pas de PCE car ne concerne pas la facture mais le reste à payer du titre vu par les méthodes de synchronisation avec Muse.
            End If

            ' Date and level also change the derived HasRelanceCompta and LibelleNiveauRelance, so
            ' those names are notified with them.
            If Not Equals(_DtDerniereRelance, dtDerniereRelance) Then
                Me.OnPropertyChanging("DateDerniereRelance", "HasRelanceCompta")
                _DtDerniereRelance = dtDerniereRelance
                Me.OnPropertyChanged("DateDerniereRelance", "HasRelanceCompta")
            End If

            If Not Equals(_NiveauRelance, niveauRelance) Then
                Me.OnPropertyChanging("NiveauRelance", "LibelleNiveauRelance")
                _NiveauRelance = niveauRelance
                Me.OnPropertyChanged("NiveauRelance", "LibelleNiveauRelance")
            End If
        End Sub

#End Region

#Region "Méthodes principales"

        ''' <summary>
        ''' Charge les données depuis Muse afin de savoir si le Titre est à jour
        ''' </summary>
        Public Sub LoadFromMuse()
            ' Finds the Muse liquidation by comptabilite, exercice and title number; when none
            ' exists the titre is left untouched. Otherwise the base takes the Muse fields, and
            ' totals are recomputed against the new MontantTtc.
            Dim liq As Liquidation = Liquidation.Load(Me.Comptabilite, Me.Exercice, Me.NumeroTitre)
            If (liq IsNot Nothing) Then
                MyBase.IntegrerTitreMuse(liq)

                ' SEPA data is refreshed only for titres dated within the last two months, the
                ' same span as a 'P' titre's recency: one dated seven weeks ago is refreshed, one
                ' dated ten weeks ago is not.
                If (Me.DateTitre.AddMonths(2) > DateTime.Now) Then
                    IntegrerSepa()
                End If

                Me.RecalculTotaux()
            End If
        End Sub

        ''' <summary>
        ''' An invoice already tied to any titre, or already in this list by id, is refused with a
        ''' warning, not an exception. FillFromFacture then throws if the comptabilite or type
        ''' differs from this titre's.
        ''' </summary>
        Public Sub AjouterFacture(fact As FacturePaiementMuse)
            If (fact Is Nothing) Then
                Throw New ArgumentNullException("fact")
            End If

            If (fact.HasTitre) Then
                UserMessage.MessageWarning("Facture déjà rattachée à un titre", "La facture n°{0} est déjà rattachée au titre MUSE n°'{1}'.".ToFormatInvariant(fact.IdFacture, Me.IdMuseTitre))
                Exit Sub
            End If

            For Each f As Facture In Factures
                If (f.IdFacture = fact.IdFacture) Then
                    UserMessage.MessageWarning("Facture déjà rattachée à ce titre", "La facture n°{0} est déjà rattachée à ce titre MUSE n°'{1}'.".ToFormatInvariant(fact.IdFacture, Me.IdMuseTitre))
                    Exit Sub
                End If
            Next

            Dim compta As Comptabilite

            ' The comptabilite is taken from the invoice's billing request, else its bordereau,
            ' else its organisme.
            If fact.HasDemandeFacturation Then
                compta = fact.DemandeFacturation.Comptabilite
            ElseIf fact.HasBordereau Then
                compta = fact.Bordereau.Comptabilite
            Else
                compta = fact.Organisme.Comptabilite
            End If

            FillFromFacture(compta, fact, True)
            ' If the titre is not yet saved, DependanceUpdateAfterAdding later stamps each changed
            ' invoice with the id obtained on insert.
            fact.SetTitreMuse(Me.IdMuseTitre)
        End Sub

        ''' <summary>
        ''' Refuses with a warning an invoice tied to no titre, or one not found in this list by id.
        ''' If the id appears more than once, the last position found is used.
        ''' </summary>
        Public Sub RetirerFacture(fact As FacturePaiementMuse)
            If (fact Is Nothing) Then
                Throw New ArgumentNullException("fact")
            End If

            If Not fact.HasTitre Then
                UserMessage.MessageWarning("Facture non rattachée à un titre", "La facture n°{0} n'est rattachée à aucun titre MUSE.".ToFormatInvariant(fact.IdFacture))
                Exit Sub
            End If

            Dim pos As Integer = -1
            For i As Integer = 0 To Me.Factures.Count - 1
                If Me.Factures(i).IdFacture = fact.IdFacture Then
                    pos = i
                End If
            Next
            If (pos < 0) Then
                UserMessage.MessageWarning("Facture non rattachée à ce titre", "La facture n°{0} n'est rattachée au titre MUSE n°{1}.".ToFormatInvariant(fact.IdFacture, Me.IdMuseTitre))
                Exit Sub
            End If

            ' Reading Factures first guarantees that _RemovedFactures exists. The invoice is
            ' unlinked with titre id 0 and kept in _RemovedFactures so the unlink is saved with
            ' the titre; totals are then recomputed without it.
            Me.Factures.RemoveAt(pos)
            fact.SetTitreMuse(0)
            _RemovedFactures.Add(fact)

            Me.RecalculTotaux()

            ' Removing the last invoice deletes the titre itself, bypassing the usage test so its
            ' restes and SEPA data go with it.
            If Me.Factures.Count = 0 Then
                Me.Delete(True)
            End If
        End Sub

        ''' <summary>
        ''' Shared by the constructor (bCheck False) and AjouterFacture (bCheck True). Comptabilite
        ''' and type are filled from the first invoice when still empty, so later invoices must
        ''' match them.
        ''' </summary>
        Private Sub FillFromFacture(compta As Comptabilite, fact As FacturePaiementMuse, bCheck As Boolean)
            If (compta Is Nothing) Then
                Throw New ArgumentNullException("compta")
            End If

            If (fact Is Nothing) Then
                Throw New ArgumentNullException("fact")
            End If

            ' Mismatches throw InvalidOperationException, unlike the duplicate cases in
            ' AjouterFacture, which only warn.
            If (bCheck) Then
                If (compta.IdComptabilite <> Me.InternalCodeComptabilite) Then
                    Throw New InvalidOperationException("La facture n°{0} qui doit être ajoutée au titre n°{1} n'est pas compatible avec celui-ci au niveau du <CodeCompatibilite>.".ToFormatInvariant(fact.IdFacture, Me.IdMuseTitre))
                End If

                If (fact.TypeFacture <> Me._TypeFacture) Then
                    Throw New InvalidOperationException("La facture n°{0} qui doit être ajoutée au titre n°{1} n'est pas compatible avec celui-ci au niveau du <TypeFacture>.".ToFormatInvariant(fact.IdFacture, Me.IdMuseTitre))
                End If
            End If

            If (String.IsNullOrEmpty(Me.InternalCodeComptabilite)) Then
                Me.InternalCodeComptabilite = compta.IdComptabilite
            End If

            If (String.IsNullOrEmpty(_TypeFacture)) Then
                _TypeFacture = fact.TypeFacture
            End If

            ' Reading Factures here also creates _RemovedFactures on first load, which the search
            ' below needs.
            Me.Factures.Add(fact)

            Dim pos As Integer = -1
            For i As Integer = 0 To _RemovedFactures.Count - 1
                If _RemovedFactures(i).IdFacture = fact.IdFacture Then
                    pos = i
                End If
            Next
            ' An invoice added back after RetirerFacture is taken out of _RemovedFactures, so its
            ' earlier removal is not saved.
            If (pos >= 0) Then
                _RemovedFactures.RemoveAt(pos)
            End If

            Me.RecalculTotaux()
        End Sub

        ''' <summary>
        ''' Deletes every reste between notifications, then recomputes totals, remaining amount and
        ''' reminder state from whatever restes remain.
        ''' </summary>
        Public Sub NettoyerRestes()
            If Me.Restes IsNot Nothing AndAlso Me.Restes.Count <> 0 Then
                Me.OnPropertyChanging("Restes")
                Me.Restes.DeleteAll()
                Me.OnPropertyChanged("Restes")
            End If

            Me.RecalculTotaux()
        End Sub

        ''' <summary>
        ''' A reste is accepted only when it targets the same Muse title identifier, the titre is no
        ''' longer recent, and the third party's nature and code match. Each mismatch throws
        ''' InvalidOperationException instead of showing a warning.
        ''' </summary>
        Public Sub IntegrerReste(reste As ResteMuse)
            If (reste Is Nothing) Then
                Throw New ArgumentNullException("reste")
            End If

            If (reste.IdentifiantTitre <> MyBase.IdentifiantTitre) Then
                Throw New InvalidOperationException("Le reste n°{0} qui doit être ajoutée au titre n°{1} n'est pas compatible avec celui-ci au niveau de <IdentifiantTitre>.".ToFormatInvariant(reste.IdMuseReste, Me.IdMuseTitre))
            End If

            ' Reading TitreRecent refreshes the stored flag against the current clock before the
            ' test.
            If (Me.TitreRecent) Then
                Throw New InvalidOperationException("Le titre n°{0} est trop récent pour l'intégration de restes.".ToFormatInvariant(Me.IdMuseTitre))
            End If

            If (MyBase.NatureTiers <> reste.MuseNatureTiers) Then
                Throw New InvalidOperationException("Le reste n°{0} qui doit être ajoutée au titre n°{1} n'est pas compatible avec celui-ci au niveau de <MuseNatureTiers>.".ToFormatInvariant(reste.IdMuseReste, Me.IdMuseTitre))
            End If

            If (MyBase.CodeTiers <> reste.MuseCodeTiers) Then
                Throw New InvalidOperationException("Le reste n°{0} qui doit être ajoutée au titre n°{1} n'est pas compatible avec celui-ci au niveau de <MuseCodeTiers>.".ToFormatInvariant(reste.IdMuseReste, Me.IdMuseTitre))
            End If

            ' The accepted reste is stamped with this titre id and added. RecalculTotaux then
            ' makes ResteAPayer the sum of debit minus credit over all restes and takes the latest
            ' reminder from them.
            reste.SetCodeMuseTitre(Me.IdMuseTitre)
            Me.Restes.Add(reste)

            Me.RecalculTotaux()
        End Sub

        ''' <summary>
        ''' Chooses the action from whether Muse restes exist and whether the invoices still owe
        ''' money (the sum of RestePayer). Restes and debt give MajEtatRecouvrement; restes and
        ''' nothing owed give MettrePaye; no restes but debt gives MettreImpaye; neither gives
        ''' RienFaire. For example, invoices owing 0.00 and 12.50 with one reste give 12.50 and so
        ''' MajEtatRecouvrement.
        ''' </summary>
        Public Sub DeterminerAction()
            Dim resteEuros As Decimal = Me.Factures.Sum(Function(f As FacturePaiementMuse) f.RestePayer)

            If (Me.Restes IsNot Nothing AndAlso Me.Restes.Count <> 0) Then
                If (resteEuros > 0D) Then
                    Me._CodeAction = ActionTitreMuse.MajEtatRecouvrement
                Else
                    Me._CodeAction = ActionTitreMuse.MettrePaye
                End If
            Else
                If (resteEuros > 0D) Then
                    Me._CodeAction = ActionTitreMuse.MettreImpaye
                Else
                    Me._CodeAction = ActionTitreMuse.RienFaire
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns True at once for RienFaire, and False only when the paid amount cannot cover the
        ''' known diminutions. In that case no invoice has been changed yet, because the check pass
        ''' runs before any write. Totals are recomputed first so TotalDejaPaye reflects the current
        ''' restes.
        ''' </summary>
        Public Function AppliquerAction() As Boolean
            If (Me.CodeAction = ActionTitreMuse.RienFaire) Then
                Return True
            End If

            Me.RecalculTotaux()

            Select Case (Me.CodeAction)
                Case ActionTitreMuse.MettrePaye
                    Me.OnPropertyChanging("Factures")
                    ' Paid titre: every invoice gets its automatic-debit evaluation and a full
                    ' titre payment record.
                    For Each f As FacturePaiementMuse In Me.Factures
                        f.EvaluerPaiementPrelAuto()
                        f.EnregistrePaiementTitre()
                    Next
                    Me.OnPropertyChanged("Factures")

                Case ActionTitreMuse.MettreImpaye, ActionTitreMuse.MajEtatRecouvrement
                    ' The paid part is first reduced by diminution TTCs. In VB, And binds tighter
                    ' than Or, so an invoice counts when it has diminutions, or when its organisme
                    ' is ATM and the titre holds several invoices.
                    Dim totalRestantADistribuer As Decimal = Me.TotalDejaPaye

                    For Each f As FacturePaiementMuse In Me.Factures
                        If (f.HasDiminutions Or f.Organisme.EstAtm And Me.HasMultipleFactures) Then
                            totalRestantADistribuer -= f.Diminution.Ttc
                        End If

                        ' The check runs after each invoice, so the method stops as soon as the
                        ' running amount drops below zero.
                        If (totalRestantADistribuer < 0) Then
                            UserMessage.MessageCritical("Titre incohérent ignoré du traitement", "Le montant partiellement payé du titre {0} est incohérent avec les diminutions connues. Ce titre n'a par conséquent pas été traité.".ToFormatInvariant(MyBase.IdentifiantTitre))
                            Return False
                        End If
                    Next

                    Me.OnPropertyChanging("Factures")

                    ' The second pass skips ATM invoices of multi-invoice titres. Each other
                    ' invoice gets its automatic-debit evaluation and an incident dated now, then
                    ' takes what remains, in list order.
                    For Each f As FacturePaiementMuse In Me.Factures
                        If (Not (f.Organisme.EstAtm And Me.HasMultipleFactures)) Then
                            ' Once nothing is left to distribute, an existing titre payment on the
                            ' invoice is removed.
                            If (totalRestantADistribuer = 0 And f.HasPaiementTitre) Then
                                f.OterPaiementTitre()
                            End If

                            f.EvaluerPaiementPrelAuto()
                            f.EnregistreIncidentPaiement(DateTime.Now)

                            ' A remainder below the invoice TTC becomes a partial payment;
                            ' otherwise the invoice is paid in full. Example: 150.00 paid,
                            ' invoices of 100.00 and 80.00 without diminutions. The first is paid
                            ' in full; if its TotalPaye then reads 100.00, 50.00 remains and
                            ' becomes a partial payment on the second.
                            If (totalRestantADistribuer > 0D) Then
                                If (totalRestantADistribuer < f.Total.Ttc) Then
                                    f.EnregistrePaiementTitre(totalRestantADistribuer)
                                    totalRestantADistribuer = 0D
                                Else
                                    f.EnregistrePaiementTitre()
                                    totalRestantADistribuer -= f.TotalPaye
                                End If
                            End If
                        End If
                    Next
                    Me.OnPropertyChanged("Factures")

                Case ActionTitreMuse.RienFaire
            End Select

            Return True
        End Function

        ''' <summary>
        ''' Rebuilds the titre from its invoices and restes. Without invoices, totals and remainder
        ''' become zero, reminder date and level become empty, and the service-payment flag becomes
        ''' False; the indicator is still set by the comparison at the end.
        ''' </summary>
        Public Sub RecalculTotaux()
            Dim paiementValideService As Boolean
            Dim totHT As Decimal = 0D
            Dim totTTC As Decimal = totHT
            Dim totCharge As Decimal = totHT
            Dim restEuro As Decimal = totHT
            ' A Nothing DateTime is MinValue, so an unchanged dtMaxRelance clears the stored
            ' reminder date.
            Dim dtMaxRelance As DateTime = Nothing
            Dim niveauRelance As String = String.Empty

            If (Not Me.Factures Is Nothing AndAlso Me.Factures.Count <> 0) Then
                ' HT and TTC add up invoice totals. Diminution TTCs are summed separately and
                ' added to TTC after the loop.
                For Each fact As Facture In Me.Factures
                    totHT += fact.Total.HT
                    totTTC += fact.Total.Ttc

                    If (fact.HasDiminutions) Then
                        For Each dimin As Diminution In fact.Diminutions
                            totCharge += dimin.Total.Ttc
                        Next
                    End If

                    ' Any adjustment left on an invoice by an earlier pass is reset to zero as the
                    ' invoice is visited, so the gap below is computed afresh.
                    If (fact.AjustementSuiteTitre <> 0D) Then
                        fact.SetAjustementTitreMuse(0D, False, True)
                    End If

                Next

                totTTC += totCharge

                If (Me.ComporteDonneesMuse) Then
                    ' When Muse data exists, the gap between the Muse amount and the computed TTC
                    ' is pushed into invoice adjustments.
                    Dim ajustementTitreSuiteMuse As Decimal = Me.MontantTtc - totTTC

                    If (ajustementTitreSuiteMuse <> 0D) Then
                        Dim resteAjustement As Decimal = ajustementTitreSuiteMuse

                        ' A single invoice takes the whole gap. Otherwise the gap is shared only
                        ' among invoices whose organisme is not ATM; with none of them, nothing is
                        ' adjusted.
                        If (Me.Factures.Count = 1) Then
                            Me.Factures(0).SetAjustementTitreMuse(resteAjustement, True, True)
                        Else

                            Dim facturesNonATM As IEnumerable(Of FacturePaiementMuse) = Me.Factures.Where(Function(f) Not f.Organisme.EstAtm)
                            If (facturesNonATM.Any()) Then
                                ' Each non-ATM invoice first gets the gap divided by their count,
                                ' cut (not rounded) to whole cents. Example: a gap of 0.10 over
                                ' three invoices gives 0.0333, truncated to 0.03 each, leaving
                                ' 0.01.
                                Dim ajustementStandard As Decimal = Decimal.Truncate(Math.Abs(resteAjustement / facturesNonATM.Count()) * 100D) / 100D
                                For Each fact As FacturePaiementMuse In facturesNonATM
                                    fact.SetAjustementTitreMuse(ajustementStandard, True, True)
                                    resteAjustement -= ajustementStandard
                                Next

                                ' Leftover cents are handed out one at a time from the first
                                ' invoice on, in the sign of the gap; in the example above the
                                ' first invoice ends at 0.04.
                                If (resteAjustement <> 0D) Then
                                    Dim centimeAAjouter As Decimal

                                    If (ajustementTitreSuiteMuse < 0D) Then
                                        centimeAAjouter = -0.01D
                                    Else
                                        centimeAAjouter = 0.01D
                                    End If

                                    ' Exit Do leaves both loops as soon as the leftover reaches
                                    ' zero, so later invoices keep the standard share.
                                    Do While resteAjustement <> 0D
                                        For Each fact As FacturePaiementMuse In facturesNonATM
                                            fact.SetAjustementTitreMuse(fact.AjustementSuiteTitre + centimeAAjouter, True, False)

                                            resteAjustement -= centimeAAjouter

                                            If (resteAjustement = 0D) Then
                                                Exit Do
                                            End If
                                        Next
                                    Loop

                                    ' Invoices are recomputed once after the cent loop, whose
                                    ' calls pass False as the third argument where the other calls
                                    ' pass True.
                                    For Each fact As FacturePaiementMuse In facturesNonATM
                                        fact.RecalculTotaux()
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If

                ' Counts this titre's payments of origin 'SERV' in the database; any such payment
                ' sets the service-payment flag.
                paiementValideService = GetCountPaiements(Me, "SERV") > 0

                ' Or evaluates both sides, so TitreRecent is read, and may refresh its stored
                ' flag, even when there are no restes. Without restes, or for a recent titre, the
                ' remainder is not taken from restes; an older titre without restes owes 0.
                If Me.Restes.Count = 0 Or Me.TitreRecent Then
                    restEuro = If(Me.TitreRecent, If(paiementValideService, 0D, Me.MontantTtc), 0D) 'Cas d'une réimpulsion, le titre est alors temporairement remis à l'état 'NON SOLDE' sachant qu'il est sans reste et à moins d'un reste > 1mois avec une récente participation du service';
                '-> Pour les titres récents concernés, la réimpulsion vaudra crédit interimaire => le montant TTC représente le temporaire reste à l'heure actuelle...
                Else
                    ' Otherwise the remainder is debit minus credit over all restes: 120 − 20 and
                    ' 30 − 0 give 130.
                    For Each re As ResteMuse In Me.Restes
                        restEuro += (re.MuseMontantDebit - re.MuseMontantCredit)

                        If (re.MuseDateDerniereRelance <> Nothing) Then
                            ' Reminder date and level come from the reste with the latest
                            ' non-empty reminder date; on equal dates the first one seen is kept.
                            If (dtMaxRelance = Nothing OrElse re.MuseDateDerniereRelance > dtMaxRelance) Then
                                dtMaxRelance = re.MuseDateDerniereRelance
                                niveauRelance = re.MuseNiveauRelance.ToNumberString()
                            End If
                        End If
                    Next
                End If
            End If

            Me.SetMontants(totHT, totTTC)
            Me.SetRestes(restEuro, dtMaxRelance, niveauRelance)
            Me.SetPaiementValideService(paiementValideService)

            ' No Muse data gives NonSynchronise; otherwise MontantTtc is compared with the new
            ' TotalTtc. 100.00 against 99.98 gives SynchroOk with 0.02 kept; 100.00 against 99.90
            ' gives TotalNonIdentique with 0.10.
            If (Me.ComporteDonneesMuse) Then
                If (Me.MontantTtc = Me.TotalTtc) Then
                    Me.SetIndicateur(IndicateurSynchroTitreMuse.SynchroOk, 0D)
                Else
                    Dim diffMontantMuse As Decimal = Me.MontantTtc - Me.TotalTtc
                    If (Math.Abs(diffMontantMuse) <= TitreMuse.DifferenceMontantMuseAcceptable) Then
                        Me.SetIndicateur(IndicateurSynchroTitreMuse.SynchroOk, diffMontantMuse)
                    Else
                        Me.SetIndicateur(IndicateurSynchroTitreMuse.TotalNonIdentique, diffMontantMuse)
                    End If
                End If
            Else
                Me.SetIndicateur(IndicateurSynchroTitreMuse.NonSynchronise, 0D)
            End If
        End Sub

        ''' <summary>
        ''' Only 'P' titres whose exercice is after 2013 get SEPA data, built on the existing record
        ''' or on a new one.
        ''' </summary>
        Private Sub IntegrerSepa()
            If (Me.TypeFacture = "P" AndAlso Not (Me.Exercice <= 2013)) Then
                Dim sepaTitre As SepaMuse = If(Me.Sepa, New SepaMuse(Me))

                If (Me.PieceVente IsNot Nothing AndAlso Me.PieceVente.Rib IsNot Nothing) Then
                    Dim ribPrel As RibMuse

                    ' Pieces dated before a fixed cutoff get their RIB through
                    ' RibMuse.LoadForInitSepa, with the piece's IBAN and the code 'PR'; later
                    ' pieces use their own RIB directly.
                    If (Me.PieceVente.DatePiece < New Date(2014, 4, 13)) Then
                        ribPrel = RibMuse.LoadForInitSepa(Me.PieceVente, Me.PieceVente.Rib.NumeroIban, "PR")
                    Else
                        ribPrel = Me.PieceVente.Rib
                    End If

                    ' With a RIB, its IBAN, BIC, bank name, mandate reference and RIB number are
                    ' copied; without one, the record is dropped and the method falls through to
                    ' deletion.
                    If (ribPrel IsNot Nothing) Then
                        sepaTitre.Iban = ribPrel.NumeroIban
                        sepaTitre.Bic = ribPrel.NumeroBic
                        sepaTitre.NomBanque = ribPrel.LibelleBanque
                        sepaTitre.ReferenceUniqueMandat = ribPrel.NumeroMandatSepa
                        sepaTitre.NumeroRibMuse = ribPrel.NumeroRib
                    Else
                        sepaTitre = Nothing
                    End If
                Else
                    sepaTitre = Nothing
                End If

                ' The built record replaces _Sepa and is saved later with the titre, through the
                ' dependency updates.
                If (sepaTitre IsNot Nothing) Then
                    Me.OnPropertyChanging("Sepa")
                    _Sepa = sepaTitre
                    Me.OnPropertyChanged("Sepa")

                    Exit Sub
                End If
            End If

            ' In every other case (wrong type or exercice, no piece, no RIB), an existing SEPA
            ' record is deleted and saved at once, unlike the path above, which waits for the
            ' titre's save.
            If (Me.Sepa IsNot Nothing) Then
                Me.Sepa.Delete()
                Me.Sepa.SaveToDatabase()
            End If
        End Sub

        ''' <summary>
        ''' Forces the indicator back to NonSynchronise without touching the stored difference; the
        ''' next RecalculTotaux sets both again.
        ''' </summary>
        Public Sub ReinitSynchroMuse()
            Me.OnPropertyChanging("IndicateurSynchroMuse", "EstSynchoniseMuse")
            _IndicateurSynchroMuse = IndicateurSynchroTitreMuse.NonSynchronise
            Me.OnPropertyChanged("IndicateurSynchroMuse", "EstSynchoniseMuse")
        End Sub

        ''' <summary>
        ''' Copies a reste's third-party nature and code into the inherited liquidation fields;
        ''' IntegrerReste compares restes against these same fields.
        ''' </summary>
        Public Sub MajTiersFromReste(re As BaseResteMuse)
            If (re Is Nothing) Then
                Throw New ArgumentNullException("re")
            End If

            MyBase.UpdateTiers(re.MuseNatureTiers, re.MuseCodeTiers)
        End Sub

#End Region

#Region "Méthodes statiques publiques en lecture seule"

        ''' <summary>
        ''' Convenience overload that reads type and date from the titre.
        ''' </summary>
        Public Shared Function CheckIfTitreRecent(ti As TitreMuse) As Boolean
            If (ti Is Nothing) Then
                Throw New ArgumentNullException("ti")
            End If

            Return TitreMuse.CheckIfTitreRecent(ti.TypeFacture, ti.DateTitre)
        End Function

        ''' <summary>
        ''' Recent means dated no earlier than one month ago for type 'F', or two months ago for
        ''' 'P', measured from the current clock including time of day. A 'P' titre dated six weeks
        ''' ago is recent and an 'F' one is not. Any other type falls through and returns False, the
        ''' Boolean default.
        ''' </summary>
        Public Shared Function CheckIfTitreRecent(typeFact As String, dtTitre As DateTime) As Boolean
            If (typeFact = "F") Then
                Return dtTitre >= DateTime.Now.AddMonths(-_NB_MOIS_FACTURE_RECENTE)
            ElseIf (typeFact = "P") Then
                Return dtTitre >= DateTime.Now.AddMonths(-_NB_MOIS_PRELEVEMENT_RECENT)
            End If
        End Function

#End Region

#Region "READ"

        ''' <summary>
        ''' A single row by primary key, shared by Load(Integer) and ReloadDataRow; a missing titre
        ''' gives Nothing.
        ''' </summary>
        Private Shared Function ReadData(idMuseTitre As Integer) As DataRow
            Return InterServicesDataWorker.NewInstance().GetDataRow( _
                CommandType.StoredProcedure, _
                "dbo.sp_get_FAC_MUSE_TITRE_Id", _
                New SqlParameter("@IdMuseTitre", idMuseTitre))
        End Function

        ''' <summary>
        ''' Ids of zero or less return Nothing without querying the database.
        ''' </summary>
        Public Shared Function Load(idMuseTitre As Integer) As TitreMuse
            If (idMuseTitre <= 0) Then
                Return Nothing
            End If

            Dim dRow As DataRow = ReadData(idMuseTitre)
            Return If((dRow Is Nothing), Nothing, New TitreMuse(dRow, 1))
        End Function

        ''' <summary>
        ''' Lookup by comptabilite, four-digit exercice and title number, the same key OnValidating
        ''' checks for duplicates; Nothing when no row matches.
        ''' </summary>
        Public Shared Function Load(compta As Comptabilite, anneeTitre As Annee, numTitre As Integer) As TitreMuse
            If (compta Is Nothing) Then
                Throw New ArgumentNullException("compta")
            End If

            If (anneeTitre Is Nothing) Then
                Throw New ArgumentNullException("anneeTitre")
            End If

            Dim drow As DataRow = InterServicesDataWorker.NewInstance().GetDataRow( _
                CommandType.StoredProcedure, _
                "dbo.sp_get_FAC_MUSE_TITRE_NumTitre", _
                New SqlParameter("@CdComptabilite", compta.IdComptabilite), _
                New SqlParameter("@Exercice", anneeTitre.Notation4Chiffres), _
                New SqlParameter("@NumTitre", numTitre))

            If (drow IsNot Nothing) Then
                Return New TitreMuse(drow, 1)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Finds the titre a reste belongs to through its Muse title identifier, keyed by mandate
        ''' number; a reste without an identifier gives Nothing, not an exception.
        ''' </summary>
        Public Shared Function Load(re As BaseResteMuse) As TitreMuse
            If (re Is Nothing) Then
                Throw New ArgumentNullException("re")
            End If

            Dim idTitre As IdentifiantTitreMuse = re.IdentifiantTitre
            If (idTitre Is Nothing) Then
                Return Nothing
            End If

            Dim drow As DataRow = InterServicesDataWorker.NewInstance().GetDataRow( _
                CommandType.StoredProcedure, _
                "dbo.sp_get_FAC_MUSE_TITRE_MuseReste", _
                New SqlParameter("@CdComptabilite", idTitre.Comptabilite.IdComptabilite), _
                New SqlParameter("@COETAB", idTitre.CodeEtablissement), _
                New SqlParameter("@COCOMP", idTitre.CodeComptabiliteMuse), _
                New SqlParameter("@TYLIQU", idTitre.TypeLiquidation), _
                New SqlParameter("@EXERCI", idTitre.Exercice.AnneeNumber), _
                New SqlParameter("@NUMAND", idTitre.NumeroMandat))

            If (drow IsNot Nothing) Then
                Return New TitreMuse(drow, 1)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Lookup by the Muse liquidation key, which uses journal and liquidation number where the
        ''' reste lookup uses the mandate number.
        ''' </summary>
        Public Shared Function Load(idTitre As IdentifiantTitreMuse) As TitreMuse
            If (idTitre Is Nothing) Then
                Throw New ArgumentNullException("idTitre")
            End If

            Dim drow As DataRow = InterServicesDataWorker.NewInstance().GetDataRow( _
                CommandType.StoredProcedure, _
                "dbo.sp_get_FAC_MUSE_TITRE_MusePk", _
                New SqlParameter("@CdComptabilite", idTitre.Comptabilite.IdComptabilite), _
                New SqlParameter("@COETAB", idTitre.CodeEtablissement), _
                New SqlParameter("@COCOMP", idTitre.CodeComptabiliteMuse), _
                New SqlParameter("@TYLIQU", idTitre.TypeLiquidation), _
                New SqlParameter("@EXERCI", idTitre.Exercice.AnneeNumber), _
                New SqlParameter("@JOLIQU", idTitre.JournalLiquidation), _
                New SqlParameter("@NULIQU", idTitre.NumeroLiquidation))

            If (drow IsNot Nothing) Then
                Return New TitreMuse(drow, 1)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' True when the usage procedure returns a count above zero for this titre's id.
        ''' </summary>
        Public Shared Function IsUsed(titre As TitreMuse) As Boolean
            If (titre Is Nothing) Then
                Throw New ArgumentNullException("titre")
            End If

            Return CType(InterServicesDataWorker.NewInstance().ExecuteScalar( _
                CommandType.StoredProcedure, _
                "dbo.sp_getused_FAC_MUSE_TITRE", _
                New SqlParameter("@CdMuseTitre", titre.IdMuseTitre)), Integer) > 0
        End Function

        ''' <summary>
        ''' Overload that takes the code from a Comptabilite after null checks.
        ''' </summary>
        Public Shared Function NumTitreExists(compta As Comptabilite, exercice As Annee, numTitre As Integer, idMuseTitre As Integer) As Boolean
            If (compta Is Nothing) Then
                Throw New ArgumentNullException("compta")
            End If

            If (exercice Is Nothing) Then
                Throw New ArgumentNullException("exercice")
            End If

            Return TitreMuse.NumTitreExists(compta.IdComptabilite, exercice, numTitre, idMuseTitre)
        End Function

        ''' <summary>
        ''' Sends comptabilite code, four-digit exercice, number and the caller's titre id; a count
        ''' above zero is reported as an existing number.
        ''' </summary>
        Public Shared Function NumTitreExists(cdComptabilite As String, exercice As Annee, numTitre As Integer, idMuseTitre As Integer) As Boolean
            If (exercice Is Nothing) Then
                Throw New ArgumentNullException("exercice")
            End If

            Return CType(InterServicesDataWorker.NewInstance().ExecuteScalar( _
                CommandType.StoredProcedure, _
                "dbo.sp_getexists_FAC_MUSE_TITRE", _
                New SqlParameter("@CdComptabilite", cdComptabilite), _
                New SqlParameter("@Exercice", exercice.Notation4Chiffres), _
                New SqlParameter("@NumTitre", numTitre), _
                New SqlParameter("@IdMuseTitre", idMuseTitre)), Integer) > 0
        End Function

        ''' <summary>
        ''' Counts the titre's payments of one origin; RecalculTotaux uses 'SERV'.
        ''' </summary>
        Public Shared Function GetCountPaiements(titre As TitreMuse, originePaiement As String) As Integer
            If (titre Is Nothing) Then
                Throw New ArgumentNullException("titre")
            End If

            Return GetCountPaiements(titre.IdMuseTitre, originePaiement)
        End Function

        Public Shared Function GetCountPaiements(idMuseTitre As Integer, originePaiement As String) As Integer
            Return CType(InterServicesDataWorker.NewInstance().ExecuteScalar( _
                CommandType.StoredProcedure, _
                "dbo.sp_getCount_FAC_MUSE_TITRE_Paiements", _
                New SqlParameter("@IdMuseTitre", idMuseTitre), _
                New SqlParameter("@OriginePaiement", originePaiement)), Integer)
        End Function


#End Region

    End Class

End Namespace
