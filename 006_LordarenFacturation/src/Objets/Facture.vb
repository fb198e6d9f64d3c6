' Keeps the state of one Facture entity: its address, tiers identifier, year and order number,
' creation, cancellation and payment dates, edition history records, and a set of related objects
' that each travel with a _Loaded_ flag. The tiers and address interfaces are served by delegating
' to the single Adresse held in _MyAdresse, and every address setter wraps the change in
' property-changing and property-changed notifications. State crosses process boundaries by two
' routes: the ISerializable pair, which passes everything to the base class, and the
' FastSerializer overrides, which write and read this class's fields in one fixed order after the
' base data. After reading, the restored sub-collections are reconnected to
' HandleSubCollectionsListChanged and _stats is reassigned through its WithEvents field.
Imports System.Transactions
Imports Lordaren.Core.DataAccess
Imports GallaTor.SqlServer

Imports GallaTor.Printing
Imports Lordaren.Core.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.General
Imports Lordaren.Facturation.Constants
Imports Lordaren.Facturation.DataAccess
Imports Lordaren.Facturation.Editions
Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Facturation
Imports GallaTor.UI.Core
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Security
Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports GallaTor.Printing.SqlServer

Namespace Objets

    <Serializable()>
    Partial Public Class Facture
        Inherits BaseLordarenUpdatableDataEntity
        Implements ITiersInformation
        Implements ICopyable(Of Facture)
        Implements IUpdatableAdresse
        Implements IFactureEntity
        Implements IElementBordereauAtm

