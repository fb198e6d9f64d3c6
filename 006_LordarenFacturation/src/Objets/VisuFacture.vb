' Provides a read-only summary of one invoice and a collection of such summaries, both filled from
' database rows returned by stored procedures. A VisuFacture comes from the shared Load overloads
' or from ReloadDataRow, and FillEntityFromDataRow copies each column into a private field,
' replacing nulls with zero, DateTime.MinValue or an empty string. Related objects such as the
' invoice, order, contribution, service and tiers are fetched again on every property read. The
' linked Bellemex orders are the exception: they are loaded once and remembered through a flag.
' VisuFactureCollection builds an account-state dictionary from its items on demand, and a busy
' flag stops that calculation from re-entering itself. Each class writes its fields in a fixed
' order that its matching deserialize method must read back identically.
Option Explicit On
Option Strict On

Imports System.Data
Imports Microsoft.Data.SqlClient

Imports GallaTor.Extensions

Imports Lordaren.Core.Objets

Imports Lordaren.InterServices.Objets
Imports Lordaren.Bellemex.Objets

Namespace Objets

    ''' <summary>Classe permettant de gérer les données d'une vue synthétique des factures (sur multi-organisme).</summary>
    <Serializable()>
    Public Class VisuFacture : Inherits BaseLordarenDataEntity
        Implements GallaTor.Objets.Core.ICopyable(Of VisuFacture)

#Region "Constructors"

        ''' <summary>
        ''' Passes the invoice authorisation rule and the source row to the base entity. The
        ''' constructor is protected, so the code shown creates instances only through the shared
        ''' Load methods, always with row position 1.
        ''' </summary>
        Protected Sub New(dRow As DataRow, rowPosition As Integer)
            MyBase.New(RegleAutorisationEntite.Factures, dRow, rowPosition)
        End Sub

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Deserialization constructor used by standard .NET serialization; all restoring is left
        ''' to the base entity.
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Adds nothing to info beyond what the base writes; this class's own fields travel through
        ''' InternalSerializeOwnedData.
        ''' </summary>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            '
            MyBase.GetObjectData(info, context)
            '' Aucune propriété de la classe n'est spécifique, donc rien à sérialiser
        End Sub

        ''' <summary>
        ''' Writes the base entity's data first and then every private field in a fixed order.
        ''' InternalDeserializeOwnedData must read the same fields in the same order with matching
        ''' types. A new field must be added at the same position in both methods, or every value
        ''' after it is read from the wrong place.
        ''' </summary>
        Protected Overloads Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            '
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            '
            ' 2009-11-25: Intègre la sérialisation de l'entité de base
            '
            Call MyBase.InternalSerializeOwnedData(writer, context)
            '
            With writer
                .WriteOptimized(_DtCreation)
                .WriteOptimized(_DtValeur)
                .WriteOptimized(_CdCommande)
                .WriteOptimized(_CdComplementCotisation)
                ' IdentifiantTiers, Annee, StatutFacture and the order collection are reference
                ' types, so they go through WriteObject and are cast back after ReadObject on the
                ' reading side.
                .WriteObject(_NumeroTiers)
                .WriteOptimized(_TypeFacture)
                .WriteOptimized(_NumOrdre)
                .WriteObject(_Annee)
                .WriteOptimized(_CdPrestation)
                .WriteOptimized(_Statut)
                .WriteOptimized(_TotalTtc)
                .WriteOptimized(_TotalPaye)
                .WriteOptimized(_ResteAPayer)
                .WriteOptimized(_CdDemandeFact)
                .WriteOptimized(_DtMiseEnFact)
                .WriteOptimized(_DtLimitePaiement)
                .Write(_Annule)
                .WriteOptimized(_AnneeMoisCL)
                .WriteOptimized(_NumTitre)
                .WriteOptimized(_DtTitre)
                .WriteObject(_StatutFact)
                ' Writing the loaded flag together with the collection means a copy that already
                ' fetched its Bellemex orders keeps them. If the flag is False, the copy queries
                ' the database on first access instead.
                .Write(_Loaded_CommandesBellemex)
                .WriteObject(_CommandesBellemex)
            End With
        End Sub

        ''' <summary>
        ''' Mirrors InternalSerializeOwnedData step for step, and each reader method matches the
        ''' writer's type. For example, _NumOrdre is an Int16 and is read with ReadOptimizedInt16,
        ''' while the Boolean fields written with Write are read with ReadBoolean.
        ''' </summary>
        Protected Overloads Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            '
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            '
            ' 2009-11-25: Intègre la sérialisation de l'entité de base
            '
            Call MyBase.InternalDeserializeOwnedData(reader, context)
            '
            With reader
                _DtCreation = .ReadOptimizedDateTime()
                _DtValeur = .ReadOptimizedDateTime()
                _CdCommande = .ReadOptimizedInt32()
                _CdComplementCotisation = .ReadOptimizedInt32()
                _NumeroTiers = CType(.ReadObject(), IdentifiantTiers)
                _TypeFacture = .ReadOptimizedString()
                _NumOrdre = .ReadOptimizedInt16()
                _Annee = CType(.ReadObject(), GallaTor.Objets.References.Annee)
                _CdPrestation = .ReadOptimizedInt32()
                _Statut = .ReadOptimizedString()
                _TotalTtc = .ReadOptimizedDecimal()
                _TotalPaye = .ReadOptimizedDecimal()
                _ResteAPayer = .ReadOptimizedDecimal()
                _CdDemandeFact = .ReadOptimizedInt32()
                _DtMiseEnFact = .ReadOptimizedDateTime()
                _DtLimitePaiement = .ReadOptimizedDateTime()
                _Annule = .ReadBoolean()
                _AnneeMoisCL = .ReadOptimizedString()
                _NumTitre = .ReadOptimizedInt32()
                _DtTitre = .ReadOptimizedDateTime()
                _StatutFact = CType(.ReadObject(), StatutFacture)
                _Loaded_CommandesBellemex = .ReadBoolean()
                _CommandesBellemex = CType(.ReadObject(), CommandeBellemexCollection)
            End With
        End Sub

