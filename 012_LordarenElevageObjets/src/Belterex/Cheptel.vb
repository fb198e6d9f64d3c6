' Represents one herd as a tiers read from the Belterex tables, and fetches its site address,
' holder, dairy unit, periods, attachments, subscriptions and statistics on first use. An instance
' comes from one of the shared Load overloads, each of which calls a stored procedure and keeps
' only rows whose TypeTiers is 1. FillEntityFromDataRow then resets every cached relation, so the
' next access queries again. Relations are read through the read-only properties and reused by
' other members: DetenteurActuel feeds Mail and the billing address, UniteLaitiereActive feeds
' SecteurCL and the CL agent name, and EntitesRattachees and PeriodesProduction feed the species
' filters. The custom serializer writes the country and then every flag and value pair in one
' fixed order, which the deserializer must read back identically.
Imports Microsoft.Data.SqlClient
Imports Lordaren.Elevage.Objets.Belterex.Statistiques
Imports Lordaren.Belterex.Data
Imports GallaTor
Imports GallaTor.Extensions

Namespace Belterex
''' <summary>
''' Holding tiers backed by the Belterex data. Each related value is loaded on first use, kept with a
''' loaded flag so that a result of Nothing is not queried again, and cleared on every refill from a
''' data row.
''' </summary>
<Serializable()> _
Public Class Cheptel
    Inherits Lordaren.InterServices.Objets.Tiers
    Implements GallaTor.Objets.Core.ICopyable(Of Cheptel)

    ''' <summary>Country code of the French herds.</summary>
    Public Const CodePays_FR As String = "FR"

    ''' <summary>
    ''' Country of the current holder. FillEntityFromDataRow sets it to "FR" on every refill, and it
    ''' is passed with NumeroDetenteurActuel to each Detenteur.Load call and used in
    ''' NumeroDetenteurActuelComplet.
    ''' </summary>
    Private _PaysDetenteurActuel As String
    ''' <summary>
    ''' Each _Loaded_ flag pairs with the field just after it. The two are always reset together in
    ''' FillEntityFromDataRow and written and read together as one pair by the serializer.
    ''' </summary>
    Private _Loaded_AdresseSite As Boolean
    Private _AdresseSite As AdresseSite
    Private _Loaded_EtatStockN98 As Boolean
    Private _EtatStockN98 As Statistiques.EtatStockN98
    Private _Loaded_EditionsBelterex As Boolean
    Private _EditionsBelterex As HistoBelterexEditCollection
    Private _Loaded_EntiteRattachement As Boolean
    Private _EntiteRattachement As RatachementEntiteCollection
    Private _Loaded_PeriodesPrd As Boolean
    Private _PeriodesPrd As PeriodeProductionCollection
    Private _Loaded_CheptActivite As Boolean
    Private _CheptActivite As PeriodeActiviteCheptelCollection
    Private _Loaded_IndicatifsOC As Boolean
    Private _IndicatifsOC As IndicatifOvinCaprinCollection
    Private _Loaded_AboNotifElectronique As Boolean
    Private _AboNotifElectronique As AboNotifElecCollection
    Private _Loaded_UniteLaitiere As Boolean
    Private _UniteLaitiere As UniteLaitiere
    Private _Loaded_StatsTypeNotif As Boolean
    Private _StatsTypeNotif As Statistiques.StatTypeNotifCollection
    Private _Loaded_ContratsCL As Boolean
    Private _ContratsCL As ContratPeseeCLCollection
    Private _Loaded_TaureauxPotentiels As Boolean
    Private _TaureauxPotentiels As Statistiques.TaureauPotentielCollection
    Private _Loaded_EffectifBovinsPresents As Boolean
    Private _EffectifBovinsPresents As EffectifBovinPresent
    Private _Loaded_MaxDtSortieBovin As Boolean
    ''' <summary>
    ''' Being a Date, this holds Date.MinValue, the value of Nothing for Date, when no exit date was
    ''' found. Only the flag tells that result apart from "not queried yet".
    ''' </summary>
    Private _MaxDtSortieBovin As Date
    Private _Loaded_StockN98Disponible As Boolean
    Private _StockN98Disponible As BoucleNaissBovinCollection
    Private _Loaded_CheptConduite As Boolean
    Private _CheptConduite As PeriodeConduiteCheptelCollection
    Private _Loaded_DetenteurActuel As Boolean
    Private _DetenteurActuel As Detenteur

#Region " Interface ICopyable "
    ''' <summary>
    ''' Créer une copie de l'objet
    ''' </summary>
    ''' <returns>Copie de l'objet</returns>
    ''' <remarks></remarks>
    Public Shadows Function Copy() As Cheptel Implements GallaTor.Objets.Core.ICopyable(Of Cheptel).Copy
        ' The DirectCast throws InvalidCastException if CopyCore returns an object of another type
        ' than Cheptel.
        Return DirectCast(MyBase.CopyCore(), Cheptel)
    End Function