#Region " Variables "

        ''' <summary>
        ''' Single backing store for every ITiersInformation and IUpdatableAdresse member below;
        ''' getters read it directly and setters change it through its Set methods, so it must not
        ''' be Nothing when those members are used.
        ''' </summary>
        Private _MyAdresse As Adresse
        Private _NumeroTiers As IdentifiantTiers
        Private _Annee As Annee
        ''' <summary>
        ''' Value fields from here to _BellemexUserCreation are written by
        ''' InternalSerializeOwnedData and read back by InternalDeserializeOwnedData in exactly this
        ''' declaration order.
        ''' </summary>
        Private _NumOrdre As Short
        Private _DtCreation As Date
        Private _UserCreation As String
        Private _OrigineCreation As String
        Private _DtMiseEnFact As Date
        ''' <summary>
        ''' Integer keys such as this one, _CdCommande, _CdLotPaiements, _CdComplementCotisation,
        ''' _CdBordereauATM and _CdMuseTitre sit next to fields holding the related objects further
        ''' down; both the key and the object are serialized.
        ''' </summary>
        Private _CdDemFacturation As Integer
        Private _DtLimitePaiement As Date
        Private _Annule As Boolean
        Private _DtAnnulation As Date
        Private _MotifAnnulation As String
        Private _UserAnnulation As String
        Private _SectCL As String
        Private _CdPrestation As Integer
        ''' <summary>
        ''' Six EditHistoFact slots, each serialized with WriteObject and read back with a
        ''' DirectCast to EditHistoFact, so a value of another type in the stream fails with
        ''' InvalidCastException on reading.
        ''' </summary>
        Private _EditionAppelCotisation As EditHistoFact
        Private _EditionRecu As EditHistoFact
        Private _EditionAvisPrelevement As EditHistoFact
        Private _EditionLettreAnomalie As EditHistoFact
        Private _EditionCopieTitre As EditHistoFact
        Private _EditionLettreAbandonCvo As EditHistoFact
        Private _LibOrganismeNomCourt As String
        Private _LibOrganismeNomLong As String
        Private _LibOrigineCreation As String
        Private _TypeFacture As String
        Private _LibTypeFacture As String
        Private _CdCommande As Integer
        Private _CdLotPaiements As Integer
        Private _OrdreLotPaiements As Short
        Private _AnneeMoisCL As String
        Private _AdhesionPrelAuto As AdhesionPrelAuto
        Private _Observations As String
        Private _CdComplementCotisation As Integer
        Private _DtValeur As Date
        Private _DtRealisationPrestation As Date
        Private _CdBordereauATM As Integer
        Private _CdMuseTitre As Integer
        Private _TauxRemise As Decimal
        Private _BellemexUserCreation As String
        ''' <summary>
        ''' Declared WithEvents, so assigning a new StatsFacture to this field, as the parameterless
        ''' constructor and InternalDeserializeOwnedData do, detaches Handles-clause handlers from
        ''' the previous object and attaches them to the new one.
        ''' </summary>
        Private WithEvents _stats As StatsFacture
        ''' <summary>
        ''' From here on, each _Loaded_ flag is written and read immediately before the object or
        ''' objects it accompanies, so the flag and its data stay together in the stream.
        ''' </summary>
        Private _Loaded_Articles As Boolean
        Private _Loaded_GroupesTva As Boolean
        Private _Loaded_Diminutions As Boolean
        Private _Diminutions As DiminutionCollection
        Private _Loaded_BilanCvo As Boolean
        Private _BilanCvo As BilanCvoFacture
        Private _Loaded_Paiements As Boolean
        Private _Paiements As PaiementCollection
        Private _Loaded_Tiers As Boolean
        Private _Tiers As Tiers
        ''' <summary>
        ''' Not a _Loaded_ flag: it is written and read right after _Tiers, between the Tiers pair
        ''' and the LotPaiements pair.
        ''' </summary>
        Private _TiersNotActif As Boolean
        Private _Loaded_LotPaiements As Boolean
        Private _LotPaiements As LotPaiements
        Private _Loaded_Commande As Boolean
        Private _Commande As Commande
        Private _Loaded_ComplementCotisation As Boolean
        Private _ComplementCotisation As Cotisation
        Private _Loaded_DemandeFacturation As Boolean
        Private _DemandeFacturation As DemandeFacturation
        Private _Loaded_Bordereau As Boolean
        Private _Bordereau As Bordereau
        Private _Loaded_MuseTitre As Boolean
        Private _MuseTitre As TitreMuse
        ''' <summary>
        ''' One flag covers two collections, _EditViews and _EditHistos, which are serialized back
        ''' to back after it.
        ''' </summary>
        Private _Loaded_Editions As Boolean
        Private _EditViews As EditHistoViewFactCollection
        Private _EditHistos As EditHistoFactCollection
        ''' <summary>
        ''' This flag precedes four values in the stream: the liquidation collection, its lettrage
        ''' string, the CVO liquidation and its lettrage string.
        ''' </summary>
        Private _Loaded_MuseDiminutionsRecette As Boolean
        Private _MuseDiminutionsRecette As ComptaMuse.Objets.LiquidationCollection
        Private _LettrageMuseDiminutionsRecette As String
        Private _MuseDiminutionRecetteCVO As ComptaMuse.Objets.Liquidation
        Private _LettrageMuseDiminutionRecetteCVO As String
        ''' <summary>
        ''' Followed in the stream by the collection and then _MontantCommandesBellemex, the last
        ''' value this class writes.
        ''' </summary>
        Private _Loaded_CommandesBellemex As Boolean
        Private _CommandesBellemex As Bellemex.Objets.CommandeBellemexCollection
        Private _MontantCommandesBellemex As Montant

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' Builds a new, unsaved entity; the four RegleAutorisationEntite values go to the base
        ''' class in the order Date, DateHeure, DateHeure, DateHeure.
        ''' </summary>
        Public Sub New()
            MyBase.New(RegleAutorisationEntite.Date,
                       RegleAutorisationEntite.DateHeure,
                       RegleAutorisationEntite.DateHeure,
                       RegleAutorisationEntite.DateHeure)
            ' Now.Date drops the time part, so an entity created at 14:35 records midnight of the
            ' same day.
            _DtCreation = Now.Date
            ' The user name comes from CurrentUser.GetNomUtilisateurTruncated with the argument
            ' 10.
            _UserCreation = CurrentUser.GetNomUtilisateurTruncated(10)
            ' Gives the address properties an object to read and write; without it every
            ' IUpdatableAdresse getter and setter would throw NullReferenceException.
            _MyAdresse = New Adresse
            ' Assigned through the WithEvents field so any Handles-clause handlers on _stats are
            ' connected from the start.
            _stats = New StatsFacture()
        End Sub

        ''' <summary>
        ''' Row-based construction passes the DataRow and its position to the base constructor with
        ''' the same four rules as the parameterless one; this constructor assigns neither
        ''' _MyAdresse nor _stats itself, so they must be set before the address members are used on
        ''' such an instance.
        ''' </summary>
        Protected Sub New(dRow As DataRow, rowPosition As Integer)
            MyBase.New(RegleAutorisationEntite.Date, RegleAutorisationEntite.DateHeure, RegleAutorisationEntite.DateHeure, RegleAutorisationEntite.DateHeure, dRow, rowPosition)
        End Sub
#End Region

#Region " Interface ITiersInformation "
        ''' <summary>
        ''' Interface ITiersInformation
        ''' </summary>
        Public ReadOnly Property DenominationTiers As String Implements ITiersInformation.DenominationTiers
            Get
                ' DenominationTiers and DenominationCourteTiers both return Destinataire1, so for
                ' this entity the long and short names are the same string.
                Return _MyAdresse.Destinataire1
            End Get
        End Property

        ''' <summary>
        ''' Interface ITiersInformation
        ''' </summary>
        Public ReadOnly Property DenominationCourteTiers As String Implements ITiersInformation.DenominationCourteTiers
            Get
                Return _MyAdresse.Destinataire1
            End Get
        End Property

        ''' <summary>
        ''' Interface ITiersInformation
        ''' </summary>
        Public ReadOnly Property CommuneTiers As String Implements ITiersInformation.CommuneTiers
            Get
                Return _MyAdresse.Commune
            End Get
        End Property

        ''' <summary>
        ''' Interface ITiersInformation
        ''' </summary>
        Public ReadOnly Property IdentifiantTiers As String Implements ITiersInformation.IdentifiantTiers
            Get
                ' The tiers identifier is taken from _NumeroTiers rather than from the address, so
                ' it reflects the stored tiers number, not anything typed into the address fields.
                Return _NumeroTiers.Numero
            End Get
        End Property
#End Region

#Region " Interface ICopiable "

        ''' <summary>
        ''' CopyCore is provided by the base class; DirectCast throws InvalidCastException if it
        ''' returns anything that is not a Facture, and no conversion is attempted.
        ''' </summary>
        Public Function Copy() As Facture Implements ICopyable(Of Facture).Copy
            Return DirectCast(CopyCore, Facture)
        End Function

#End Region

#Region " Interface IUpdatableAdresse "

#Region " GETTERS "
        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public Property Destinataire1 As String Implements IUpdatableAdresse.Destinataire1
            Get
                Return _MyAdresse.Destinataire1
            End Get
            Set(value As String)
                ' Object.Equals treats two Nothing values as equal and Nothing versus an empty
                ' string as different, so setting "Lyon" over "Lyon" raises no events, while
                ' setting "" over Nothing does.
                If Not Object.Equals(_MyAdresse.Destinataire1, value) Then
                    ' The changing notification lists this property plus the four composite
                    ' AdresseComplete strings, because each of them is built from Destinataire1
                    ' and changes with it; the same pattern repeats in the setters below.
                    OnPropertyChanging("Destinataire1", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                    ' The mutation sits between the two notifications so listeners see the old
                    ' value on PropertyChanging and the new one on PropertyChanged.
                    _MyAdresse.SetDestinataire1(value)
                    OnPropertyChanged("Destinataire1", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public Property Destinataire2 As String Implements IUpdatableAdresse.Destinataire2
            Get
                Return _MyAdresse.Destinataire2
            End Get
            Set(value As String)
                If Not Object.Equals(_MyAdresse.Destinataire2, value) Then
                    OnPropertyChanging("Destinataire2", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                    _MyAdresse.SetDestinataire2(value)
                    OnPropertyChanged("Destinataire2", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public Property ComplementAdresse As String Implements IUpdatableAdresse.ComplementAdresse
            Get
                Return _MyAdresse.ComplementAdresse
            End Get
            Set(value As String)
                If Not Object.Equals(_MyAdresse.ComplementAdresse, value) Then
                    OnPropertyChanging("ComplementAdresse", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                    _MyAdresse.SetComplementAdresse(value)
                    OnPropertyChanged("ComplementAdresse", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public Property AdresseVoie As String Implements IUpdatableAdresse.AdresseVoie
            Get
                Return _MyAdresse.AdresseVoie
            End Get
            Set(value As String)
                If Not Object.Equals(_MyAdresse.AdresseVoie, value) Then
                    OnPropertyChanging("AdresseVoie", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                    _MyAdresse.SetAdresseVoie(value)
                    OnPropertyChanged("AdresseVoie", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public Property DistributionSpeciale As String Implements IUpdatableAdresse.DistributionSpeciale
            Get
                Return _MyAdresse.DistributionSpeciale
            End Get
            Set(value As String)
                If Not Object.Equals(_MyAdresse.DistributionSpeciale, value) Then
                    OnPropertyChanging("DistributionSpeciale", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                    _MyAdresse.SetDistributionSpeciale(value)
                    OnPropertyChanged("DistributionSpeciale", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public Property CodePostal As String Implements IUpdatableAdresse.CodePostal
            Get
                Return _MyAdresse.CodePostal
            End Get
            Set(value As String)
                If Not Object.Equals(_MyAdresse.CodePostal, value) Then
                    OnPropertyChanging("CodePostal", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                    _MyAdresse.SetCodePostal(value)
                    OnPropertyChanged("CodePostal", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public Property Commune As String Implements IUpdatableAdresse.Commune
            Get
                Return _MyAdresse.Commune
            End Get
            Set(value As String)
                If Not Object.Equals(_MyAdresse.Commune, value) Then
                    OnPropertyChanging("Commune", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                    _MyAdresse.SetCommune(value)
                    OnPropertyChanged("Commune", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public ReadOnly Property CodePostalCommune As String Implements IUpdatableAdresse.CodePostalCommune
            Get
                ' Read-only here: it has no setter, so it changes only when CodePostal or Commune
                ' is set through the address.
                Return _MyAdresse.CodePostalCommune
            End Get
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public Property Pays As String Implements IUpdatableAdresse.Pays
            Get
                Return _MyAdresse.Pays
            End Get
            Set(value As String)
                If Not Object.Equals(_MyAdresse.Pays, value) Then
                    OnPropertyChanging("Pays", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                    _MyAdresse.SetPays(value)
                    OnPropertyChanged("Pays", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public Property Telephone1 As String Implements IUpdatableAdresse.Telephone1
            Get
                Return _MyAdresse.Telephone1
            End Get
            Set(value As String)
                If Not Object.Equals(_MyAdresse.Telephone1, value) Then
                    ' Telephone setters add their own Formatted property and the two combined
                    ' telephone strings to the notification list, eight names in all for
                    ' Telephone1 and Telephone2.
                    OnPropertyChanging("Telephone1", "Telephone1Formatted", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted", "TelephonesFormatted", "TelephonesFaxFormatted")
                    _MyAdresse.SetTelephone1(value)
                    OnPropertyChanged("Telephone1", "Telephone1Formatted", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted", "TelephonesFormatted", "TelephonesFaxFormatted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public ReadOnly Property Telephone1Formatted As String Implements IUpdatableAdresse.Telephone1Formatted
            Get
                Return _MyAdresse.Telephone1Formatted
            End Get
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public Property Telephone2 As String Implements IUpdatableAdresse.Telephone2
            Get
                Return _MyAdresse.Telephone2
            End Get
            Set(value As String)
                If Not Object.Equals(_MyAdresse.Telephone2, value) Then
                    OnPropertyChanging("Telephone2", "Telephone2Formatted", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted", "TelephonesFormatted", "TelephonesFaxFormatted")
                    _MyAdresse.SetTelephone2(value)
                    OnPropertyChanged("Telephone2", "Telephone2Formatted", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted", "TelephonesFormatted", "TelephonesFaxFormatted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public ReadOnly Property Telephone2Formatted As String Implements IUpdatableAdresse.Telephone2Formatted
            Get
                Return _MyAdresse.Telephone2Formatted
            End Get
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public Property Fax As String Implements IUpdatableAdresse.Fax
            Get
                Return _MyAdresse.Fax
            End Get
            Set(value As String)
                If Not Object.Equals(_MyAdresse.Fax, value) Then
                    ' Fax lists TelephonesFaxFormatted but not TelephonesFormatted, seven names in
                    ' all, since only the combined string that includes the fax depends on it.
                    OnPropertyChanging("Fax", "FaxFormatted", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted", "TelephonesFaxFormatted")
                    _MyAdresse.SetFax(value)
                    OnPropertyChanged("Fax", "FaxFormatted", "AdresseCompleteFormatted", "AdresseCompleteAvecPaysFormatted", "AdresseCompleteTelFaxFormatted", "AdresseCompleteAvecPaysTelFaxFormatted", "TelephonesFaxFormatted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public ReadOnly Property FaxFormatted As String Implements IUpdatableAdresse.FaxFormatted
            Get
                Return _MyAdresse.FaxFormatted
            End Get
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public Property Mail As String Implements IUpdatableAdresse.Mail
            Get
                Return _MyAdresse.Mail
            End Get
            Set(value As String)
                If Not Object.Equals(_MyAdresse.Mail, value) Then
                    ' Only the name Mail is raised; none of the composite formatted address
                    ' properties are announced when the mail address changes.
                    OnPropertyChanging("Mail")
                    _MyAdresse.SetMail(value)
                    OnPropertyChanged("Mail")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public ReadOnly Property AdresseSeuleFormatted As String Implements IUpdatableAdresse.AdresseSeuleFormatted
            Get
                ' AdresseSeuleFormatted is not in any setter's notification list, so bound
                ' consumers are not told when it changes.
                Return _MyAdresse.AdresseSeuleFormatted
            End Get
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public ReadOnly Property AdresseCompleteFormatted As String Implements IUpdatableAdresse.AdresseCompleteFormatted
            Get
                Return _MyAdresse.AdresseCompleteFormatted
            End Get
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public ReadOnly Property AdresseCompleteAvecPaysFormatted As String Implements IUpdatableAdresse.AdresseCompleteAvecPaysFormatted
            Get
                Return _MyAdresse.AdresseCompleteAvecPaysFormatted
            End Get
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public ReadOnly Property AdresseCompleteTelFaxFormatted As String Implements IUpdatableAdresse.AdresseCompleteTelFaxFormatted
            Get
                Return _MyAdresse.AdresseCompleteTelFaxFormatted
            End Get
        End Property

        ''' <summary>
        ''' Interface IUpdatableAdresse
        ''' </summary>
        Public ReadOnly Property AdresseCompleteAvecPaysTelFaxFormatted As String Implements IUpdatableAdresse.AdresseCompleteAvecPaysTelFaxFormatted
            Get
                Return _MyAdresse.AdresseCompleteAvecPaysTelFaxFormatted
            End Get
        End Property