#End Region

#Region "Implémentation interface ICopyable(Of VisuFacture)"

        ''' <summary>
        ''' Returns a typed copy by casting the result of the base CopyCore. Shadows hides the base
        ''' Copy, so calls through a VisuFacture reference get this typed version.
        ''' </summary>
        Public Shadows Function Copy() As VisuFacture Implements GallaTor.Objets.Core.ICopyable(Of VisuFacture).Copy
            Return CType(MyBase.CopyCore(), VisuFacture)
        End Function

#End Region

#Region "Initialisation données"

        ''' <summary>
        ''' Re-reads the row through the same stored procedure that Load uses, keyed on the current
        ''' IdFacture.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Return VisuFacture.ReadData(IdFacture)
            End Get
        End Property

        ''' <summary>
        ''' Maps one view row into the fields. Columns tested with IsNull fall back to 0,
        ''' DateTime.MinValue or String.Empty. Columns cast without a null test, such as DtCreation,
        ''' TypeTiers, NumOrdre, the three totals and Annule, throw InvalidCastException if they
        ''' contain DBNull.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As System.Data.DataRow, rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")
            '
            Dim typeTiersCpt As TypeTiersEnum
            '
            MyBase.SetObjectDatabasePrimaryKeyValue(CType(dRow.Item("IdFacture"), Int32))
            '
            _DtCreation = CType(dRow.Item("DtCreation"), DateTime)
            _DtValeur = CType(dRow.Item("DtValeur"), DateTime)
            ' A missing order or contribution code becomes 0, and HasCommande and HasCotisation
            ' treat any code that is not above 0 as absent.
            _CdCommande = If(dRow.IsNull("CdCommande"), 0, CType(dRow.Item("CdCommande"), Int32))
            _CdComplementCotisation = If(dRow.IsNull("CdComplCotisation"), 0, CType(dRow.Item("CdComplCotisation"), Int32))
            ' The TypeTiers column is cast straight to TypeTiersEnum, and the result decides how
            ' the tiers identifier is built.
            typeTiersCpt = CType(dRow.Item("TypeTiers"), TypeTiersEnum)
            ' The holder number is added to the identifier, after trimming, only for Cheptel tiers
            ' whose NumDetenteur column is not null; every other row gets an identifier built from
            ' number and type alone.
            If typeTiersCpt = TypeTiersEnum.Cheptel And Not dRow.IsNull("NumDetenteur") Then
                _NumeroTiers = New IdentifiantTiers(dRow.Item("NumeroTiers").ToString(), typeTiersCpt, dRow.Item("NumDetenteur").ToString().Trim())
            Else
                _NumeroTiers = New IdentifiantTiers(dRow.Item("NumeroTiers").ToString(), typeTiersCpt)
            End If
            ' Sets the organisme code on the base entity; the Organisme and CodeOrganisme
            ' properties below both read back from the base.
            MyBase.CodeOrganisme = dRow.Item("CdOrganisme").ToString()
            _TypeFacture = dRow.Item("TypeFacture").ToString()
            _NumOrdre = CType(dRow.Item("NumOrdre"), Short)
            ' The year column is converted to text before it is parsed into an Annee.
            _Annee = New GallaTor.Objets.References.Annee(dRow.Item("Annee").ToString())
            _CdPrestation = CType(dRow.Item("CdPrestation"), Int32)
            _Statut = dRow.Item("Statut").ToString()
            _TotalTtc = CType(dRow.Item("TotalTTC"), Decimal)
            _TotalPaye = CType(dRow.Item("TotalPaye"), Decimal)
            _ResteAPayer = CType(dRow.Item("ResteAPayer"), Decimal)
            ' A value of 0 here makes HasDemandeFacturation return False.
            _CdDemandeFact = If(dRow.IsNull("CdDemandeFact"), 0, CType(dRow.Item("CdDemandeFact"), Int32))
            ' DateTime.MinValue stands for no date here and for the titre date; LibelleDateTitre
            ' tests for it explicitly.
            _DtMiseEnFact = If(dRow.IsNull("DtMiseEnFact"), DateTime.MinValue, CType(dRow.Item("DtMiseEnFact"), DateTime))
            _DtLimitePaiement = If(dRow.IsNull("DtLimitePaiement"), DateTime.MinValue, CType(dRow.Item("DtLimitePaiement"), DateTime))
            _Annule = CType(dRow.Item("Annule"), Boolean)
            ' MoisCL is trimmed because LibelleAnneeMoisCL reads fixed character positions from
            ' it.
            _AnneeMoisCL = If(dRow.IsNull("MoisCL"), String.Empty, dRow.Item("MoisCL").ToString().Trim())
            _NumTitre = If(dRow.IsNull("NumTitre"), 0, CType(dRow.Item("NumTitre"), Int32))
            ' The titre fields are the last inputs EstHorsLimite needs, so the status object is
            ' built right after this step. Building it reaches HasCommandesBellemex and can
            ' therefore query the linked orders during the fill. The loaded flag is then set back
            ' to False, so those orders are fetched again on the next access.
            _DtTitre = If(dRow.IsNull("DtTitre"), DateTime.MinValue, CType(dRow.Item("DtTitre"), DateTime))
            '
            _StatutFact = New StatutFacture(_Statut, Me.EstHorsLimite)
            '
            _Loaded_CommandesBellemex = False
        End Sub