#End Region
    '-------------
    '--- CTOR
    '-------------
    Protected Sub New(ByVal chept As IdentifiantCheptel)
        ' A null identifier is rejected before any state changes, because NumeroCheptel and every
        ' loader are derived from the number stored next.
        If chept Is Nothing Then Throw New ArgumentNullException("chept")
        ' The number is stored before the reload, since ReloadDataRow answers with
        ' ReadData(NumeroCheptel), which is built from that number.
        MyBase.SetNumeroTiers(chept)
        Me.SetPersistentDataLoaded()
        MyBase.Reload()
    End Sub
    Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        ' Used by every Load overload, with row position 1 and a row whose TypeTiers was already
        ' checked to be 1.
        MyBase.New(dRow, rowPosition)
    End Sub
    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        ' Only the base reads from info here; this class's own fields are read back in
        ' InternalDeserializeOwnedData.
        MyBase.New(info, context)

    End Sub
    ''' <summary>
    ''' Sérialiser les données privées de la classe
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="context"></param>
    ''' <remarks></remarks>
    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        ' Adds nothing of this class to info; only the base data is written.
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' INTERNE : Sérialisation des données de l'instance
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <param name="context"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
        ' Fails fast on a missing writer, before the base writes anything to the stream.
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' Base data goes first, matching the reader, which also calls its base before reading
        ' these fields.
        MyBase.InternalSerializeOwnedData(writer, context)

        ' From here on, the order of writes is a contract with InternalDeserializeOwnedData. Each
        ' flag is written just before its value. Inserting, dropping or reordering one pair here
        ' without the same change there shifts every later read onto the wrong value.
        writer.WriteOptimized(_PaysDetenteurActuel)

        ' Flags travel with their values, so a restored instance still knows which relations were
        ' already queried, including those that came back Nothing, and does not query them again.
        writer.Write(_Loaded_AdresseSite)
        writer.WriteObject(_AdresseSite)

        writer.Write(_Loaded_EtatStockN98)
        writer.WriteObject(_EtatStockN98)

        writer.Write(_Loaded_EditionsBelterex)
        writer.WriteObject(_EditionsBelterex)

        writer.Write(_Loaded_EntiteRattachement)
        writer.WriteObject(_EntiteRattachement)

        writer.Write(_Loaded_PeriodesPrd)
        writer.WriteObject(_PeriodesPrd)

        writer.Write(_Loaded_CheptActivite)
        writer.WriteObject(_CheptActivite)

        writer.Write(_Loaded_IndicatifsOC)
        writer.WriteObject(_IndicatifsOC)

        writer.Write(_Loaded_AboNotifElectronique)
        writer.WriteObject(_AboNotifElectronique)

        writer.Write(_Loaded_UniteLaitiere)
        writer.WriteObject(_UniteLaitiere)

        writer.Write(_Loaded_StatsTypeNotif)
        writer.WriteObject(_StatsTypeNotif)

        writer.Write(_Loaded_ContratsCL)
        writer.WriteObject(_ContratsCL)

        writer.Write(_Loaded_TaureauxPotentiels)
        writer.WriteObject(_TaureauxPotentiels)

        writer.Write(_Loaded_EffectifBovinsPresents)
        writer.WriteObject(_EffectifBovinsPresents)

        writer.Write(_Loaded_MaxDtSortieBovin)
        ' The date is written with WriteOptimized and must be read with ReadOptimizedDateTime; all
        ' the reference values use WriteObject.
        writer.WriteOptimized(_MaxDtSortieBovin)

        writer.Write(_Loaded_StockN98Disponible)
        writer.WriteObject(_StockN98Disponible)

        writer.Write(_Loaded_CheptConduite)
        writer.WriteObject(_CheptConduite)

        writer.Write(_Loaded_DetenteurActuel)
        ' Last pair in the stream; a new cached field must be added at the same position here and
        ' in the matching read.
        writer.WriteObject(_DetenteurActuel)
    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
        ' Same null guard as the writer, before the base consumes the stream.
        If reader Is Nothing Then
            Throw New ArgumentNullException("reader")
        End If

        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader
            ' The first read after the base data; ReadOptimizedString matches WriteOptimized for
            ' the country string.
            _PaysDetenteurActuel = .ReadOptimizedString()

            _Loaded_AdresseSite = .ReadBoolean()
            ' Each DirectCast needs the object found at this position to be of the declared type
            ' or Nothing, so an order that no longer matches the writer makes these casts throw.
            _AdresseSite = DirectCast(.ReadObject(), AdresseSite)

            _Loaded_EtatStockN98 = .ReadBoolean()
            _EtatStockN98 = DirectCast(.ReadObject(), Statistiques.EtatStockN98)

            _Loaded_EditionsBelterex = .ReadBoolean()
            _EditionsBelterex = DirectCast(.ReadObject(), HistoBelterexEditCollection)

            _Loaded_EntiteRattachement = .ReadBoolean()
            _EntiteRattachement = DirectCast(.ReadObject(), RatachementEntiteCollection)

            _Loaded_PeriodesPrd = .ReadBoolean()
            _PeriodesPrd = DirectCast(.ReadObject(), PeriodeProductionCollection)

            _Loaded_CheptActivite = .ReadBoolean()
            _CheptActivite = DirectCast(.ReadObject(), PeriodeActiviteCheptelCollection)

            _Loaded_IndicatifsOC = .ReadBoolean()
            _IndicatifsOC = DirectCast(.ReadObject(), IndicatifOvinCaprinCollection)

            _Loaded_AboNotifElectronique = .ReadBoolean()
            _AboNotifElectronique = DirectCast(.ReadObject(), AboNotifElecCollection)

            _Loaded_UniteLaitiere = .ReadBoolean()
            _UniteLaitiere = DirectCast(.ReadObject(), UniteLaitiere)

            _Loaded_StatsTypeNotif = .ReadBoolean()
            _StatsTypeNotif = DirectCast(.ReadObject(), Statistiques.StatTypeNotifCollection)

            _Loaded_ContratsCL = .ReadBoolean()
            _ContratsCL = DirectCast(.ReadObject(), ContratPeseeCLCollection)

            _Loaded_TaureauxPotentiels = .ReadBoolean()
            _TaureauxPotentiels = DirectCast(.ReadObject(), Statistiques.TaureauPotentielCollection)

            _Loaded_EffectifBovinsPresents = .ReadBoolean()
            _EffectifBovinsPresents = DirectCast(.ReadObject(), EffectifBovinPresent)

            _Loaded_MaxDtSortieBovin = .ReadBoolean()
            ' ReadOptimizedDateTime matches the WriteOptimized call used for this date.
            _MaxDtSortieBovin = .ReadOptimizedDateTime()

            _Loaded_StockN98Disponible = .ReadBoolean()
            _StockN98Disponible = DirectCast(.ReadObject(), BoucleNaissBovinCollection)

            _Loaded_CheptConduite = .ReadBoolean()
            _CheptConduite = DirectCast(.ReadObject(), PeriodeConduiteCheptelCollection)

            _Loaded_DetenteurActuel = .ReadBoolean()
            _DetenteurActuel = DirectCast(.ReadObject(), Detenteur)
        End With
    End Sub
#Region "Override Entité"

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            ' Fixed business-entity name returned for every herd instance.
            Return "Cheptel"
        End Get
    End Property

#End Region
#Region " Méthodes d'accès aux données "
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        ' The base fills the tiers fields first. The resets that follow then discard everything
        ' cached for the previous row, so a refilled instance never mixes relations from two herds
        ' or holders.
        MyBase.FillEntityFromDataRow(dRow, rowPosition)
        'Cheptel
        _PaysDetenteurActuel = "FR"
        'Sites et stocks
        _Loaded_AdresseSite = False
        _AdresseSite = Nothing
        _Loaded_EtatStockN98 = False
        _EtatStockN98 = Nothing

        'Chargement & Evénements
        _Loaded_EditionsBelterex = False
        _EditionsBelterex = Nothing
        _Loaded_EntiteRattachement = False
        _EntiteRattachement = Nothing
        _Loaded_PeriodesPrd = False
        _PeriodesPrd = Nothing
        _Loaded_CheptActivite = False
        _CheptActivite = Nothing
        _Loaded_IndicatifsOC = False
        _IndicatifsOC = Nothing
        _Loaded_AboNotifElectronique = False
        _AboNotifElectronique = Nothing
        _Loaded_UniteLaitiere = False
        _UniteLaitiere = Nothing
        _Loaded_StatsTypeNotif = False
        _StatsTypeNotif = Nothing

        'Contrats CL
        _Loaded_ContratsCL = False
        _ContratsCL = Nothing

        'Stats T1
        _Loaded_TaureauxPotentiels = False
        _TaureauxPotentiels = Nothing
        _Loaded_EffectifBovinsPresents = False
        _EffectifBovinsPresents = Nothing
        _Loaded_MaxDtSortieBovin = False
        ' Assigning Nothing to a Date stores Date.MinValue, the same value used for "no exit
        ' date".
        _MaxDtSortieBovin = Nothing
        _Loaded_StockN98Disponible = False
        _StockN98Disponible = Nothing
        _Loaded_CheptConduite = False
        _CheptConduite = Nothing

        'Détenteur actuel
        _Loaded_DetenteurActuel = False
        ' Clearing the holder means the billing address and the base mail are taken from the new
        ' holder the next time DetenteurActuel is read.
        _DetenteurActuel = Nothing
    End Sub

    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
        Get
            ' Reloads by herd number through ReadData, so a reload yields Nothing when the row
            ' found is not of TypeTiers 1.
            Return ReadData(Me.NumeroCheptel)
        End Get
    End Property
    Public Overrides ReadOnly Property LibelleTiersComplet() As String
        Get
            ' Queries the holder on every call instead of using the DetenteurActuel cache. When no
            ' holder is found, the null-conditional operator gives Nothing for the name and
            ' commune instead of throwing.
            Dim detenteurCourant As Detenteur = Detenteur.Load(Me._PaysDetenteurActuel, Me.NumeroDetenteurActuel)
            ' Comparing DateFinActivite with Nothing tests for Date.MinValue, meaning no recorded
            ' end. With an end date the label ends "(<début>-<fin>)"; without one it ends
            ' "(<début>- Pas de fin)".
            If Me.DateFinActivite <> Nothing Then
                ' Placeholders: 0 is the formatted tiers number, 1 the holder number after the
                ' literal FR, 2 and 3 the holder name and commune, and 4 and 5 the start and end
                ' dates as short dates in the current culture.
                Return "{0} [FR {1}] - {2} {3} ({4}-{5})".ToFormatInvariant(MyBase.FormattedNumeroTiers, Me.NumeroDetenteurActuel, detenteurCourant?.NomComplet, detenteurCourant?.Commune, Me.DateDebutActivite.ToShortDateString, Me.DateFinActivite.ToShortDateString)
            Else
                Return "{0} [FR {1}] - {2} {3} ({4}- Pas de fin)".ToFormatInvariant(MyBase.FormattedNumeroTiers, Me.NumeroDetenteurActuel, detenteurCourant?.NomComplet, detenteurCourant?.Commune, Me.DateDebutActivite.ToShortDateString)
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property LibelleNumeroDetenteurSeul() As String
        Get
            ' The "FR" prefix is literal text rather than _PaysDetenteurActuel, although a fill
            ' sets both to the same value.
            Return "FR {0}".ToFormatInvariant(Me.NumeroDetenteurActuel)
        End Get
    End Property
    Public Overrides ReadOnly Property LibelleNumeroDetenteurDate() As String
        Get
            ' Same open-end test as LibelleTiersComplet; this label is the holder number followed
            ' by the activity period only.
            If Me.DateFinActivite <> Nothing Then
                Return "FR {0} ({1}-{2})".ToFormatInvariant(Me.NumeroDetenteurActuel, Me.DateDebutActivite.ToShortDateString, Me.DateFinActivite.ToShortDateString)
            Else
                Return "FR {0} ({1}- Pas de fin)".ToFormatInvariant(Me.NumeroDetenteurActuel, Me.DateDebutActivite.ToShortDateString)
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property LibelleNumeroDetenteurNom() As String
        Get
            ' Queries the holder on each call; placeholder 1 is Nothing when no holder is found.
            Dim detenteurCourant As Detenteur = Detenteur.Load(Me._PaysDetenteurActuel, Me.NumeroDetenteurActuel)
            Return "FR {0} - {1}".ToFormatInvariant(Me.NumeroDetenteurActuel, detenteurCourant?.NomComplet)
        End Get
    End Property
    Public Overrides ReadOnly Property LibelleNumeroDetenteurNomDate() As String
        Get
            Dim detenteurCourant As Detenteur = Detenteur.Load(Me._PaysDetenteurActuel, Me.NumeroDetenteurActuel)
            ' Combines the number-and-name label with the activity dates, using the same
            ' Date.MinValue test to detect an open end.
            If Me.DateFinActivite <> Nothing Then
                Return "FR {0} - {1} ({2}-{3})".ToFormatInvariant(Me.NumeroDetenteurActuel, detenteurCourant?.NomComplet, Me.DateDebutActivite.ToShortDateString, Me.DateFinActivite.ToShortDateString)
            Else
                Return "FR {0} - {1} ({2}- Pas de fin)".ToFormatInvariant(Me.NumeroDetenteurActuel, detenteurCourant?.NomComplet, Me.DateDebutActivite.ToShortDateString)
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property LibelleDenominationSeul() As String
        Get
            ' Falls back to an empty string when the holder lookup returns Nothing, whereas the
            ' other labels pass Nothing to the format.
            Return If(Detenteur.Load(Me._PaysDetenteurActuel, Me.NumeroDetenteurActuel)?.NomComplet, String.Empty)
        End Get
    End Property
    Public Overrides ReadOnly Property LibelleDenominationDate() As String
        Get
            Dim detenteurCourant As Detenteur = Detenteur.Load(Me._PaysDetenteurActuel, Me.NumeroDetenteurActuel)
            ' Holder name followed by the activity period. When no holder is found, the leading
            ' placeholder gets Nothing and the dates still follow.
            If Me.DateFinActivite <> Nothing Then
                Return "{0} ({1}-{2})".ToFormatInvariant(detenteurCourant?.NomComplet, Me.DateDebutActivite.ToShortDateString, Me.DateFinActivite.ToShortDateString)
            Else
                Return "{0} ({1}- Pas de fin)".ToFormatInvariant(detenteurCourant?.NomComplet, Me.DateDebutActivite.ToShortDateString)
            End If
        End Get
    End Property
#End Region
#Region "Surcharge protected"
    ''' <summary>
    ''' Obtenir le nom du responsable CL.
    '''  Si nom non trouvé, faire comme base (charger en base BELTEREX)
    ''' </summary>
    Protected Overrides Function GiveNomAgentCL() As String
        ' The active dairy unit's controller name wins. The base lookup runs only when
        ' UniteLaitiereActive is Nothing, which also covers a unit that has a cessation date.
        Return If(Me.UniteLaitiereActive IsNot Nothing,
                  Me.UniteLaitiereActive.NomControleurComplet,
                  MyBase.GiveNomAgentCL())
    End Function

    ''' <summary>
    ''' Charger le tiers actuel via Load
    ''' </summary>
    Protected Overrides Function GiveTiersActuel() As InterServices.Objets.Tiers
        ' First tries the herd row valid at the present moment. If there is none, it falls back to
        ' the undated Load, whose result may also be Nothing.
        Dim tiersActuel As Cheptel = Cheptel.Load(Me.NumeroCheptel, Date.Now)
        If tiersActuel Is Nothing Then
            tiersActuel = Cheptel.Load(Me.NumeroCheptel)
        End If
        Return tiersActuel
    End Function
    ''' <summary>
    ''' Charge l'adresse de courrier fournie par la base de données
    '''  Dans ce cas, ce n'est pas l'adresse du détenteur actuel
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub LoadAdresseCourrier()
        ' The Belterex mail address of this herd is set before the base method runs. When none
        ' exists, nothing is set here and only the base runs.
        Dim adresse As AdresseCourrier = Belterex.AdresseCourrier.Load(Me)
        If adresse IsNot Nothing Then
            Me.SetAdresseCourrier(adresse.ToAdresse)
        End If
        MyBase.LoadAdresseCourrier()
    End Sub
    ''' <summary>
    ''' Obtenir l'adresse de facturation
    ''' </summary>
    Protected Overrides Sub LoadAdresseFacturation()
        ' Billing uses the current holder's address. Reading DetenteurActuel here may trigger its
        ' first load, which also records the holder's mail in the base.
        If Me.DetenteurActuel IsNot Nothing Then
            Me.SetAdresseFacturation(Me.DetenteurActuel.ToAdresse)
        End If
        MyBase.LoadAdresseFacturation()
    End Sub
    ''' <summary>
    ''' Obtenir les informations courantes de cheptel
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub LoadInfoCheptel()
        ' The Belterex InfoCheptel, possibly Nothing, is set before the base method runs.
        Me.SetInfoCheptel(InfoCheptel.Load(Me))
        MyBase.LoadInfoCheptel()
    End Sub