#End Region

#End Region

#Region " Get/SetObjectData "

#Region "GetObjectData"

        ''' <summary>
        ''' Standard ISerializable entry point; it adds no fields of its own, so with this route a
        ''' Facture carries only what the base class stores.
        ''' </summary>
        <SecurityCritical()>
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "custom SetObjectData"

        ''' <summary>
        ''' Deserialization constructor matching GetObjectData; like it, it restores only the base
        ''' class state.
        ''' </summary>
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region "FastSerializer"

#Region "Méthodes d'instance"

        ''' <summary>
        ''' Writes this class's fields in a fixed order; InternalDeserializeOwnedData must read the
        ''' same fields, with matching types, in the same order, and any field added here must be
        ''' inserted at the same position there.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            ' Checked before the base call so a missing writer fails with a clear argument
            ' exception rather than partway through writing.
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Base data goes into the stream first, so the reader must also call its base before
            ' reading any field of this class.
            MyBase.InternalSerializeOwnedData(writer, context)

            ' Reference-typed members use WriteObject, while scalars, dates and strings use
            ' WriteOptimized or Write; each choice fixes which Read method the reader must use at
            ' that position.
            With writer
                .WriteObject(_MyAdresse)
                .WriteObject(_NumeroTiers)
                .WriteObject(_Annee)
                ' A Short written with WriteOptimized is read back with ReadOptimizedInt16;
                ' changing the field's type means changing both calls together.
                .WriteOptimized(_NumOrdre)
                .WriteOptimized(_DtCreation)
                .WriteOptimized(_UserCreation)
                .WriteOptimized(_OrigineCreation)
                .WriteOptimized(_DtMiseEnFact)
                .WriteOptimized(_CdDemFacturation)
                .WriteOptimized(_DtLimitePaiement)
                ' Booleans use plain Write here and for every _Loaded_ flag, matched by
                ' ReadBoolean on the reading side.
                .Write(_Annule)
                .WriteOptimized(_DtAnnulation)
                .WriteOptimized(_MotifAnnulation)
                .WriteOptimized(_UserAnnulation)
                .WriteOptimized(_SectCL)
                .WriteOptimized(_CdPrestation)
                .WriteObject(_EditionAppelCotisation)
                .WriteObject(_EditionRecu)
                .WriteObject(_EditionAvisPrelevement)
                .WriteObject(_EditionLettreAnomalie)
                .WriteObject(_EditionCopieTitre)
                .WriteObject(_EditionLettreAbandonCvo)
                .WriteOptimized(_LibOrganismeNomCourt)
                .WriteOptimized(_LibOrganismeNomLong)
                .WriteOptimized(_LibOrigineCreation)
                .WriteOptimized(_TypeFacture)
                .WriteOptimized(_LibTypeFacture)
                .WriteOptimized(_CdCommande)
                .WriteOptimized(_CdLotPaiements)
                .WriteOptimized(_OrdreLotPaiements)
                .WriteOptimized(_AnneeMoisCL)
                .WriteObject(_AdhesionPrelAuto)
                .WriteOptimized(_Observations)
                .WriteOptimized(_CdComplementCotisation)
                .WriteOptimized(_DtValeur)
                .WriteOptimized(_DtRealisationPrestation)
                .WriteOptimized(_CdBordereauATM)
                .WriteOptimized(_CdMuseTitre)
                .WriteOptimized(_TauxRemise)
                .WriteOptimized(_BellemexUserCreation)
                ' The stats object is written as an object so the reader can restore it through
                ' the WithEvents field.
                .WriteObject(_stats)
                ' The related objects are written together with their _Loaded_ flags, so a
                ' deserialized copy keeps both the data and its loaded state.
                .Write(_Loaded_Articles)
                .WriteObject(_Articles)
                .Write(_Loaded_GroupesTva)
                .WriteObject(_GroupesTva)
                .Write(_Loaded_Diminutions)
                .WriteObject(_Diminutions)
                .Write(_Loaded_BilanCvo)
                .WriteObject(_BilanCvo)
                .Write(_Loaded_Paiements)
                .WriteObject(_Paiements)
                .Write(_Loaded_Tiers)
                .WriteObject(_Tiers)
                ' Stays between _Tiers and _Loaded_LotPaiements; moving it in only one of the two
                ' methods shifts every later value by one position.
                .Write(_TiersNotActif)
                .Write(_Loaded_LotPaiements)
                .WriteObject(_LotPaiements)
                .Write(_Loaded_Commande)
                .WriteObject(_Commande)
                .Write(_Loaded_ComplementCotisation)
                .WriteObject(_ComplementCotisation)
                .Write(_Loaded_DemandeFacturation)
                .WriteObject(_DemandeFacturation)
                .Write(_Loaded_Bordereau)
                .WriteObject(_Bordereau)
                .Write(_Loaded_MuseTitre)
                .WriteObject(_MuseTitre)
                .Write(_Loaded_Editions)
                ' Both edition collections follow the single _Loaded_Editions flag with nothing
                ' written between them.
                .WriteObject(_EditViews)
                .WriteObject(_EditHistos)
                .Write(_Loaded_MuseDiminutionsRecette)
                .WriteObject(_MuseDiminutionsRecette)
                ' The lettrage strings are interleaved with the liquidation objects: collection,
                ' string, single liquidation, string.
                .WriteOptimized(_LettrageMuseDiminutionsRecette)
                .WriteObject(_MuseDiminutionRecetteCVO)
                .WriteOptimized(_LettrageMuseDiminutionRecetteCVO)
                .Write(_Loaded_CommandesBellemex)
                .WriteObject(_CommandesBellemex)
                ' Final value of this class's block; the reader ends on the same field.
                .WriteObject(_MontantCommandesBellemex)
            End With

        End Sub

        ''' <summary>
        ''' Mirror of InternalSerializeOwnedData: each line reads the value written at the same
        ''' position there and casts it back to the field's type.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
            ' Checked before the base call so a missing reader fails before any state is changed.
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            ' Base data was written first, so it must be consumed first or every field below would
            ' read the wrong bytes.
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _MyAdresse = DirectCast(.ReadObject(), Adresse)
                _NumeroTiers = DirectCast(.ReadObject(), IdentifiantTiers)
                _Annee = DirectCast(.ReadObject(), Annee)
                ' Reading with the wrong width, for example ReadOptimizedInt32 for a Short that
                ' was written as Int16, would misalign all following reads.
                _NumOrdre = .ReadOptimizedInt16()
                _DtCreation = .ReadOptimizedDateTime()
                _UserCreation = .ReadOptimizedString()
                _OrigineCreation = .ReadOptimizedString()
                _DtMiseEnFact = .ReadOptimizedDateTime()
                _CdDemFacturation = .ReadOptimizedInt32()
                _DtLimitePaiement = .ReadOptimizedDateTime()
                _Annule = .ReadBoolean()
                _DtAnnulation = .ReadOptimizedDateTime()
                _MotifAnnulation = .ReadOptimizedString()
                _UserAnnulation = .ReadOptimizedString()
                _SectCL = .ReadOptimizedString()
                _CdPrestation = .ReadOptimizedInt32()
                _EditionAppelCotisation = DirectCast(.ReadObject(), EditHistoFact)
                _EditionRecu = DirectCast(.ReadObject(), EditHistoFact)
                _EditionAvisPrelevement = DirectCast(.ReadObject(), EditHistoFact)
                _EditionLettreAnomalie = DirectCast(.ReadObject(), EditHistoFact)
                _EditionCopieTitre = DirectCast(.ReadObject(), EditHistoFact)
                _EditionLettreAbandonCvo = DirectCast(.ReadObject(), EditHistoFact)
                _LibOrganismeNomCourt = .ReadOptimizedString()
                _LibOrganismeNomLong = .ReadOptimizedString()
                _LibOrigineCreation = .ReadOptimizedString()
                _TypeFacture = .ReadOptimizedString()
                _LibTypeFacture = .ReadOptimizedString()
                _CdCommande = .ReadOptimizedInt32()
                _CdLotPaiements = .ReadOptimizedInt32()
                _OrdreLotPaiements = .ReadOptimizedInt16()
                _AnneeMoisCL = .ReadOptimizedString()
                _AdhesionPrelAuto = DirectCast(.ReadObject(), AdhesionPrelAuto)
                _Observations = .ReadOptimizedString()
                _CdComplementCotisation = .ReadOptimizedInt32()
                _DtValeur = .ReadOptimizedDateTime()
                _DtRealisationPrestation = .ReadOptimizedDateTime()
                _CdBordereauATM = .ReadOptimizedInt32()
                _CdMuseTitre = .ReadOptimizedInt32()
                _TauxRemise = .ReadOptimizedDecimal()
                _BellemexUserCreation = .ReadOptimizedString()
                ' Assigning to the WithEvents field reconnects Handles-clause handlers to the
                ' restored StatsFacture.
                _stats = DirectCast(.ReadObject(), StatsFacture)
                _Loaded_Articles = .ReadBoolean()
                _Articles = DirectCast(.ReadObject(), ArticleCollection)
                ' The restored collection is a new instance, so HandleSubCollectionsListChanged is
                ' attached here; the null check covers a collection that was Nothing when written.
                If Not _Articles Is Nothing Then AddHandler _Articles.ListChanged, AddressOf HandleSubCollectionsListChanged
                _Loaded_GroupesTva = .ReadBoolean()
                _GroupesTva = DirectCast(.ReadObject(), GroupeTvaDictionary)
                _Loaded_Diminutions = .ReadBoolean()
                _Diminutions = DirectCast(.ReadObject(), DiminutionCollection)
                ' Same reconnection for the diminutions; within this method only Articles,
                ' Diminutions and Paiements receive the ListChanged handler.
                If Not _Diminutions Is Nothing Then AddHandler _Diminutions.ListChanged, AddressOf HandleSubCollectionsListChanged
                _Loaded_BilanCvo = .ReadBoolean()
                _BilanCvo = DirectCast(.ReadObject(), BilanCvoFacture)
                _Loaded_Paiements = .ReadBoolean()
                _Paiements = DirectCast(.ReadObject(), PaiementCollection)
                ' Paiements is the third and last collection connected to
                ' HandleSubCollectionsListChanged during deserialization.
                If Not _Paiements Is Nothing Then AddHandler _Paiements.ListChanged, AddressOf HandleSubCollectionsListChanged
                _Loaded_Tiers = .ReadBoolean()
                _Tiers = DirectCast(.ReadObject(), Tiers)
                ' Read between _Tiers and _Loaded_LotPaiements to match the writer's order.
                _TiersNotActif = .ReadBoolean()
                _Loaded_LotPaiements = .ReadBoolean()
                _LotPaiements = DirectCast(.ReadObject(), LotPaiements)
                _Loaded_Commande = .ReadBoolean()
                _Commande = DirectCast(.ReadObject(), Commande)
                _Loaded_ComplementCotisation = .ReadBoolean()
                _ComplementCotisation = DirectCast(.ReadObject(), Cotisation)
                _Loaded_DemandeFacturation = .ReadBoolean()
                _DemandeFacturation = DirectCast(.ReadObject(), DemandeFacturation)
                _Loaded_Bordereau = .ReadBoolean()
                _Bordereau = DirectCast(.ReadObject(), Bordereau)
                _Loaded_MuseTitre = .ReadBoolean()
                _MuseTitre = DirectCast(.ReadObject(), TitreMuse)
                _Loaded_Editions = .ReadBoolean()
                ' Two collections are read after the one _Loaded_Editions flag, in the same order
                ' they were written.
                _EditViews = DirectCast(.ReadObject(), EditHistoViewFactCollection)
                _EditHistos = DirectCast(.ReadObject(), EditHistoFactCollection)
                _Loaded_MuseDiminutionsRecette = .ReadBoolean()
                _MuseDiminutionsRecette = DirectCast(.ReadObject(), ComptaMuse.Objets.LiquidationCollection)
                ' Strings and objects alternate here exactly as written: collection, lettrage, CVO
                ' liquidation, lettrage CVO.
                _LettrageMuseDiminutionsRecette = .ReadOptimizedString()
                _MuseDiminutionRecetteCVO = DirectCast(.ReadObject(), ComptaMuse.Objets.Liquidation)
                _LettrageMuseDiminutionRecetteCVO = .ReadOptimizedString()
                _Loaded_CommandesBellemex = .ReadBoolean()
                _CommandesBellemex = DirectCast(.ReadObject(), Bellemex.Objets.CommandeBellemexCollection)
                ' Last read must match the last write (_MontantCommandesBellemex). If the base
                ' later reads further, a short or long layout here shifts it.
                _MontantCommandesBellemex = DirectCast(.ReadObject(), Montant)
            End With
        End Sub

#End Region

#End Region

#End Region

    End Class

End Namespace