#End Region

#Region "Champs privés"

        Dim _DtCreation As DateTime
        Dim _DtValeur As DateTime
        Dim _CdCommande As Int32
        Dim _CdComplementCotisation As Int32
        Dim _NumeroTiers As IdentifiantTiers
        Dim _TypeFacture As String
        ''' <summary>
        ''' Invoice sequence number; 0 means no number, and both sequence-number labels then show
        ''' "N/A".
        ''' </summary>
        Dim _NumOrdre As Int16
        Dim _Annee As GallaTor.Objets.References.Annee
        Dim _CdPrestation As Int32
        ''' <summary>
        ''' Raw status code kept as read; StatutFacture interprets it together with the overdue
        ''' rule.
        ''' </summary>
        Dim _Statut As String
        Dim _TotalTtc As Decimal
        Dim _TotalPaye As Decimal
        Dim _ResteAPayer As Decimal
        Dim _CdDemandeFact As Int32
        Dim _DtMiseEnFact As DateTime
        Dim _DtLimitePaiement As DateTime
        Dim _Annule As Boolean
        ''' <summary>
        ''' The first four characters are read as a year and the next two as a month code; an empty
        ''' value means no month.
        ''' </summary>
        Dim _AnneeMoisCL As String
        Dim _NumTitre As Int32
        Dim _DtTitre As DateTime
        '
        Dim _StatutFact As StatutFacture
        '
        Dim _Loaded_CommandesBellemex As Boolean
        ''' <summary>
        ''' Stays Nothing until LoadRelatedCommandesBellemex runs, and remains Nothing after loading
        ''' when IdFacture is 0.
        ''' </summary>
        Dim _CommandesBellemex As CommandeBellemexCollection

#End Region

