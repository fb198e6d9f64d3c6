' Models one line of a Muse outstanding-balance report ("état des restes") as an updatable SQL
' Server entity that derived classes specialise. FillEntityFromDataRow reads a DataRow, splits the
' lettrage into a title identifier, and adjusts the title number and accounting by prefix for
' title years up to 2013 and for 2014–2015. InternalSerializeOwnedData and
' InternalDeserializeOwnedData carry every field, the concrete type and the merged restes through
' the fast serializer in one shared order. The merged-restes dictionary feeds Solde and
' EstRejetPrelevement. IntegrerResteMuse lets a derived instance copy or clear all report fields.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core.SqlServer
Imports Lordaren.ComptaMuse.Objets
Imports GallaTor.FastSerializer
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Extensions.StringExtensions
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Objets

Namespace Objets
	''' <summary>
	''' Derived classes pass their concrete type to the constructors. It is kept in _ParentType and
	''' written into the serialized stream.
	''' </summary>
	<Serializable()> _
	Public MustInherit Class BaseResteMuse
		Inherits SqlServerUpdatableDataEntity

#Region " Constructeurs "

		''' <summary>
		''' Builds an empty reste. Every field stays at its default until something such as
		''' IntegrerResteMuse fills it.
		''' </summary>
		Protected Sub New(
	 ByVal tParentType As Type)

			MyBase.New()

			'Mémoriser le type réel de l'objet
			Me._ParentType = tParentType

		End Sub

		''' <summary>
		''' The row and its position go to the base constructor first; _ParentType is assigned only
		''' after that constructor returns.
		''' </summary>
		Protected Sub New(
	 ByVal tParentType As Type, _
	 ByVal dRow As DataRow, _
	 ByVal rowPosition As Integer)

			MyBase.New(dRow, rowPosition)

			'Mémoriser le type réel de l'objet
			Me._ParentType = tParentType

		End Sub

		'Constructeur utilisé lors de la désérialization
		Protected Sub New(ByVal info As SerializationInfo, _
		 ByVal context As StreamingContext)
			' _ParentType is not set here; it comes back from the stream in
			' InternalDeserializeOwnedData.
			MyBase.New(info, context)
		End Sub

		<SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

#End Region