#End Region

    Public Shadows ReadOnly Property InfoCheptel() As InfoCheptel
        Get
            ' The base InfoCheptel is set by LoadInfoCheptel with the Belterex InfoCheptel type, so
            ' the cast expects that type.
            Return DirectCast(MyBase.InfoCheptel, InfoCheptel)
        End Get
    End Property

    Public ReadOnly Property Mail() As String
        Get
            'Obtenir le mail du détenteur principal
            If Me.DetenteurActuel Is Nothing Then
                ' Reading Mail also writes the value into the base mail on every call. An empty
                ' string is written when there is no current holder.
                MyBase.SetMail(String.Empty)
                Return String.Empty
            Else
                MyBase.SetMail(Me.DetenteurActuel.Mail)
                Return Me.DetenteurActuel.Mail
            End If
        End Get
    End Property
    Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
        Get
            ' A new IdentifiantCheptel is built from NumeroTiers on every call.
            Return New IdentifiantCheptel(MyBase.NumeroTiers)
        End Get
    End Property

    Public ReadOnly Property PaysDetenteurActuel() As String
        Get
            Return _PaysDetenteurActuel
        End Get
    End Property


    Public ReadOnly Property NumeroDetenteurActuel() As String
        Get
            ' Taken from the tiers number rather than from the loaded holder, so no query is
            ' needed.
            Return Me.NumeroTiers.NumeroDetenteur
        End Get
    End Property
    Public ReadOnly Property NumeroDetenteurActuelComplet() As String
        Get
            ' With country "FR" and holder number N, this gives "FR N".
            Return Me._PaysDetenteurActuel & " " & Me.NumeroDetenteurActuel
        End Get
    End Property
    Public ReadOnly Property AdresseSite() As AdresseSite
        Get
            ' Unlike most collection getters, the site address stays Nothing when none is found.
            If Not Me._Loaded_AdresseSite Then
                Me._AdresseSite = AdresseSite.Load(Me)
                Me._Loaded_AdresseSite = True
            End If
            Return Me._AdresseSite
        End Get
    End Property
    Public ReadOnly Property PeriodesConduite() As PeriodeConduiteCheptelCollection
        Get
            If Not Me._Loaded_CheptConduite Then
                ' If the loader returns Nothing, an empty collection is substituted, so callers
                ' can enumerate without a null test.
                Me._CheptConduite = PeriodeConduiteCheptelCollection.Load(Me)
                If Me._CheptConduite Is Nothing Then
                    Me._CheptConduite = PeriodeConduiteCheptelCollection.NewInstance
                End If
                Me._Loaded_CheptConduite = True
            End If
            Return Me._CheptConduite
        End Get
    End Property
    Public ReadOnly Property DetenteurActuel() As Detenteur
        Get
            If Not Me._Loaded_DetenteurActuel Then
                ' Loading the holder also records its mail in the base, once per refill. A missing
                ' holder leaves the base mail untouched.
                Me._DetenteurActuel = Detenteur.Load(Me._PaysDetenteurActuel, Me.NumeroDetenteurActuel)
                If Me._DetenteurActuel IsNot Nothing Then
                    MyBase.SetMail(Me._DetenteurActuel.Mail)
                End If
                Me._Loaded_DetenteurActuel = True
            End If
            Return Me._DetenteurActuel
        End Get
    End Property

    ''' <summary>
    ''' Obtenir/Charger les abonnements à la notifications électroniques de ce cheptel
    ''' </summary>
    Public ReadOnly Property AbonnementsNotifElectronique() As AboNotifElecCollection
        Get
            If Not Me._Loaded_AboNotifElectronique Then
                ' Loaded by NumeroCheptel rather than by the instance, and may stay Nothing;
                ' EstAbonneNotifElec handles that case.
                Me._AboNotifElectronique = AboNotifElecCollection.Load(Me.NumeroCheptel)
                Me._Loaded_AboNotifElectronique = True
            End If
            Return Me._AboNotifElectronique
        End Get
    End Property
    Public ReadOnly Property EstAbonneNotifElec() As Boolean
        Get
            ' A missing collection counts as not subscribed.
            If Me.AbonnementsNotifElectronique Is Nothing Then
                Return False
            Else
                For Each aboNotifElec As AboNotifElec In Me.AbonnementsNotifElectronique
                    ' Returns True as soon as one subscription has no end date, that is, a
                    ' DateFinAbonnement equal to Date.MinValue. For example, one ended and one
                    ' open subscription give True, while only ended ones or an empty collection
                    ' give False.
                    If aboNotifElec.DateFinAbonnement = Nothing Then
                        Return True
                    End If
                Next
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Obtenir/Charger l'unité laitière active
    ''' </summary>
    Public ReadOnly Property UniteLaitiereActive() As UniteLaitiere
        Get
            If Not Me._Loaded_UniteLaitiere Then
                Me._UniteLaitiere = UniteLaitiere.Load(Me)
                ' A unit that has ceased is discarded, so this property only ever returns a unit
                ' without a cessation date. The flag is still set, so the ceased unit is not
                ' queried again until the next refill.
                If Me._UniteLaitiere IsNot Nothing AndAlso Me._UniteLaitiere.DateCessation <> Nothing Then
                    Me._UniteLaitiere = Nothing
                End If
                Me._Loaded_UniteLaitiere = True
            End If
            Return Me._UniteLaitiere
        End Get
    End Property

    Public ReadOnly Property SecteurCL() As String
        Get
            ' Empty string unless there is an active unit and that unit has a sector.
            Return If(Me.UniteLaitiereActive IsNot Nothing AndAlso
                      Me.UniteLaitiereActive.Secteur IsNot Nothing,
                      Me.UniteLaitiereActive.Secteur.NumeroSecteur,
                      String.Empty)
        End Get
    End Property

    Public ReadOnly Property StatsTypeNotification() As Lordaren.Elevage.Objets.Belterex.Statistiques.StatTypeNotifCollection
        Get
            If Not Me._Loaded_StatsTypeNotif Then
                ' Same substitution as the other collection getters: Nothing from the loader
                ' becomes an empty collection.
                Me._StatsTypeNotif = Lordaren.Elevage.Objets.Belterex.Statistiques.StatTypeNotifCollection.Load(Me)
                If Me._StatsTypeNotif Is Nothing Then
                    Me._StatsTypeNotif = Lordaren.Elevage.Objets.Belterex.Statistiques.StatTypeNotifCollection.NewInstance
                End If
                Me._Loaded_StatsTypeNotif = True
            End If
            Return Me._StatsTypeNotif
        End Get
    End Property
    Public ReadOnly Property EditionsBelterex() As HistoBelterexEditCollection
        Get
            If Not Me._Loaded_EditionsBelterex Then
                ' Edition history is never returned as Nothing; an empty collection stands for
                ' "none".
                Me._EditionsBelterex = HistoBelterexEditCollection.Load(Me)
                If Me._EditionsBelterex Is Nothing Then
                    Me._EditionsBelterex = HistoBelterexEditCollection.NewInstance
                End If
                Me._Loaded_EditionsBelterex = True
            End If
            Return Me._EditionsBelterex
        End Get
    End Property

    Public ReadOnly Property EtatStockN98() As Lordaren.Elevage.Objets.Belterex.Statistiques.EtatStockN98
        Get
            If Not Me._Loaded_EtatStockN98 Then
                ' May stay Nothing; no empty substitute is created for this statistic.
                Me._EtatStockN98 = Lordaren.Elevage.Objets.Belterex.Statistiques.EtatStockN98.Load(Me)
                Me._Loaded_EtatStockN98 = True
            End If
            Return Me._EtatStockN98
        End Get
    End Property
    Public ReadOnly Property PeriodesActivite() As PeriodeActiviteCheptelCollection
        Get
            If Not Me._Loaded_CheptActivite Then
                ' Activity periods are replaced by an empty collection when the loader finds
                ' nothing.
                Me._CheptActivite = PeriodeActiviteCheptelCollection.Load(Me)
                If Me._CheptActivite Is Nothing Then
                    Me._CheptActivite = PeriodeActiviteCheptelCollection.NewInstance
                End If
                Me._Loaded_CheptActivite = True
            End If
            Return Me._CheptActivite
        End Get
    End Property
    Public ReadOnly Property PeriodesProduction() As PeriodeProductionCollection
        Get
            If Not Me._Loaded_PeriodesPrd Then
                ' Production periods loaded once per refill; GetProductionActive enumerates them.
                Me._PeriodesPrd = PeriodeProductionCollection.Load(Me)
                If Me._PeriodesPrd Is Nothing Then
                    Me._PeriodesPrd = PeriodeProductionCollection.NewInstance
                End If
                Me._Loaded_PeriodesPrd = True
            End If
            ' The field is checked again after the load block. A Nothing that arrives with the
            ' flag already set, for example from deserialization, therefore also becomes an empty
            ' collection.
            If Me._PeriodesPrd Is Nothing Then
                Me._PeriodesPrd = PeriodeProductionCollection.NewInstance
            End If
            Return Me._PeriodesPrd
        End Get
    End Property
    Public ReadOnly Property EntitesRattachees() As RatachementEntiteCollection
        Get
            If Not Me._Loaded_EntiteRattachement Then
                ' Never Nothing after this block, which lets GetEntites and GetEntitesActives loop
                ' without a guard.
                Me._EntiteRattachement = RatachementEntiteCollection.Load(Me)
                If Me._EntiteRattachement Is Nothing Then
                    Me._EntiteRattachement = RatachementEntiteCollection.NewInstance
                End If
                Me._Loaded_EntiteRattachement = True
            End If
            Return Me._EntiteRattachement
        End Get
    End Property
    Public ReadOnly Property IndicatifsOvinCaprin() As IndicatifOvinCaprinCollection
        Get
            If Not Me._Loaded_IndicatifsOC Then
                ' Ovine and caprine indicatives, with an empty collection substituted for Nothing;
                ' IndicatifOvinCaprinActif reads them.
                Me._IndicatifsOC = IndicatifOvinCaprinCollection.Load(Me)
                If Me._IndicatifsOC Is Nothing Then
                    Me._IndicatifsOC = IndicatifOvinCaprinCollection.NewInstance
                End If
                Me._Loaded_IndicatifsOC = True
            End If
            Return Me._IndicatifsOC
        End Get
    End Property
    Public ReadOnly Property ContratsCL() As ContratPeseeCLCollection
        Get
            If Not Me._Loaded_ContratsCL Then
                ' May stay Nothing; callers must test before enumerating.
                Me._ContratsCL = ContratPeseeCLCollection.Load(Me)
                Me._Loaded_ContratsCL = True
            End If
            Return Me._ContratsCL
        End Get
    End Property
    Public ReadOnly Property TaureauxPotentiels() As TaureauPotentielCollection
        Get
            If Not Me._Loaded_TaureauxPotentiels Then
                ' May stay Nothing, like ContratsCL.
                Me._TaureauxPotentiels = TaureauPotentielCollection.Load(Me)
                Me._Loaded_TaureauxPotentiels = True
            End If
            Return Me._TaureauxPotentiels
        End Get
    End Property

    Public ReadOnly Property NombreBovinsPresents() As Integer
        Get
            ' Shares LoadEffectifBovinPresent with InventaireBovinsPresents, so a single query
            ' serves both properties.
            Me.LoadEffectifBovinPresent()
            If Me._EffectifBovinsPresents Is Nothing Then
                ' When no count record exists, the result is zero animals.
                Return 0
            End If
            Return Me._EffectifBovinsPresents.NombreBovins
        End Get
    End Property

    Public ReadOnly Property InventaireBovinsPresents() As MvtCollection
        Get
            Me.LoadEffectifBovinPresent()
            ' Nothing when there is no record; otherwise the record's own inventory.
            Return If(Me._EffectifBovinsPresents Is Nothing,
                      Nothing,
                      Me._EffectifBovinsPresents.InventaireBovinsPresents)
        End Get
    End Property

    Public ReadOnly Property MaximumDateSortieBovin() As Date
        Get
            If Not Me._Loaded_MaxDtSortieBovin Then
                ' The result is cached even when it is Date.MinValue, which GetMaxDateSortieBovin
                ' returns when the procedure gives no date.
                Me._MaxDtSortieBovin = Cheptel.GetMaxDateSortieBovin(Me)
                Me._Loaded_MaxDtSortieBovin = True
            End If
            Return Me._MaxDtSortieBovin
        End Get
    End Property
    Public ReadOnly Property StockN98Disponible() As BoucleNaissBovinCollection
        Get
            If Not Me._Loaded_StockN98Disponible Then
                ' Loaded once with the fixed arguments True and False; the result may stay
                ' Nothing.
                Me._StockN98Disponible = BoucleNaissBovinCollection.Load(Me, True, False)
                Me._Loaded_StockN98Disponible = True
            End If
            Return Me._StockN98Disponible
        End Get
    End Property

    Public Shadows ReadOnly Property EntrepriseBellemex() As Lordaren.Bellemex.Objets.EntrepriseBellemex
        Get
            ' Returns the base value unchanged.
            Return MyBase.EntrepriseBellemex
        End Get
    End Property

    Public ReadOnly Property InfoCheptelCategorie() As String
        Get
            ' Empty string when InfoCheptel is Nothing.
            Return If(Me.InfoCheptel IsNot Nothing,
                      Me.InfoCheptel.Categorie,
                      String.Empty)
        End Get
    End Property

    Private Sub LoadEffectifBovinPresent()
        If Not Me._Loaded_EffectifBovinsPresents Then
            ' May leave the field Nothing, which both callers treat as no animals present.
            Me._EffectifBovinsPresents = EffectifBovinPresent.Load(Me)
            Me._Loaded_EffectifBovinsPresents = True
        End If
    End Sub

    Public Function GetProductionActive(ByVal espece As String) As PeriodeProduction
        ' Returns the first period in collection order whose species matches and whose end date is
        ' Date.MinValue, or Nothing if there is none.
        For Each prodTiers As PeriodeProduction In Me.PeriodesProduction
            If prodTiers.Espece = espece And
                prodTiers.DateFinProduction = Nothing Then
                Return prodTiers
            End If
        Next
        Return Nothing
    End Function
    Public Function GetEntitesActives(ByVal espece As String) As EntiteTracabiliteCollection
        ' Always returns a collection, empty when nothing matches.
        Dim liste As EntiteTracabiliteCollection = EntiteTracabiliteCollection.NewInstance
        For Each rattach As RatachementEntite In Me.EntitesRattachees
            ' Only attachments of the given species with no end date count. An entity linked by
            ' two such attachments is added twice.
            If rattach.Espece = espece And
                rattach.DateFinRattachement = Nothing Then
                liste.Add(rattach.EntiteTracabilite)
            End If
        Next
        Return liste
    End Function
    Public Function GetEntites(ByVal espece As String) As EntiteTracabiliteCollection
        Dim liste As EntiteTracabiliteCollection = EntiteTracabiliteCollection.NewInstance
        For Each rattach As RatachementEntite In Me.EntitesRattachees
            ' Same as GetEntitesActives without the end-date filter, so ended attachments are
            ' included too.
            If rattach.Espece = espece Then
                liste.Add(rattach.EntiteTracabilite)
            End If
        Next
        Return liste
    End Function
    Public ReadOnly Property IndicatifOvinCaprinActif() As IndicatifOvinCaprin
        Get
            ' Returns the first assignment without an end date, or Nothing.
            For Each indC As IndicatifOvinCaprin In Me.IndicatifsOvinCaprin
                If indC.DateFinAffectation = Nothing Then
                    Return indC
                End If
            Next
            Return Nothing
        End Get
    End Property