#Region "Propriétés publiques"

        ''' <summary>
        ''' Uses the primary key, formatted as an invariant-culture number, as the business
        ''' identity.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return Me.IdFacture.ToNumberInvariantString()
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "VisuFacture"
            End Get
        End Property
        '
        Public ReadOnly Property IdFacture() As Int32
            Get
                ' The key is set as an Int32 in FillEntityFromDataRow and is cast back here.
                Return CType(Me.DatabasePrimaryKeyValue, Int32)
            End Get
        End Property

        Public ReadOnly Property DateCreation() As DateTime
            Get
                ' The time part is dropped, so callers get midnight of the creation day.
                Return _DtCreation.Date
            End Get
        End Property

        Public ReadOnly Property DateValeur() As DateTime
            Get
                Return _DtValeur.Date
            End Get
        End Property

        Public ReadOnly Property CodeCommande() As Int32
            Get
                Return _CdCommande
            End Get
        End Property

        Public ReadOnly Property CodeComplementCotisation() As Int32
            Get
                Return _CdComplementCotisation
            End Get
        End Property

        Public ReadOnly Property NumeroTiers() As IdentifiantTiers
            Get
                Return _NumeroTiers
            End Get
        End Property

        Public ReadOnly Property NumeroTiersComplet() As String
            Get
                Return _NumeroTiers.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Overloads re-exposes the base organisme as a read-only public property of this type.
        ''' </summary>
        Public Overloads ReadOnly Property Organisme() As Organisme
            Get
                Return MyBase.Organisme
            End Get
        End Property

        Public Overloads ReadOnly Property CodeOrganisme() As String
            Get
                Return MyBase.CodeOrganisme
            End Get
        End Property

        Public ReadOnly Property TypeFacture() As String
            Get
                Return _TypeFacture
            End Get
        End Property
        Public ReadOnly Property LibelleTypeFacture() As String
            Get
                ' An empty type returns an empty string without a lookup; otherwise a new
                ' dictionary instance is obtained on each read and indexed by the type code.
                Return If(Not String.IsNullOrEmpty(_TypeFacture), DictionarySpecialized.TypeFactureDictionary.NewInstance().Item(_TypeFacture).LibRef, String.Empty)
            End Get
        End Property


        Public ReadOnly Property NumeroOrdre() As Short
            Get
                Return _NumOrdre
            End Get
        End Property

        Public ReadOnly Property LibelleNumeroOrdre() As String
            Get
                ' Returns "N/A" for sequence number 0; any other number is formatted with
                ' ToNumberFixedString(4).
                Return If(_NumOrdre = 0, "N/A", _NumOrdre.ToNumberFixedString(4))
            End Get
        End Property

        Public ReadOnly Property LibelleNumeroOrdreComplet() As String
            Get
                ' Returns "N/A" when the number is 0 or when the organisme or the year is missing.
                ' Otherwise it joins the four-digit number, a hyphen, the organisme's accounting
                ' code and the two-digit year.
                Return If(_NumOrdre = 0 Or Me.Organisme Is Nothing Or _Annee Is Nothing, "N/A", _NumOrdre.ToNumberFixedString(4) & "-" & Me.Organisme.CodeComptabilite & Me._Annee.Notation2Chiffres)
            End Get
        End Property

        Public ReadOnly Property CodeAnnee() As String
            Get
                Return _Annee.Notation2Chiffres
            End Get
        End Property

        Public ReadOnly Property Annee() As GallaTor.Objets.References.Annee
            Get
                Return _Annee
            End Get
        End Property

        Public ReadOnly Property LibelleAnnee() As String
            Get
                Return If(_Annee IsNot Nothing, _Annee.Notation4Chiffres, String.Empty)
            End Get
        End Property

        Public ReadOnly Property CodePrestation() As Int32
            Get
                Return _CdPrestation
            End Get
        End Property

        Public ReadOnly Property TypePrestation() As String
            Get
                ' Prestation performs a lookup on every read, so the result is held in a local
                ' variable and looked up only once.
                Dim prest As Prestation = Me.Prestation
                Return If(prest IsNot Nothing, prest.CodePrestation, String.Empty)
            End Get
        End Property

        Public ReadOnly Property LibelleTypePrestation() As String
            Get
                Dim prest As Prestation = Me.Prestation
                ' Organisme "ATMRU" gets its service label prefixed, so a label "X" becomes "ATM -
                ' X"; other organismes show the label unchanged.
                Return If(prest IsNot Nothing, If(Me.CodeOrganisme <> "ATMRU", prest.LibellePrestation, "ATM - {0}".ToFormatInvariant(prest.LibellePrestation)), String.Empty)
            End Get
        End Property

        Public ReadOnly Property CodeCategoriePrestation() As String
            Get
                Dim prest As Prestation = Me.Prestation
                Return If(prest IsNot Nothing, prest.CodeCategorie, String.Empty)
            End Get
        End Property

        Public ReadOnly Property Statut() As String
            Get
                Return _Statut
            End Get
        End Property

        Public ReadOnly Property Etat() As EtatFacture
            Get
                ' Falls back to NonDefini when no status object exists, for example after
                ' deserializing an instance whose status was never set.
                Return If(_StatutFact Is Nothing, EtatFacture.NonDefini, _StatutFact.Etat)
            End Get
        End Property

        Public ReadOnly Property LibelleStatutCourt() As String
            Get
                Return If(_StatutFact Is Nothing, String.Empty, _StatutFact.LibelleStatutCourt)
            End Get
        End Property

        Public ReadOnly Property LibelleStatutLong() As String
            Get
                Return If(_StatutFact Is Nothing, String.Empty, _StatutFact.LibelleStatutLong)
            End Get
        End Property

        ''' <summary>
        ''' When the status object is missing, the invoice is reported as not unpaid.
        ''' </summary>
        Public ReadOnly Property EstImpaye() As Boolean
            Get
                Return If(_StatutFact Is Nothing, False, _StatutFact.EstImpaye)
            End Get
        End Property

        Public ReadOnly Property TotalTtc() As Decimal
            Get
                Return _TotalTtc
            End Get
        End Property

        ''' <summary>
        ''' The label is a formatted currency string, and the attribute marks it for numeric rather
        ''' than text ordering; the two totals below carry the same attribute.
        ''' </summary>
        <GallaTor.Objets.Core.SortTypeAttribute(GallaTor.Objets.Core.SortType.Numeric)>
        Public ReadOnly Property LibelleTotalTtc() As String
            Get
                Return _TotalTtc.ToCurrencyString(2)
            End Get
        End Property

        Public ReadOnly Property TotalPaye() As Decimal
            Get
                Return _TotalPaye
            End Get
        End Property

        <GallaTor.Objets.Core.SortTypeAttribute(GallaTor.Objets.Core.SortType.Numeric)>
        Public ReadOnly Property LibelleTotalPaye() As String
            Get
                Return _TotalPaye.ToCurrencyString(2)
            End Get
        End Property

        Public ReadOnly Property ResteAPayer() As Decimal
            Get
                Return _ResteAPayer
            End Get
        End Property

        <GallaTor.Objets.Core.SortTypeAttribute(GallaTor.Objets.Core.SortType.Numeric)>
        Public ReadOnly Property LibelleResteAPayer() As String
            Get
                Return _ResteAPayer.ToCurrencyString(2)
            End Get
        End Property

        Public ReadOnly Property CodeDemandeFacturation() As Int32
            Get
                Return _CdDemandeFact
            End Get
        End Property

        Public ReadOnly Property DateMiseFacturation() As DateTime
            Get
                Return _DtMiseEnFact
            End Get
        End Property

        Public ReadOnly Property HasDemandeFacturation() As Boolean
            Get
                ' Only a positive code counts as a billing request, because a null column was
                ' stored as 0.
                Return (_CdDemandeFact > 0)
            End Get
        End Property

        Public ReadOnly Property DateLimitePaiement() As DateTime
            Get
                Return _DtLimitePaiement
            End Get
        End Property

        Public ReadOnly Property EstHorsLimite As Boolean
            Get
                ' This is not cached. Every read evaluates the rule again, and through
                ' HasCommandesBellemex it can trigger a database query for the linked orders.
                Return Facture.EvaluerHorsLimite(Me.Organisme, _TypeFacture, Me.DateLimitePaiement, Me.HasCommandesBellemex, Me.HasTitre, Me.DateTitre)
            End Get
        End Property

        Public ReadOnly Property Annule() As Boolean
            Get
                Return _Annule
            End Get
        End Property

        Public ReadOnly Property AnneeMoisCL() As String
            Get
                Return _AnneeMoisCL
            End Get
        End Property
        ''' <summary>Retourne le libellé complet du moisCL (libellé du mois, suivi de l'année)</summary>
        Public ReadOnly Property LibelleAnneeMoisCL() As String
            Get
                ' A value shorter than six characters would make Substring throw
                ' ArgumentOutOfRangeException, so only the empty case is handled before slicing.
                If String.IsNullOrEmpty(_AnneeMoisCL) Then Return String.Empty
                '
                Dim annee As New GallaTor.Objets.References.Annee(_AnneeMoisCL.Substring(0, 4))
                Dim cdMois As String = _AnneeMoisCL.Substring(4, 2)
                ' A month code missing from the dictionary yields an empty string rather than a
                ' partial label.
                Dim mois As DictionarySpecialized.MoisCLDictionary = DictionarySpecialized.MoisCLDictionary.NewInstance(TypePeriodeFacturation.ToutesPeriodes)
                '
                Return If(mois.ContainsKey(cdMois), "{0} {1}".ToFormatInvariant(mois.Item(cdMois).LibRef, annee.Notation4Chiffres), String.Empty)
            End Get
        End Property

        Public ReadOnly Property DateTitre() As DateTime
            Get
                Return _DtTitre
            End Get
        End Property
        <GallaTor.Objets.Core.SortTypeAttribute(GallaTor.Objets.Core.SortType.Date)>
        Public ReadOnly Property LibelleDateTitre() As String
            Get
                ' DateTime.MinValue, the fill default for a missing titre date, shows as an empty
                ' label.
                Return If(_DtTitre = Date.MinValue, String.Empty, _DtTitre.ToShortDateString())
            End Get
        End Property

        Public ReadOnly Property HasTitre() As Boolean
            Get
                Return (_NumTitre > 0)
            End Get
        End Property

        Public ReadOnly Property NumeroTitre() As Int32
            Get
                Return _NumTitre
            End Get
        End Property

        Public ReadOnly Property LibelleNumeroTitre() As String
            Get
                ' Returns an empty label when there is no titre, otherwise the number formatted
                ' with ToNumberFixedString(7).
                Return If(Not Me.HasTitre(), String.Empty, Me.NumeroTitre().ToNumberFixedString(7))
            End Get
        End Property

        ''' <summary>Retourne la référence de tiers sans tenir compte du numéro de porteur ou autre identifiant (pouvant être présent dans le NumeroTiers de la facture).</summary>
        Public ReadOnly Property Tiers() As Tiers
            Get
                ' Returns Nothing for a missing or invalid identifier. For Cheptel tiers, it first
                ' loads the tiers with the full identifier as of the value date. If nothing is
                ' found, or the loaded holder number differs, it loads again with the full
                ' identifier and no date. If that also returns Nothing, it loads by number and
                ' type only. Other tiers types always load by number and type, dropping any holder
                ' number.
                If _NumeroTiers Is Nothing Then
                    Return Nothing
                ElseIf Not _NumeroTiers.IsValid Then
                    Return Nothing
                ElseIf _NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
                    Dim ti As Tiers = Lordaren.InterServices.Objets.Tiers.LoadTiers(_NumeroTiers, _DtValeur)
                    Dim tiOrigin As Tiers = If(ti Is Nothing OrElse ti.NumeroTiers.NumeroDetenteur <> _NumeroTiers.NumeroDetenteur, Lordaren.InterServices.Objets.Tiers.LoadTiers(New IdentifiantTiers(_NumeroTiers.Numero, _NumeroTiers.TypeTiers, _NumeroTiers.NumeroDetenteur)), ti)
                    Return If(tiOrigin Is Nothing, Lordaren.InterServices.Objets.Tiers.LoadTiers(New IdentifiantTiers(_NumeroTiers.Numero, _NumeroTiers.TypeTiers)), tiOrigin)
                Else
                    Return Lordaren.InterServices.Objets.Tiers.LoadTiers(New IdentifiantTiers(_NumeroTiers.Numero, _NumeroTiers.TypeTiers))
                End If
            End Get
        End Property

        ''' <summary>
        ''' Loads the full invoice from the database on every read; nothing is cached.
        ''' </summary>
        Public ReadOnly Property Facture() As Facture
            Get
                Return Facture.Load(Me.IdFacture)
            End Get
        End Property

        Public ReadOnly Property Commande() As Commande
            Get
                ' Queries only when a positive order code exists; otherwise returns Nothing
                ' without a database call.
                Return If(Not Me.HasCommande, Nothing, Commande.Load(_CdCommande))
            End Get
        End Property

        Public ReadOnly Property HasCommande() As Boolean
            Get
                Return (_CdCommande > 0)
            End Get
        End Property

        Public ReadOnly Property ComplementCotisation() As Cotisation
            Get
                Return If(Not Me.HasCotisation, Nothing, Cotisation.Load(_CdComplementCotisation))
            End Get
        End Property

        Public ReadOnly Property HasCotisation() As Boolean
            Get
                Return (_CdComplementCotisation > 0)
            End Get
        End Property

        Public ReadOnly Property Prestation() As Prestation
            Get
                ' Code 0, the fill default, returns Nothing without a lookup.
                Return If(_CdPrestation > 0, Prestation.GetPrestation(_CdPrestation), Nothing)
            End Get
        End Property

        Public ReadOnly Property IsIpg() As Boolean
            Get
                ' Reads Prestation twice, which performs two lookups when a service exists.
                Return If(Me.Prestation Is Nothing, False, Me.Prestation.IsIpg)
            End Get
        End Property

        Public ReadOnly Property CommandesBellemex() As CommandeBellemexCollection
            Get
                ' Loads the orders on first access; later reads reuse the stored collection until
                ' the flag is cleared.
                Call Me.LoadRelatedCommandesBellemex()
                Return _CommandesBellemex
            End Get
        End Property

        Public ReadOnly Property HasCommandesBellemex() As Boolean
            Get
                Me.LoadRelatedCommandesBellemex()
                ' Reports False both when the collection is Nothing and when it is empty.
                Return _CommandesBellemex IsNot Nothing AndAlso _CommandesBellemex.Count > 0
            End Get
        End Property

        Public ReadOnly Property ModeleBon() As IBonPublipostage
            Get
                ' An order takes precedence over a contribution. Each read of Commande or
                ' ComplementCotisation loads the object again. TryCast returns Nothing when the
                ' model does not implement IBonPublipostage.
                If Me.Commande IsNot Nothing Then Return TryCast(Me.Commande.ModeleBonCommande, IBonPublipostage)
                If Me.ComplementCotisation IsNot Nothing Then Return TryCast(Me.ComplementCotisation.ModeleBonCotisation, IBonPublipostage)
                '
                Return Nothing
            End Get
        End Property

#End Region

#Region "CommandesBellemex links"

        ''' <summary>
        ''' An IdFacture of 0 marks the orders as loaded, leaves them Nothing and makes no query.
        ''' Otherwise the load is bracketed by changing and changed notifications for both order
        ''' properties. The flag is set only after LoadFacture returns, so a load that throws is
        ''' retried on the next access.
        ''' </summary>
        Private Sub LoadRelatedCommandesBellemex()
            If Not _Loaded_CommandesBellemex Then
                If Me.IdFacture = 0 Then
                    _Loaded_CommandesBellemex = True
                    _CommandesBellemex = Nothing
                Else
                    MyBase.OnPropertyChanging("CommandesBellemex", "HasCommandesBellemex")
                    _CommandesBellemex = CommandeBellemexCollection.LoadFacture(Me.IdFacture)
                    _Loaded_CommandesBellemex = True
                    MyBase.OnPropertyChanged("CommandesBellemex", "HasCommandesBellemex")
                End If
            End If
        End Sub

#End Region

#Region "Partie shared"

        ''' <summary>
        ''' Fetches the single view row for one invoice id; Load and ReloadDataRow both go through
        ''' this.
        ''' </summary>
        Protected Overloads Shared Function ReadData(idFacture As Integer) As System.Data.DataRow
            Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow(System.Data.CommandType.StoredProcedure, "dbo.sp_get_V_FAC_VISU_FACTURE", _
                                         New SqlParameter("@IdFacture", idFacture))
        End Function

        Public Shared Function Load(idFacture As Integer) As VisuFacture
            ' Ids of 0 or below return Nothing without touching the database.
            If idFacture <= 0 Then
                Return Nothing
            Else
                Dim dRow As DataRow = VisuFacture.ReadData(idFacture)
                Return If(dRow Is Nothing, Nothing, New VisuFacture(dRow, 1))
            End If
        End Function

        ''' <summary>Charge l'entité Facture identifiée par le numéro de pièce, l'année et le code organisme donnés</summary>
        Public Shared Function Load(numFact As Int16, cdAnnee As String, orga As Organisme) As VisuFacture
            '
            If cdAnnee Is Nothing Then Throw New ArgumentNullException("cdAnnee")
            ' Both the year code and the organisme are required. A negative number returns
            ' Nothing, but a number of 0 still queries. This differs from the id-based Load, which
            ' rejects 0.
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            '
            If numFact < 0 Then
                Return Nothing
            Else
                Dim dRow As DataRow = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow(System.Data.CommandType.StoredProcedure, "dbo.sp_get_V_FAC_VISU_FACTURE_NumAnneeOrganisme", _
                                         New SqlParameter("@NumOrdre", numFact), _
                                         New SqlParameter("@Annee", cdAnnee), _
                                         New SqlParameter("@CdOrganisme", orga.IdOrganisme))
                ' A missing row gives Nothing rather than an exception.
                Return If(dRow Is Nothing, Nothing, New VisuFacture(dRow, 1))
            End If
        End Function

#End Region


    End Class

    ''' <summary>Gestion d'une collection de factures de la table VisuFacture.</summary>
    <Serializable()>
    Public NotInheritable Class VisuFactureCollection : Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of VisuFacture)

        ''' <summary>
        ''' Private, so the shared NewInstance methods are the only way to create an instance.
        ''' </summary>
        Private Sub New()
        End Sub

#Region "Serialization"

        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes the three statistics flags and the dictionary after the base data, in the order
        ''' InternalDeserializeOwnedData reads them back.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            Call MyBase.InternalSerializeOwnedData(writer, context)
            '
            With writer
                .Write(_ForceLoadStatistiques)
                .Write(_Loaded_Statistiques)
                .Write(_CalculStatistiquesEnCours)
                .WriteObject(_EtatCompte)
            End With
        End Sub

        ''' <summary>
        ''' After restoring the fields, RefreshTotaux rebuilds the dictionary from the deserialized
        ''' items, so the restored _EtatCompte is replaced. The rebuild is skipped only if the busy
        ''' flag was saved as True.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            Call MyBase.InternalDeserializeOwnedData(reader, context)
            '
            With reader
                _ForceLoadStatistiques = .ReadBoolean
                _Loaded_Statistiques = .ReadBoolean
                _CalculStatistiquesEnCours = .ReadBoolean
                _EtatCompte = CType(.ReadObject(), EtatCompteEleveurDictionary)
            End With
            '
            Call Me.RefreshTotaux()
        End Sub