#Region " Sérialisation "

		''' <summary>
		''' Writes the base data, then this class's fields in a fixed order that
		''' InternalDeserializeOwnedData reads back one for one. Adding, removing or reordering a
		''' field here needs the same change there, or every later field is read as the wrong type.
		''' </summary>
		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

			If writer Is Nothing Then Throw New ArgumentNullException("writer")

			MyBase.InternalSerializeOwnedData(writer, context)

			'Le type réel de l'objet
			writer.WriteOptimized(Me._ParentType)

			'Identifiant du titre
			writer.WriteObject(Me._IdentifiantTitre)

			' Strings, integers, dates and decimals use the optimized writers. The two Annee
			' values, the title identifier and the merged dictionary go through WriteObject.
			writer.WriteOptimized(Me._InternalCodeComptabilite)
			writer.WriteOptimized(Me._EtablissementMuse)
			writer.WriteOptimized(Me._ComptabiliteMuse)
			writer.WriteObject(Me._ExerciceMuse)
			writer.WriteOptimized(Me._CodeJournalMuse)
			writer.WriteOptimized(Me._NumBrouillardMuse)
			writer.WriteOptimized(Me._MoisComptableMuse)
			writer.WriteOptimized(Me._LibelleEcritureMuse)
			writer.WriteOptimized(Me._CompteImputeMuse)
			writer.WriteOptimized(Me._LibelleCompteMuse)
			writer.WriteOptimized(Me._LettrageMuse)
			writer.WriteOptimized(Me._NumTitreMuse)
			writer.WriteObject(Me._AnneeTitreMuse)
			writer.WriteOptimized(Me._NatureTiersMuse)
			writer.WriteOptimized(Me._CodeTiersMuse)
			writer.WriteOptimized(Me._RaisonSocialeMuse)
			writer.WriteOptimized(Me._DtEcritureMuse)
			writer.WriteOptimized(Me._MontantDebitMuse)
			writer.WriteOptimized(Me._MontantCreditMuse)
			' The raw stored level is written as a plain byte, not the value derived by
			' MuseNiveauRelance, and is read back with ReadByte.
			writer.Write(Me._NiveauRelanceMuse)
			writer.WriteOptimized(Me._DateDerniereRelanceMuse)
			writer.WriteOptimized(Me._CommentaireRelanceMuse)
			writer.WriteOptimized(Me._ObservationsMuse)

			'La collection des restes fusionnés
			writer.WriteObject(Me._RestesFusionnes)

		End Sub

		''' <summary>
		''' Mirrors InternalSerializeOwnedData: base data first, then the same fields with matching
		''' reader calls in the same order.
		''' </summary>
		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

			If reader Is Nothing Then Throw New ArgumentNullException("reader")

			MyBase.InternalDeserializeOwnedData(reader, context)

			With reader
				'Le type réel de l'objet
				Me._ParentType = .ReadOptimizedType()

				'Identifiant du titre
				Me._IdentifiantTitre = CType(reader.ReadObject(), IdentifiantTitreMuse)

				Me._InternalCodeComptabilite = .ReadOptimizedString
				Me._EtablissementMuse = .ReadOptimizedString
				Me._ComptabiliteMuse = .ReadOptimizedString
				Me._ExerciceMuse = CType(reader.ReadObject(), Annee)
				Me._CodeJournalMuse = .ReadOptimizedString
				Me._NumBrouillardMuse = .ReadOptimizedInt32
				Me._MoisComptableMuse = .ReadOptimizedString
				Me._LibelleEcritureMuse = .ReadOptimizedString
				Me._CompteImputeMuse = .ReadOptimizedString
				Me._LibelleCompteMuse = .ReadOptimizedString
				Me._LettrageMuse = .ReadOptimizedString
				Me._NumTitreMuse = .ReadOptimizedInt32
				Me._AnneeTitreMuse = CType(reader.ReadObject(), Annee)
				Me._NatureTiersMuse = .ReadOptimizedString
				Me._CodeTiersMuse = .ReadOptimizedString
				Me._RaisonSocialeMuse = .ReadOptimizedString
				Me._DtEcritureMuse = .ReadOptimizedDateTime
				Me._MontantDebitMuse = .ReadOptimizedDecimal
				Me._MontantCreditMuse = .ReadOptimizedDecimal
				Me._NiveauRelanceMuse = .ReadByte
				Me._DateDerniereRelanceMuse = .ReadOptimizedDateTime
				Me._CommentaireRelanceMuse = .ReadOptimizedString
				Me._ObservationsMuse = .ReadOptimizedString

				'La collection des restes fusionnés
				Me._RestesFusionnes = CType(reader.ReadObject(), Dictionary(Of String, BaseResteMuse))
			End With

		End Sub

#End Region

#Region " Méthodes protégées "

		''' <summary>
		''' Reads the report columns by name and trims most of them, then parses the lettrage into
		''' the title year, number and identifier. Throws InvalidOperationException when the
		''' lettrage does not have exactly four dash-separated parts.
		''' </summary>
		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)

			Dim notation As String
			Dim tabLettrage As String()
			Dim cptlocal As Comptabilite

			If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

			'Mémoriser la ligne
			Me._EtablissementMuse = dRow.Item("Etablissement").ToString.Trim
			Me._ComptabiliteMuse = dRow.Item("Comptabilite").ToString.Trim
			' The exercise year is built from the untrimmed column text.
			Me._ExerciceMuse = New Annee(dRow.Item("Exercice").ToString())
			Me._CodeJournalMuse = dRow.Item("CodeJournal").ToString.Trim
			' CInt and, further down, CDec throw when the column holds DBNull or non-numeric text.
			Me._NumBrouillardMuse = CInt(dRow.Item("NumBrouillard"))
			Me._MoisComptableMuse = dRow.Item("MoisComptable").ToString.Trim
			Me._LibelleEcritureMuse = dRow.Item("LibelleEcriture").ToString.Trim
			Me._CompteImputeMuse = dRow.Item("CompteImpute").ToString.Trim
			Me._LibelleCompteMuse = dRow.Item("LibelleCompte").ToString.Trim
			Me._CodeTiersMuse = dRow.Item("CodeTiers").ToString.Trim
			Me._LettrageMuse = dRow.Item("Lettrage").ToString.Trim

			'Le lettrage est structuré ainsi :
			'MOISCOMPTABLE-ANNEE-CODEJOURNAL-NUMTITRE
			cptlocal = Comptabilite.GetComptabilite("CAI")
			tabLettrage = Me._LettrageMuse.Split("-"c)

			If tabLettrage.Length <> 4 Then
				Throw New InvalidOperationException(
				 "Le lettrage '{0}' à la ligne '{1}' du fichier d'état des restes n'est pas conforme.".ToFormatInvariant(
				 Me._LettrageMuse, _
				 rowPosition + 1))
			Else

				' The year comes from part 2 and the number from part 4, parsed with the invariant
				' culture. A non-numeric part 4 makes Int32.Parse throw.
				Me._AnneeTitreMuse = New Annee(tabLettrage(1))
				Me._NumTitreMuse = Int32.Parse(tabLettrage(3), System.Globalization.CultureInfo.InvariantCulture)

				'Par 2013, Muse utilise un code comptable différent par établissement.
				'Les préfixes liés aux établissements sont : 67- > CAB   68- > CAH   99 -> CRA
				'conversion : n°titre Muse
				If Me._AnneeTitreMuse <= 2013 Then
					' The first two characters of part 4 pick the case. If the part has fewer than
					' two characters, Substring throws.
					Select Case tabLettrage(3).Substring(0, 2)

						Case "67"
							' A "67" title from 2013 gets no accounting (Nothing), while earlier
							' years get "CAB".
							cptlocal = If(Me._AnneeTitreMuse = 2013, Nothing, Comptabilite.GetComptabilite("CAB"))
							' Example: 6712345 − 6700000 = 12345. Replace removes every "67-" from
							' the third-party code, not only a leading one.
							Me._NumTitreMuse -= 6700000
							Me._CodeTiersMuse = Me._CodeTiersMuse.Replace("67-", "")

						Case "68"
							cptlocal = Comptabilite.GetComptabilite("CAH")
							Me._NumTitreMuse -= 6800000
							Me._CodeTiersMuse = Me._CodeTiersMuse.Replace("68-", "")

						Case "99"
							cptlocal = Comptabilite.GetComptabilite("CRA")
							Me._NumTitreMuse -= 9900000
							Me._CodeTiersMuse = Me._CodeTiersMuse.Replace("99-", "")
					End Select
				End If

				'En 2014 et 2015, Muse utilise un seul code "CAR" pour toutes les comptabilités
				If Me._AnneeTitreMuse = 2014 Or Me._AnneeTitreMuse = 2015 Then
					' In 2014 and 2015, only the "67" prefix is handled: the accounting becomes
					' "CAR" and the number is reduced, but the third-party code keeps its prefix.
					' Other prefixes keep "CAI" and the full number.
					Select Case tabLettrage(3).Substring(0, 2)
						Case "67"
							cptlocal = Comptabilite.GetComptabilite("CAR") 'une seule compta en 2014 et 2015
							Me._NumTitreMuse -= 6700000
					End Select
				End If

				' The parts are used as month (part 1), year, journal (part 3) and the adjusted
				' number, together with the accounting chosen above.
				Me._IdentifiantTitre = New IdentifiantTitreMuse(cptlocal, Me._EtablissementMuse, tabLettrage(0), _
				Me._AnneeTitreMuse, tabLettrage(2), Me._NumTitreMuse)

			End If


			Me._NatureTiersMuse = dRow.Item("NatureTiers").ToString.Trim
			Me._RaisonSocialeMuse = dRow.Item("RaisonSociale").ToString.Trim
			notation = dRow.Item("DtEcriture").ToString
			' "00/00/00" becomes 31 December of the title year, so title year 2012 gives
			' 31/12/2012. Any other text goes through CDate, which parses with the current
			' culture.
			Me._DtEcritureMuse = If(notation = "00/00/00", New Date(Me._AnneeTitreMuse.AnneeNumber, 12, 31), CDate(notation))
			Me._MontantDebitMuse = CDec(dRow.Item("Debit"))
			Me._MontantCreditMuse = CDec(dRow.Item("Credit"))
			' The stored level always starts at 0; MuseNiveauRelance derives the exposed value.
			Me._NiveauRelanceMuse = 0
			' A null column gives DateTime.MinValue, which equals an empty Date, so
			' MuseNiveauRelance reports 0 for it.
			Me._DateDerniereRelanceMuse = If(dRow.IsNull("DtDerniereRelance"), DateTime.MinValue, dRow.Item("DtDerniereRelance").ToString.Trim().ToDateOrDefault())
			Me._CommentaireRelanceMuse = If(dRow.IsNull("CommentaireRelance"), Nothing, dRow.Item("CommentaireRelance").ToString.Trim)
			notation = dRow.Item("Observations").ToString
			' A lone "*" means no observation and becomes Nothing. Other text is kept untrimmed.
			Me._ObservationsMuse = If((notation = "*"), Nothing, notation)

		End Sub