#Region " Méthodes shared d'accès aux données "
    ''' <summary>
    ''' Chargement de la ligne de données via le proc sp_get_TIERS_NumeroTiers_Dernier
    ''' </summary>
    ''' <param name="numeroCheptel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overloads Shared Function ReadData(ByVal numeroCheptel As IdentifiantCheptel) As DataRow
        ' Unlike Load, a missing number returns Nothing instead of throwing, so ReloadDataRow
        ' simply passes it on.
        If numeroCheptel Is Nothing Then
            Return Nothing
        End If
        ' Queries by the identifier's tiers type and number.
        Dim dRow As DataRow = BelterexDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "INTER_SERVICES.dbo.sp_get_TIERS_NumeroTiers_Dernier",
                                                                New SqlParameter("@TypeTiers", numeroCheptel.TypeTiers),
                                                                New SqlParameter("@NumeroTiers", numeroCheptel.Numero))
        ' The row is kept only when TypeTiers is 1. A row of any other type is turned into
        ' Nothing, so callers treat it as not found.
        If dRow IsNot Nothing AndAlso
            CInt(dRow("TypeTiers")) = 1 Then 'Détenteur
            'OK
        Else
            dRow = Nothing
        End If
        Return dRow
    End Function


    Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As Cheptel
        ' Throws for a missing identifier, whereas ReadData returns Nothing in that case.
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        'Read Data
        Dim dRow As DataRow = Cheptel.ReadData(numeroCheptel)
        'Data Ok > Create New instance
        If dRow IsNot Nothing Then
            ' Row position 1 is passed on every Load path.
            Return New Cheptel(dRow, 1)
        End If

        'Sinon, retourner Nothing
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up the herd row for this identifier and the given holder number; numDetenteur is
    ''' passed to the procedure as given.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal numDetenteur As String) As Cheptel
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        'Read Data
        Dim dRow As DataRow = BelterexDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "INTER_SERVICES.dbo.sp_get_TIERS_NumeroTiers_Detenteur_DernierLien",
                                                                New SqlParameter("@TypeTiers", numeroCheptel.TypeTiers),
                                                                New SqlParameter("@NumeroTiers", numeroCheptel.Numero),
                                                                New SqlParameter("@NumDetenteur", numDetenteur))
        'Data Ok > Create New instance
        If dRow IsNot Nothing Then
            ' Here the type is checked as the text "1", while ReadData converts it with CInt; both
            ' keep only type 1.
            If dRow("TypeTiers").ToString <> "1" Then
                Return Nothing
            End If
            Return New Cheptel(dRow, 1)
        End If

        'Sinon, retourner Nothing
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up the herd row for the date dtActivite; GiveTiersActuel calls it with Date.Now.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtActivite As Date) As Cheptel
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        'Read Data
        Dim dRow As DataRow = BelterexDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "INTER_SERVICES.dbo.sp_get_TIERS_NumeroTiers_DtRech",
                                                                New SqlParameter("@TypeTiers", numeroCheptel.TypeTiers),
                                                                New SqlParameter("@NumeroTiers", numeroCheptel.Numero),
                                                                New SqlParameter("@DtRech", dtActivite))
        'Data Ok > Create New instance
        If dRow IsNot Nothing Then
            ' Same type check as the holder overload: any row of another type gives Nothing.
            If dRow("TypeTiers").ToString <> "1" Then
                Return Nothing
            End If
            Return New Cheptel(dRow, 1)
        End If

        'Sinon, retourner Nothing
        Return Nothing
    End Function

    ''' <summary>
    ''' Retourne la date de sortie maximum des bovins dans ce cheptel
    ''' </summary>
    ''' <param name="chept"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMaxDateSortieBovin(ByVal chept As Cheptel) As Date
        ' Delegates to the identifier overload after the null check.
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        Return GetMaxDateSortieBovin(chept.NumeroCheptel)
    End Function
    ''' <summary>
    ''' Retourne la date de sortie maximum des bovins dans ce cheptel
    ''' </summary>
    ''' <param name="numeroCheptel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMaxDateSortieBovin(ByVal numeroCheptel As IdentifiantCheptel) As Date
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If
        ' Passes the identifier's country code and its number without header, and reads back a
        ' single scalar.
        Dim resultat As Object = BelterexDataWorker.NewInstance().ExecuteScalar(CommandType.StoredProcedure, "belterex.sp_getmax_MVT_DtSortieCheptel",
                                                          New SqlParameter("@CpCheptel", numeroCheptel.CodePays),
                                                          New SqlParameter("@Cheptel", numeroCheptel.NumeroSansEntete))
        ' No result (Nothing) and a SQL NULL (DBNull) both return Nothing, which for a Date is
        ' Date.MinValue. For example, an empty result becomes MinValue, and MaximumDateSortieBovin
        ' caches MinValue.
        If resultat Is Nothing OrElse IsDBNull(resultat) Then
            Return Nothing
        End If
        ' Any other value is converted with CDate.
        Return CDate(resultat)
    End Function
#End Region
End Class
End Namespace