#End Region

#Region "Fill"

        ''' <summary>
        ''' Plain fills never force totals; EtatCompte is then computed on its first read.
        ''' </summary>
        Public Overrides Sub Fill(bClearCollectionBefore As Boolean, dTable As System.Data.DataTable)
            _ForceLoadStatistiques = False
            MyBase.Fill(bClearCollectionBefore, dTable)
        End Sub

        ''' <summary>
        ''' Holds the force flag for the duration of the base fill. When totals are requested, it
        ''' recomputes them right after filling. It always clears the flag before returning.
        ''' </summary>
        Public Overloads Sub Fill(bClearCollectionBefore As Boolean, dTable As System.Data.DataTable, bForceLoadTotaux As Boolean)
            _ForceLoadStatistiques = bForceLoadTotaux
            MyBase.Fill(bClearCollectionBefore, dTable)
            If bForceLoadTotaux Then
                Call RefreshTotaux()
            End If
            _ForceLoadStatistiques = False
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Marks a fill that asked for totals; it is True only inside the overload that forces
        ''' them.
        ''' </summary>
        Private _ForceLoadStatistiques As Boolean
        ''' <summary>
        ''' Tells whether _EtatCompte reflects the current items; clearing it makes the next
        ''' EtatCompte read rebuild the dictionary.
        ''' </summary>
        Private _Loaded_Statistiques As Boolean
        ''' <summary>
        ''' Set while the dictionary is being built, so calls that re-enter during the build do
        ''' nothing.
        ''' </summary>
        Private _CalculStatistiquesEnCours As Boolean
        '
        Private _EtatCompte As EtatCompteEleveurDictionary

        Public ReadOnly Property EtatCompte() As EtatCompteEleveurDictionary
            Get
                ' Builds the account state on demand the first time it is read after a reset.
                Call LoadRelatedStatistiques()
                Return _EtatCompte
            End Get
        End Property

        ''' <summary>
        ''' While a calculation is running, this does nothing. Otherwise it clears the loaded flag
        ''' and rebuilds immediately, so totals always reflect the current items afterwards.
        ''' </summary>
        Public Sub RefreshTotaux()
            If Me._CalculStatistiquesEnCours = False Then
                _Loaded_Statistiques = False
                Me.LoadRelatedStatistiques()
            End If
        End Sub

        ''' <summary>
        ''' Builds EtatCompteEleveurDictionary from all current items. ListChanged events are locked
        ''' during the build using the token returned by the base, and the same token unlocks them.
        ''' The busy flag is raised first, so handlers of the property notifications cannot start a
        ''' second calculation.
        ''' </summary>
        Private Sub LoadRelatedStatistiques()
            If _Loaded_Statistiques = False AndAlso _CalculStatistiquesEnCours = False Then
                _CalculStatistiquesEnCours = True
                Dim lockGuid As Guid = MyBase.LockListChangedEvent()
                MyBase.OnPropertyChanging("EtatCompte")
                _EtatCompte = New EtatCompteEleveurDictionary(MyBase.Items())
                MyBase.OnPropertyChanged("EtatCompte")
                MyBase.UnlockListChangedEvent(lockGuid)
                _CalculStatistiquesEnCours = False
                _Loaded_Statistiques = True
            End If
        End Sub

        ''' <summary>
        ''' Loads each item's full invoice with one database call per item, optionally recalculates
        ''' its totals, and returns them in item order.
        ''' </summary>
        Public Function ToFactures(recalcul As Boolean) As FactureCollection
            Dim fc As FactureCollection = FactureCollection.NewInstance()
            For Each vf As VisuFacture In MyBase.Items
                Dim fact As Facture = vf.Facture
                If recalcul Then fact.RecalculTotaux()
                fc.Add(fact)
            Next
            Return fc
        End Function

#End Region

#Region "Shared Methods"

        Public Shared Function NewInstance() As VisuFactureCollection
            Return New VisuFactureCollection()
        End Function

        ''' <summary>
        ''' Fills the new collection from an in-memory sequence and computes its totals immediately.
        ''' </summary>
        Public Shared Function NewInstance(queryResult As IEnumerable(Of VisuFacture)) As VisuFactureCollection
            Dim result As VisuFactureCollection = NewInstance()
            Call result.InitializeCollection(queryResult)
            Call result.RefreshTotaux()
            Return result
        End Function

        ''' <summary>
        ''' Every tiers-based Load overload funnels into LoadTiers; the overloads taking a Tiers
        ''' reject Nothing before reading its identifier.
        ''' </summary>
        Public Shared Function Load(ti As Tiers) As VisuFactureCollection
            If ti Is Nothing Then Throw New ArgumentNullException("ti")
            '
            Return VisuFactureCollection.LoadTiers(ti.NumeroTiers, Nothing)
        End Function

        Public Shared Function Load(ti As Tiers, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As VisuFactureCollection
            If ti Is Nothing Then Throw New ArgumentNullException("ti")
            '
            Return VisuFactureCollection.LoadTiers(ti.NumeroTiers, handler)
        End Function

        Public Shared Function Load(numeroTiers As IdentifiantTiers) As VisuFactureCollection
            Return VisuFactureCollection.LoadTiers(numeroTiers, Nothing)
        End Function

        Public Shared Function Load(numeroTiers As IdentifiantTiers, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As VisuFactureCollection
            Return VisuFactureCollection.LoadTiers(numeroTiers, handler)
        End Function

        ''' <summary>
        ''' Only the tiers type and number are sent to the procedure, so any holder number in the
        ''' identifier does not narrow the results. The handler is connected before the query and
        ''' disconnected after the fill, so it receives processing events for the whole load.
        ''' </summary>
        Private Shared Function LoadTiers(numeroTiers As IdentifiantTiers, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As VisuFactureCollection
            If numeroTiers Is Nothing Then Throw New ArgumentNullException("numeroTiers")
            '
            Dim dAccessProvider As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
            Dim result As VisuFactureCollection = VisuFactureCollection.NewInstance()
            VisuFactureCollection.ConnectDataProcessingEvents(result, dAccessProvider, handler)
            '
            Dim dTable As DataTable = dAccessProvider.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_V_FAC_VISU_FACTURE_Tiers", _
                                         New SqlParameter("@TypeTiers", numeroTiers.TypeTiers), _
                                         New SqlParameter("@NumeroTiers", numeroTiers.Numero))
            ' A missing table makes the method return Nothing instead of an empty collection;
            ' callers must test for Nothing.
            If dTable Is Nothing Then
                result = Nothing
            Else
                ' Clears the new collection first and uses the plain Fill, so totals are left to
                ' be computed on first access.
                result.Fill(True, dTable)
            End If
            '
            VisuFactureCollection.DisconnectDataProcessingEvents(result, dAccessProvider, handler)
            '
            Return result
        End Function

#End Region


    End Class

End Namespace