#End Region

#Region " Propriétés "

		''' <summary>
		''' Joins establishment, accounting, exercise (four-digit notation), journal and draft
		''' number (fixed 7-character string) with dashes.
		''' </summary>
		Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
			Get
				Return _
				 Me._EtablissementMuse & "-" & _
				 Me._ComptabiliteMuse & "-" & _
				 Me._ExerciceMuse.Notation4Chiffres & "-" & _
				 Me._CodeJournalMuse & "-" & _
				 Me._NumBrouillardMuse.ToNumberFixedString(7)
			End Get
		End Property

		Public Overrides ReadOnly Property TypeEntiteMetier() As String
			Get
				Return "Ligne d'état des restes Muse"
			End Get
		End Property

		'Le type réel de l'objet
		Private _ParentType As Type

		''' <summary>
		''' Set by FillEntityFromDataRow, rebuilt by the InternalCodeComptabilite setter and copied
		''' by IntegrerResteMuse.
		''' </summary>
		Private _IdentifiantTitre As IdentifiantTitreMuse

		Public ReadOnly Property IdentifiantTitre() As IdentifiantTitreMuse
			Get
				Return Me._IdentifiantTitre
			End Get
		End Property

		Private _InternalCodeComptabilite As String
		''' <summary>
		''' Setting the code also rebuilds the title identifier, but only when one already exists.
		''' Otherwise only the code is stored.
		''' </summary>
		Protected Property InternalCodeComptabilite() As String
			Get
				Return Me._InternalCodeComptabilite
			End Get
			Set(ByVal value As String)
				Me._InternalCodeComptabilite = value

				'Propager le changement
				If Me._IdentifiantTitre IsNot Nothing Then
					' Passes the accounting looked up from the new code, together with the
					' previous identifier, to IdentifiantTitreMuse.
					Me._IdentifiantTitre = New IdentifiantTitreMuse(Me.InternalComptabilite, Me._IdentifiantTitre)
				End If
			End Set
		End Property

		Protected ReadOnly Property InternalComptabilite() As Comptabilite
			Get
				' Looked up again on every read, so it always follows the current
				' _InternalCodeComptabilite.
				Return Comptabilite.GetComptabilite(Me._InternalCodeComptabilite)
			End Get
		End Property

		Private _EtablissementMuse As String

		Public ReadOnly Property MuseEtablissement() As String
			Get
				Return Me._EtablissementMuse
			End Get
		End Property

		Private _ComptabiliteMuse As String

		Public ReadOnly Property MuseComptabilite() As String
			Get
				Return Me._ComptabiliteMuse
			End Get
		End Property

		Private _ExerciceMuse As Annee

		Public ReadOnly Property MuseExercice() As Annee
			Get
				Return Me._ExerciceMuse
			End Get
		End Property

		Private _CodeJournalMuse As String

		Public ReadOnly Property MuseCodeJournal() As String
			Get
				Return Me._CodeJournalMuse
			End Get
		End Property

		Private _NumBrouillardMuse As Integer

		Public ReadOnly Property MuseNumeroBrouillard() As Integer
			Get
				Return Me._NumBrouillardMuse
			End Get
		End Property

		Private _MoisComptableMuse As String

		Public ReadOnly Property MuseMoisComptable() As String
			Get
				Return Me._MoisComptableMuse
			End Get
		End Property

		Private _LibelleEcritureMuse As String

		Public ReadOnly Property MuseLibelleEcriture() As String
			Get
				Return Me._LibelleEcritureMuse
			End Get
		End Property

		Private _CompteImputeMuse As String

		Public ReadOnly Property MuseCompteImpute() As String
			Get
				Return Me._CompteImputeMuse
			End Get
		End Property

		Private _LibelleCompteMuse As String

		Public ReadOnly Property MuseLibelleCompte() As String
			Get
				Return Me._LibelleCompteMuse
			End Get
		End Property

		Private _LettrageMuse As String

		Public ReadOnly Property MuseLettrage() As String
			Get
				Return Me._LettrageMuse
			End Get
		End Property

		Private _NumTitreMuse As Integer

		Public ReadOnly Property MuseNumeroTitre() As Integer
			Get
				Return Me._NumTitreMuse
			End Get
		End Property

		Private _AnneeTitreMuse As Annee

		Public ReadOnly Property MuseAnneeTitre() As Annee
			Get
				Return Me._AnneeTitreMuse
			End Get
		End Property

		Private _NatureTiersMuse As String

		Public ReadOnly Property MuseNatureTiers() As String
			Get
				Return Me._NatureTiersMuse
			End Get
		End Property

		Private _CodeTiersMuse As String

		Public ReadOnly Property MuseCodeTiers() As String
			Get
				Return Me._CodeTiersMuse
			End Get
		End Property

		Private _RaisonSocialeMuse As String

		Public ReadOnly Property MuseRaisonSociale() As String
			Get
				Return Me._RaisonSocialeMuse
			End Get
		End Property

		Private _DtEcritureMuse As Date

		Public ReadOnly Property MuseDateEcriture() As Date
			Get
				Return Me._DtEcritureMuse
			End Get
		End Property

		Private _MontantDebitMuse As Decimal

		Public ReadOnly Property MuseMontantDebit() As Decimal
			Get
				Return Me._MontantDebitMuse
			End Get
		End Property

		Private _MontantCreditMuse As Decimal

		Public ReadOnly Property MuseMontantCredit() As Decimal
			Get
				Return Me._MontantCreditMuse
			End Get
		End Property

		Private _NiveauRelanceMuse As Byte

		Public ReadOnly Property MuseNiveauRelance() As Byte
			Get
				' Raw 0 with a last-reminder date set gives 99, raw 0 without a date gives 0, and
				' raw 3 gives 3.
				If Me._NiveauRelanceMuse = 0 Then
					Return CByte(If(Me.MuseDateDerniereRelance = Nothing, 0, 99))
				Else
					Return Me._NiveauRelanceMuse
				End If
			End Get
		End Property

		Private _DateDerniereRelanceMuse As Date

		Public ReadOnly Property MuseDateDerniereRelance() As Date
			Get
				Return Me._DateDerniereRelanceMuse
			End Get
		End Property

		Private _CommentaireRelanceMuse As String

		Public ReadOnly Property MuseCommentaireRelance() As String
			Get
				Return Me._CommentaireRelanceMuse
			End Get
		End Property

		Private _ObservationsMuse As String

		Public ReadOnly Property MuseObservations() As String
			Get
				Return Me._ObservationsMuse
			End Get
		End Property

#Region " Fusion de restes "

		'Indique si le reste est composé de la fusion de plusieurs restes
		Friend ReadOnly Property EstFusionne() As Boolean
			Get
				'Un reste est considéré fusionné s'il contient...
				'                                    ...une collection de restes fusionnés qui dit...
				'                                            ...contenir au moins un reste fusionné
				Return (Me._RestesFusionnes IsNot Nothing) AndAlso (Me._RestesFusionnes.Count <> 0)

			End Get
		End Property

		Public ReadOnly Property EstRejetPrelevement() As Boolean
			Get
				If Me.EstFusionne Then
					' Example: two merged restes, one with debit 50 and one with credit 50, give a
					' balance of 0 and count as a rejected direct debit. Three restes, or an
					' unequal pair, do not.
					Dim soldeDeb As Decimal = Me.MontantCreditFusionne - Me.MontantDebitFusionne
					Return _
					 (Me._RestesFusionnes.Count = 2) And (soldeDeb = 0)
				Else
					Return False
				End If
			End Get
		End Property

		'Retourne le total des montants de débit des restes fusionnés
		Private ReadOnly Property MontantDebitFusionne() As Decimal
			Get
				' A missing or empty dictionary counts as 0, so non-merged restes add nothing to
				' Solde.
				If (Me._RestesFusionnes IsNot Nothing) AndAlso (Me._RestesFusionnes.Count <> 0) Then
					Return Me._RestesFusionnes.Values.Sum(Function(r) r.MuseMontantDebit)
				Else
					Return 0
				End If
			End Get
		End Property

		'Retourne le total des montants de crédit des restes fusionnés
		Private ReadOnly Property MontantCreditFusionne() As Decimal
			Get
				If (Me._RestesFusionnes IsNot Nothing) AndAlso (Me._RestesFusionnes.Count <> 0) Then
					Return Me._RestesFusionnes.Values.Sum(Function(r) r.MuseMontantCredit)
				Else
					Return 0
				End If
			End Get
		End Property

		'Stocke les restes qui sont fusionnés dans cette instance de reste pour créer un "super-reste" qui sert entre
		'autre à lier plusieurs opérations (reste + rejets)
		Private _RestesFusionnes As Dictionary(Of String, BaseResteMuse)

		'Calcule le solde du reste en prenant en compte ses rejets
		Public ReadOnly Property Solde() As Decimal
			Get
				' Example: own credit 0 and debit 100, plus merged credit 100 and debit 0, give 0
				' + 100 − 100 − 0 = 0.
				Return Me.MuseMontantCredit + _
						Me.MontantCreditFusionne - _
						Me.MuseMontantDebit - _
						Me.MontantDebitFusionne
			End Get
		End Property

#End Region

#End Region

#Region " Méthodes friend "

		''' <summary>
		''' Copies every report field from another reste, or clears them when it is Nothing.
		''' _ParentType and _RestesFusionnes are left as they are.
		''' </summary>
		Protected Sub IntegrerResteMuse(ByVal resMuse As BaseResteMuse)

			If resMuse Is Nothing Then

				' Strings are cleared to String.Empty; the identifier, the Annee values and the
				' accounting code are cleared to Nothing.
				Me._IdentifiantTitre = Nothing
				Me._InternalCodeComptabilite = Nothing
				Me._EtablissementMuse = String.Empty
				Me._ComptabiliteMuse = String.Empty
				Me._ExerciceMuse = Nothing
				Me._CodeJournalMuse = String.Empty
				Me._NumBrouillardMuse = 0
				Me._MoisComptableMuse = String.Empty
				Me._LibelleEcritureMuse = String.Empty
				Me._CompteImputeMuse = String.Empty
				Me._LibelleCompteMuse = String.Empty
				Me._LettrageMuse = String.Empty
				Me._NumTitreMuse = 0
				Me._AnneeTitreMuse = Nothing
				Me._NatureTiersMuse = String.Empty
				Me._CodeTiersMuse = String.Empty
				Me._RaisonSocialeMuse = String.Empty
				Me._DtEcritureMuse = Nothing
				Me._MontantDebitMuse = Nothing
				Me._MontantCreditMuse = Nothing
				Me._NiveauRelanceMuse = Nothing
				Me._DateDerniereRelanceMuse = Nothing
				Me._CommentaireRelanceMuse = String.Empty
				Me._ObservationsMuse = String.Empty

			Else

				'Identifiant du titre
				Me._IdentifiantTitre = resMuse.IdentifiantTitre
				' resMuse must carry a title identifier, because its CodeComptabilite is read
				' here.
				Me._InternalCodeComptabilite = resMuse.IdentifiantTitre.CodeComptabilite

				'Reste
				Me._EtablissementMuse = resMuse.MuseEtablissement
				Me._ComptabiliteMuse = resMuse.MuseComptabilite
				Me._ExerciceMuse = resMuse.MuseExercice
				Me._CodeJournalMuse = resMuse.MuseCodeJournal
				Me._NumBrouillardMuse = resMuse.MuseNumeroBrouillard
				Me._MoisComptableMuse = resMuse.MuseMoisComptable
				Me._LibelleEcritureMuse = resMuse.MuseLibelleEcriture
				Me._CompteImputeMuse = resMuse.MuseCompteImpute
				Me._LibelleCompteMuse = resMuse.MuseLibelleCompte
				Me._LettrageMuse = resMuse.MuseLettrage
				Me._NumTitreMuse = resMuse.MuseNumeroTitre
				Me._AnneeTitreMuse = resMuse.MuseAnneeTitre
				Me._NatureTiersMuse = resMuse.MuseNatureTiers
				Me._CodeTiersMuse = resMuse.MuseCodeTiers
				Me._RaisonSocialeMuse = resMuse.MuseRaisonSociale
				Me._DtEcritureMuse = resMuse.MuseDateEcriture
				Me._MontantDebitMuse = resMuse.MuseMontantDebit
				Me._MontantCreditMuse = resMuse.MuseMontantCredit
				' Copies the derived level, so a source with raw 0 and a reminder date stores 99
				' here.
				Me._NiveauRelanceMuse = resMuse.MuseNiveauRelance
				Me._DateDerniereRelanceMuse = resMuse.MuseDateDerniereRelance
				Me._CommentaireRelanceMuse = resMuse.MuseCommentaireRelance
				Me._ObservationsMuse = resMuse.MuseObservations

			End If

		End Sub

#End Region

	End Class

End Namespace
