' Defines the Quarelia editions for AdhesionPrelevementAutoQuarelia and
' AvenantPrelevementAutoQuarelia (Cheptel third parties), per-category auto-debit notices for
' invoices and cotisations, a receipt base, and the bovine annual cotisation call. Most classes
' pass one year-bound document group to a single-group base constructor and filter candidates in
' CheckElementValidity. Each override rejects by its own criteria first and defers to the base
' rules through MyBase only when those pass. LoadEntity maps an edit history record, cast to
' EditHistoFact, back to a Tiers, the linked invoice or its cotisation. CotisationBovineQuarelia
' instead picks its groups per edition mode and year, and adds mass search, response tracking and
' reminder operations.
Imports Lordaren.Elevage.QuareliaGlobals
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions.GroupeDocuments
Imports Lordaren.Facturation.Editions.GroupeDocuments.Quarelia
Imports Lordaren.Facturation.Editions
Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Sql.DAL

Namespace Editions.Publipostages.Quarelia
	''' <summary>
	''' Classe d'édition AdhesionPrelevementAutoQuarelia
	''' </summary>
	Public NotInheritable Class AdhesionPrelevementAutoQuarelia
		Inherits ElevageFacturationBaseMonoGroupPublipostage(Of InterServices.Objets.Tiers)
		Implements IEditionPonctuelle(Of InterServices.Objets.Tiers)

		''' <summary>
		''' The Obsolete attribute makes any direct call to this parameterless constructor a compile
		''' warning; it still yields a usable instance by chaining to the year constructor with a
		''' fixed year.
		''' </summary>
		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		''' <summary>
		''' Builds the Grp_AdhesionPrelAuto group for the given year and hands it to the
		''' single-group base constructor; this class sets up no other group.
		''' </summary>
		Public Sub New(ByVal annee As Annee)
			MyBase.New(New Grp_AdhesionPrelAuto(annee))
		End Sub

		''' <summary>
		''' Turns an edit history record back into the Tiers it was printed for; the record must be
		''' an EditHistoFact, since CType on any other IEditHisto implementation throws
		''' InvalidCastException.
		''' </summary>
		Protected Overrides Function LoadEntity(edit As IEditHisto) As InterServices.Objets.Tiers

			If edit Is Nothing Then
				Throw New ArgumentNullException("edit")
			End If

			Return CType(edit, EditHistoFact).Tiers

		End Function

		''' <summary>
		''' True here, as in AvenantPrelevementAutoQuarelia and BaseRecu, whereas both auto-debit
		''' notice bases return False.
		''' </summary>
		Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
			Get
				Return True
			End Get
		End Property

		''' <summary>
		''' Single-item entry point from IEditionPonctuelle; the Tiers goes unchanged to the base's
		''' internal add, with no local checks.
		''' </summary>
		Public Sub AjouterElement(entity As Tiers) Implements IEditionPonctuelle(Of Tiers).AjouterElement

			MyBase.InternalAjouterElement(entity)

		End Sub

		''' <summary>
		''' Accepts only Tiers whose number has type Cheptel; any other type returns False without
		''' running the base rules, while a null argument throws instead of returning False.
		''' </summary>
		Protected Overrides Function CheckElementValidity(entity As Tiers) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			If entity.NumeroTiers.TypeTiers <> TypeTiersEnum.Cheptel Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity)

		End Function

		''' <summary>
		''' Removal counterpart of AjouterElement, again forwarding the Tiers with no local checks.
		''' </summary>
		Public Sub SupprimerElement(entity As Tiers) Implements IEditionPonctuelle(Of Tiers).SupprimerElement

			MyBase.InternalSupprimerElement(entity)

		End Sub

	End Class

	''' <summary>
	''' Classe d'édition AvenantPrelevementAutoQuarelia
	''' </summary>
	Public NotInheritable Class AvenantPrelevementAutoQuarelia
		Inherits ElevageFacturationBaseMonoGroupPublipostage(Of AdhesionPrelAuto)
		Implements IEditionPonctuelle(Of AdhesionPrelAuto)

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		''' <summary>
		''' Uses the Grp_AvenantPrelAuto group; the elements handled here are AdhesionPrelAuto
		''' records rather than Tiers.
		''' </summary>
		Public Sub New(ByVal annee As Annee)
			MyBase.New(New Grp_AvenantPrelAuto(annee))
		End Sub

		''' <summary>
		''' Reports that this edition offers no reprint, unlike CotisationBovineQuarelia.
		''' </summary>
		Public Overrides ReadOnly Property HasReedition As Boolean
			Get
				Return False
			End Get
		End Property

		Protected Overrides Function LoadEntity(edit As IEditHisto) As AdhesionPrelAuto
			Throw New NotImplementedException("La fonction LoadEntity(<edit>) n'est pas implémentée.")
		End Function

		Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
			Get
				Return True
			End Get
		End Property

		Public Sub AjouterElement(entity As AdhesionPrelAuto) Implements IEditionPonctuelle(Of AdhesionPrelAuto).AjouterElement

			MyBase.InternalAjouterElement(entity)

		End Sub

		''' <summary>
		''' Two local gates run in order before the base rules: the record's third-party number must
		''' be of type Cheptel, then the record must be active. An active record of another type
		''' fails the first test; an inactive Cheptel record fails the second.
		''' </summary>
		Protected Overrides Function CheckElementValidity(entity As AdhesionPrelAuto) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			If entity.NumeroTiers.TypeTiers <> TypeTiersEnum.Cheptel Then

				Return False

			End If

			If Not entity.EstActif Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity)

		End Function

		Public Sub SupprimerElement(entity As AdhesionPrelAuto) Implements IEditionPonctuelle(Of AdhesionPrelAuto).SupprimerElement

			MyBase.InternalSupprimerElement(entity)

		End Sub

	End Class

	''' <summary>
	''' Classe d'édition AvisPrelevementAutoBovin
	''' </summary>
	Public NotInheritable Class AvisPrelevementAutoBovin
		Inherits BaseAvisPrelevementAuto

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		''' <summary>
		''' Each notice subclass supplies its own year-bound Facture group, which
		''' BaseAvisPrelevementAuto's protected constructor forwards unchanged.
		''' </summary>
		Public Sub New(ByVal annee As Annee)

			MyBase.New(New Grp_AvisPrelevementAuto_Bovin(annee))

		End Sub

		Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			' Passes only invoices in category "IPGBO" with a null or empty TypeSpecial. For
			' example, "IPGBO" with an empty type goes on, but "IPGBO" with TypeSpecial "COBO"
			' returns False. The non-short-circuit Or evaluates both sides every time.
			If entity.Prestation.CodeCategorie <> "IPGBO" Or Not String.IsNullOrEmpty(entity.Prestation.TypeSpecial) Then

				Return False

			End If

			' The call reaches BaseAvisPrelevementAuto.CheckElementValidity only after the local
			' filter passes; that method adds the invoice type, year and notice date checks.
			Return MyBase.CheckElementValidity(entity)

		End Function

	End Class

	''' <summary>
	''' Classe d'édition AvisPrelevementAutoCotisationBovine
	''' </summary>
	Public NotInheritable Class AvisPrelevementAutoCotisationBovine
		Inherits BaseAvisPrelevementAutoCotisation

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		''' <summary>
		''' Same pattern as the invoice notices, but the group is typed on Cotisation and goes to
		''' BaseAvisPrelevementAutoCotisation.
		''' </summary>
		Public Sub New(ByVal annee As Annee)

			MyBase.New(New Grp_AvisPrelevementAuto_CotisationBovin(annee))

		End Sub

		Protected Overrides Function CheckElementValidity(entity As Cotisation) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			' The two tests are joined by And, so an element is rejected only when both differ.
			' For example, category "DIVER" with TypeSpecial "COBO" passes, while "DIVER" with an
			' empty type returns False.
			If entity.Prestation.CodeCategorie <> "IPGBO" And entity.Prestation.TypeSpecial <> "COBO" Then

				Return False

			End If

			' Hands the cotisation to BaseAvisPrelevementAutoCotisation for the invoice type, year
			' and notice date checks.
			Return MyBase.CheckElementValidity(entity)

		End Function

	End Class

	''' <summary>
	''' Classe d'édition AvisPrelevementAutoCotisationOC
	''' </summary>
	Public NotInheritable Class AvisPrelevementAutoCotisationOC
		Inherits BaseAvisPrelevementAutoCotisation

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		Public Sub New(ByVal annee As Annee)

			MyBase.New(New Grp_AvisPrelevementAuto_CotisationOC(annee))

		End Sub

		Protected Overrides Function CheckElementValidity(entity As Cotisation) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			' Keys on the special type alone, so any category passes as long as TypeSpecial equals
			' "COOC". VB string comparison treats a null TypeSpecial like an empty string, so a
			' null value is rejected.
			If entity.Prestation.TypeSpecial <> "COOC" Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity)

		End Function

	End Class

	''' <summary>
	''' Classe d'édition AvisPrelevementAutoDivers
	''' </summary>
	Public NotInheritable Class AvisPrelevementAutoDivers
		Inherits BaseAvisPrelevementAuto

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		Public Sub New(ByVal annee As Annee)

			MyBase.New(New Grp_AvisPrelevementAuto_Divers(annee))

		End Sub

		Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			' Selects by category "DIVER" alone; unlike AvisPrelevementAutoBovin, TypeSpecial is
			' not consulted.
			If entity.Prestation.CodeCategorie <> "DIVER" Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity)

		End Function

	End Class

	''' <summary>
	''' Classe d'édition AvisPrelevementAutoOvinCaprin
	''' </summary>
	Public NotInheritable Class AvisPrelevementAutoOvinCaprin
		Inherits BaseAvisPrelevementAuto

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		Public Sub New(ByVal annee As Annee)

			MyBase.New(New Grp_AvisPrelevementAuto_OvinCaprin(annee))

		End Sub

		Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			' Only category "IPGOC" qualifies; any other code is rejected before the shared
			' invoice rules.
			If entity.Prestation.CodeCategorie <> "IPGOC" Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity)

		End Function

	End Class

	''' <summary>
	''' Classe d'édition AvisPrelevementAutoPorcins
	''' </summary>
	Public NotInheritable Class AvisPrelevementAutoPorcins
		Inherits BaseAvisPrelevementAuto

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		Public Sub New(ByVal annee As Annee)

			MyBase.New(New Grp_AvisPrelevementAuto_Porcins(annee))

		End Sub

		Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			' Only category "IPGPO" qualifies; everything else is rejected before the shared
			' invoice rules.
			If entity.Prestation.CodeCategorie <> "IPGPO" Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity)

		End Function

	End Class

	''' <summary>
	''' Classe d'édition AvisPrelevementAutoAnalyseFourrage
	''' </summary>
	Public NotInheritable Class AvisPrelevementAutoAnalyseFourrage
		Inherits BaseAvisPrelevementAuto

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		Public Sub New(ByVal annee As Annee)

			MyBase.New(New Grp_AvisPrelevementAuto_AnalyseFourrage(annee))

		End Sub

		Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			' Only category "ANFOU" qualifies for this notice.
			If entity.Prestation.CodeCategorie <> "ANFOU" Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity)

		End Function

	End Class

	''' <summary>
	''' Classe d'édition AvisPrelevementAutoAnalysesAdn
	''' </summary>
	Public NotInheritable Class AvisPrelevementAutoAnalysesAdn
		Inherits BaseAvisPrelevementAuto

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		Public Sub New(ByVal annee As Annee)

			MyBase.New(New Grp_AvisPrelevementAuto_AnalysesAdn(annee))

		End Sub

		Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			' Only category "ECBOV" qualifies for this notice.
			If entity.Prestation.CodeCategorie <> "ECBOV" Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity)

		End Function

	End Class

	''' <summary>
	''' Classe d'édition AvisPrelevementAutoControleMat
	''' </summary>
	Public NotInheritable Class AvisPrelevementAutoControleMat
		Inherits BaseAvisPrelevementAuto

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		Public Sub New(ByVal annee As Annee)

			MyBase.New(New Grp_AvisPrelevementAuto_ControleMat(annee))

		End Sub

		Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			' Only category "CMAT" qualifies for this notice.
			If entity.Prestation.CodeCategorie <> "CMAT" Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity)

		End Function

	End Class

	''' <summary>
	''' Classe d'édition AvisPrelevementAutoControlePerfViande
	''' </summary>
	Public NotInheritable Class AvisPrelevementAutoControlePerfViande
		Inherits BaseAvisPrelevementAuto

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		Public Sub New(ByVal annee As Annee)

			MyBase.New(New Grp_AvisPrelevementAuto_ControlePerfViande(annee))

		End Sub

		Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			' Only category "CPVIA" qualifies for this notice.
			If entity.Prestation.CodeCategorie <> "CPVIA" Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity)

		End Function

	End Class

	''' <summary>
	''' Classe d'édition AvisPrelevementAutoControleLaitier
	''' </summary>
	Public NotInheritable Class AvisPrelevementAutoControleLaitier
		Inherits BaseAvisPrelevementAuto

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		Public Sub New(ByVal annee As Annee)

			MyBase.New(New Grp_AvisPrelevementAuto_ControleLaitier(annee))

		End Sub

		Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			' Only category "CLAIT" qualifies for this notice.
			If entity.Prestation.CodeCategorie <> "CLAIT" Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity)

		End Function

	End Class

	''' <summary>
	''' Classe d'édition AvisPrelevementAutoControleCroissanceOvins
	''' </summary>
	Public NotInheritable Class AvisPrelevementAutoControleCroissanceOvins
		Inherits BaseAvisPrelevementAuto

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		Public Sub New(ByVal annee As Annee)

			MyBase.New(New Grp_AvisPrelevementAuto_ControleCroissanceOvins(annee))

		End Sub

		Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			' Only category "CCOVI" qualifies for this notice.
			If entity.Prestation.CodeCategorie <> "CCOVI" Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity)

		End Function

	End Class

	''' <summary>
	''' Classe d'édition BaseAvisPrelevementAuto
	''' </summary>
	Public MustInherit Class BaseAvisPrelevementAuto
		Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Facture)
		Implements IEditionPonctuelle(Of Facture) ' Pour l'impression à l'unité

		''' <summary>
		''' L'impression est fait au format PDF. Il n'est pas possible de faire autant de copies.
		''' </summary>
		Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement As Boolean
			Get
				Return True
			End Get
		End Property

		''' <summary>
		''' Protected, so only the category subclasses can construct it, each passing its own
		''' Facture group.
		''' </summary>
		Protected Sub New(uniqueGroup As FacturationBaseGroupeDocument(Of Facture))

			MyBase.New(uniqueGroup)

		End Sub

		''' <summary>
		''' Maps the history record to its LinkedFacture; a record that is not an EditHistoFact
		''' throws InvalidCastException.
		''' </summary>
		Protected Overrides Function LoadEntity(edit As IEditHisto) As Facture

			If edit Is Nothing Then
				Throw New ArgumentNullException("edit")
			End If

			Return CType(edit, EditHistoFact).LinkedFacture

		End Function

		Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
			Get
				' False here, so notice editions do not offer document choice, unlike the
				' Adhesion, Avenant and receipt editions.
				Return False
			End Get
		End Property

		Public Sub AjouterElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement

			MyBase.InternalAjouterElement(entity)

		End Sub

		''' <summary>
		''' Holds the rules shared by every invoice notice, applied after the subclass's category
		''' filter. The invoice must have type "P", the same two-digit year as the edition, and no
		''' notice edition date; only if all three hold does the base's own validity decide.
		''' </summary>
		Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			If entity.TypeFacture <> "P" Then

				Return False
				
			End If
			
			' Compares two-digit year notations. An invoice of 2011 in a 2012 edition gives
			' different notations and is rejected; an invoice of 2012 passes.
			If entity.Annee.Notation2Chiffres <> Me.Annee.Notation2Chiffres Then
				
				Return False
				
			End If
			
			' For a Date value, comparing with Nothing means comparing with the default date, so
			' an invoice whose DateEditionAvisPrelevement holds any other date is excluded.
			If entity.DateEditionAvisPrelevement <> Nothing Then
				
				Return False
				
			End If

			Return MyBase.CheckElementValidity(entity)
			
		End Function

		Public Sub SupprimerElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).SupprimerElement

			MyBase.InternalSupprimerElement(entity)

		End Sub

	End Class

	''' <summary>
	''' Classe d'édition BaseAvisPrelevementAutoCotisation
	''' </summary>
	Public MustInherit Class BaseAvisPrelevementAutoCotisation
		Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Cotisation)
		Implements IEditionPonctuelle(Of Cotisation), IEditionPonctuelle(Of Facture) ' Pour l'impression à l'unité

		''' <summary>
		''' The group is typed on Cotisation. The Facture overloads below convert each invoice to
		''' its ComplementCotisation, so both implemented interfaces feed the base add and remove
		''' with a Cotisation.
		''' </summary>
		Protected Sub New(uniqueGroup As FacturationBaseGroupeDocument(Of Cotisation))

			MyBase.New(uniqueGroup)

		End Sub

		Protected Overrides Function LoadEntity(edit As IEditHisto) As Cotisation

			If edit Is Nothing Then
				Throw New ArgumentNullException("edit")
			End If

			If edit Is Nothing Then
				Throw New ArgumentNullException("edit")
			End If

			' Reaches the cotisation through the linked invoice's ComplementCotisation; the record
			' must be an EditHistoFact or the cast throws.
			Return CType(edit, EditHistoFact).LinkedFacture.ComplementCotisation

		End Function

		Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
			Get
				Return False
			End Get
		End Property
		Public Sub AjouterElement(entity As Cotisation) Implements IEditionPonctuelle(Of Cotisation).AjouterElement

			MyBase.InternalAjouterElement(entity)

		End Sub
		''' <summary>
		''' Applies the same three rules as BaseAvisPrelevementAuto, read from the cotisation:
		''' TypeFacture and Annee come directly from it, and the notice date comes from its parent
		''' Facture.
		''' </summary>
		Protected Overrides Function CheckElementValidity(entity As Cotisation) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			If entity.TypeFacture <> "P" Then

				Return False

			End If

			If entity.Annee.Notation2Chiffres <> Me.Annee.Notation2Chiffres Then

				Return False

			End If
			
			' The notice date lives on the owning Facture, so entity.Facture must be set, or this
			' line throws NullReferenceException.
			If entity.Facture.DateEditionAvisPrelevement <> Nothing Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity)

		End Function
		Public Sub SupprimerElement(entity As Cotisation) Implements IEditionPonctuelle(Of Cotisation).SupprimerElement

			MyBase.InternalSupprimerElement(entity)

		End Sub
		''' <summary>
		''' Lets callers pass an invoice through IEditionPonctuelle(Of Facture); only the invoice's
		''' ComplementCotisation is passed to the base add.
		''' </summary>
		Public Sub AjouterElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			MyBase.InternalAjouterElement(entity.ComplementCotisation)

		End Sub
		''' <summary>
		''' Declared Overloads rather than Overrides, so this Facture version runs only when called
		''' directly with a Facture. It repeats the invoice-level rules, then calls MyBase, which
		''' bypasses this class's Cotisation override.
		''' </summary>
		Protected Overloads Function CheckElementValidity(entity As Facture) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			If entity.TypeFacture <> "P" Then

				Return False

			End If

			If entity.Annee.Notation2Chiffres <> Me.Annee.Notation2Chiffres Then

				Return False

			End If

			If entity.DateEditionAvisPrelevement <> Nothing Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity.ComplementCotisation)

		End Function
		''' <summary>
		''' Removal counterpart that hands the invoice's ComplementCotisation to the base removal.
		''' The invoice must therefore expose the same cotisation object that was added for the
		''' removal to match it.
		''' </summary>
		Public Sub SupprimerElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).SupprimerElement

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			MyBase.InternalSupprimerElement(entity.ComplementCotisation)

		End Sub

	End Class

	''' <summary>
	''' Classe d'édition BaseRecu
	''' </summary>
	Public MustInherit Class BaseRecu
		Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Facture)
		Implements IEditionPonctuelle(Of Facture)

		''' <summary>
		''' Protected, so only subclasses supply the receipt's Facture group.
		''' </summary>
		Protected Sub New(uniqueGroup As FacturationBaseGroupeDocument(Of Facture))

			MyBase.New(uniqueGroup)

		End Sub


		''' <summary>
		''' L'impression est fait au format PDF. Il n'est pas possible de faire autant de copies.
		''' </summary>
		Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement As Boolean
			Get
				Return True
			End Get
		End Property

		Protected Overrides Function LoadEntity(edit As IEditHisto) As Facture

			If edit Is Nothing Then
				Throw New ArgumentNullException("edit")
			End If

			If edit Is Nothing Then
				Throw New ArgumentNullException("edit")
			End If

			Return CType(edit, EditHistoFact).LinkedFacture

		End Function

		''' <summary>
		''' Receipts allow document choice, unlike the two auto-debit notice bases.
		''' </summary>
		Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
			Get
				Return True
			End Get
		End Property

		Public Sub AjouterElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement

			MyBase.InternalAjouterElement(entity)

		End Sub

		''' <summary>
		''' Mirrors the notice rules, but with invoice type "R" and DateEditionRecu in place of the
		''' notice date. For example, a type "P" invoice returns False before the year test is
		''' reached.
		''' </summary>
		Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean

			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If

			If entity.TypeFacture <> "R" Then

				Return False

			End If

			If entity.Annee.Notation2Chiffres <> Me.Annee.Notation2Chiffres Then

				Return False

			End If

			' An invoice with a receipt edition date other than the default is excluded.
			If entity.DateEditionRecu <> Nothing Then

				Return False

			End If

			Return MyBase.CheckElementValidity(entity)

		End Function

		Public Sub SupprimerElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).SupprimerElement

			MyBase.InternalSupprimerElement(entity)

		End Sub

	End Class

	''' <summary>
	''' Classe d'édition CotisationBovineQuarelia
	''' </summary>
	Public NotInheritable Class CotisationBovineQuarelia
		Inherits ElevageFacturationBasePublipostage(Of Cotisation)
		Implements IEditionMasseCotisationElevage, ISuiviReponse, IEditionRelance

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		''' <summary>
		''' Unlike the single-group editions, the base receives only the year; the groups are added
		''' later in OnLoadingGroupeDocuments.
		''' </summary>
		Public Sub New(ByVal annee As Annee)
			MyBase.New(annee)
		End Sub

		Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement As Boolean
			Get
				Return True 'Seul moyen pour faire un recto-verso
			End Get
		End Property

		Public Overrides ReadOnly Property HasReedition As Boolean
			Get
				Return True
			End Get
		End Property

		Public Overrides ReadOnly Property CodeModele As Integer
			Get
				' The same model code is passed to CotisationCollection.LoadForEdition in
				' RechercheEditMasse, so the mass search is scoped by this value.
				Return 20101
			End Get
		End Property

		Public Overrides ReadOnly Property ShowInList As Boolean
			Get
				Return True
			End Get
		End Property

		Public Overrides ReadOnly Property Titre As String
			Get
				Return "Bovins - Appel Cotisation Annuelle"
			End Get
		End Property

		Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
			Get
				Return True
			End Get
		End Property

		''' <summary>
		''' Returns the cotisation of the linked invoice; the record must be an EditHistoFact or the
		''' cast throws.
		''' </summary>
		Protected Overrides Function LoadEntity(edit As IEditHisto) As Cotisation

			If edit Is Nothing Then
				Throw New ArgumentNullException("edit")
			End If

			Return CType(edit, EditHistoFact).LinkedFacture.ComplementCotisation

		End Function

		''' <summary>
		''' Chooses the document groups per mode after the base has run. Normal and Restreint print
		''' the cotisation group, and from 2010 the bovine auto-debit notice group too. Duplicata
		''' and DuplicataRestreint print only Grp_CotisationBovine_Rappel. Any other mode clears the
		''' list, including anything the base added.
		''' </summary>
		Protected Overrides Sub OnLoadingGroupeDocuments(e As LoadingGroupeDocumentsEventArgs(Of Objets.Cotisation))

			MyBase.OnLoadingGroupeDocuments(e)

			If e Is Nothing Then
				Throw New ArgumentNullException("e")
			End If

			If e.Mode = ModeEditionDocument.Normal Or e.Mode = ModeEditionDocument.Restreint Then

				'*	Groupe 1
				'***************
				e.Groupes.Add(New Grp_CotisationBovine(Me.Annee))
				' For example, year 2009 yields one group and 2012 yields two.
				If Me.Annee >= 2010 Then
					e.Groupes.Add(New Grp_AvisPrelevementAuto_CotisationBovin(Me.Annee))
				End If

			ElseIf e.Mode = ModeEditionDocument.Duplicata Or e.Mode = ModeEditionDocument.DuplicataRestreint Then

				'*	Groupe 1
				'***************
				e.Groupes.Add(New Grp_CotisationBovine_Rappel(Me.Annee))

			Else

				'*	Rien d'autre d'autorisé
				'*
				e.Groupes.Clear()

			End If

		End Sub

		Protected Overrides Sub PromptUserBeforePrinterChoice(mode As ModeEditionDocument)

			' Warns about duplex printers in two cases: year 2010 outside the Normal and Restreint
			' modes, and any later year in every mode. Year 2009 never warns. For example, 2010 in
			' Duplicata warns, 2010 in Normal does not, and 2012 in Normal does. The base prompt
			' always runs afterwards.
			If Me.Annee = 2010 And (mode <> ModeEditionDocument.Normal And mode <> ModeEditionDocument.Restreint) Then

				GallaTor.UI.Core.UserMessage.MessageWarning("ATTENTION !", "Pour réaliser cette impression, veuillez choisir une imprimante configurée en Recto/Verso")

			End If

			If Me.Annee > 2010 Then

				GallaTor.UI.Core.UserMessage.MessageWarning("ATTENTION !", "Pour réaliser cette impression, veuillez choisir une imprimante configurée en Recto/Verso")

			End If

			MyBase.PromptUserBeforePrinterChoice(mode)

		End Sub

		Public Overrides ReadOnly Property Annees As AnneeCollection
			Get
				' Years offered for this edition, built by Annee.GetAnnees from 2009 to 2013.
				Return Annee.GetAnnees(2009, 2013)
			End Get
		End Property

		Public Overrides ReadOnly Property CodeOrganisme As String
			Get
				' Organism code taken from the shared QuareliaGlobals constant.
				Return Lordaren.Elevage.QuareliaGlobals.ServiceElevageQuarelia
			End Get
		End Property

		Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
			Get
				Return TypeDocEdit.AppelCotisationBovin
			End Get
		End Property

		''' <summary>
		''' Runs the mass search in order: it sets the wait cursor and a status message, then loads
		''' the cotisations for this model code and filters. It passes them to the base result
		''' handler, then restores the cursor and clears the status. A null typeCotis throws before
		''' any UI change.
		''' </summary>
		Public Sub RechercheEditMasse(maxRecords As Integer, typeCotis As TypeCotisation, dept As Departement, mode As UIWorkers.ModeRechercheMasse, estAdherantHcp As Boolean, estAdherantCpl As Boolean, estAdherantCpv As Boolean, estAdherantCplv As Boolean) Implements IEditionMasseCotisationElevage.RechercheEditMasse

			If typeCotis Is Nothing Then
				Throw New ArgumentNullException("typeCotis")
			End If

			MyBase.ParentCursorSetHourglass()
			MyBase.ParentStatusSetInfo(GallaTor.UI.Core.FormIcons.Loupe, "Recherche des cotisations restant à éditer en masse ...")

			Dim list As Objets.CotisationCollection = Objets.CotisationCollection.LoadForEdition(maxRecords, CodeModele, typeCotis, dept, mode, estAdherantCpl, estAdherantCpv, estAdherantHcp, estAdherantCplv)

			MyBase.InternalRechercheMasseResult(list)

			MyBase.ParentCursorSetDefaut()
			MyBase.ParentResetAllStatusInfo()

		End Sub

		''' <summary>
		''' This member and the response tracking and reminder members below all delegate directly
		''' to the base's internal implementations with no added checks.
		''' </summary>
		Public Sub EnregistreReponse(codeReponse As String) Implements ISuiviReponse.EnregistreReponse

			MyBase.InternalEnregistreReponse(codeReponse)

		End Sub

		Public Sub RechercheNonReponse(dept As Departement) Implements ISuiviReponse.RechercheNonReponse

			MyBase.InternalFacturationRechercheNonReponse(dept)

		End Sub

		Public Sub RechercheRelance(maxRecords As Integer, nbJoursDernierEnvoi As Integer) Implements IEditionRelance.RechercheRelance

			Me.InternalFacturationRechercheRelance(maxRecords, nbJoursDernierEnvoi)

		End Sub

		Public Sub AjouterElementRelance(edit As BaseEditHisto) Implements IEditionRelance.AjouterElementRelance

			Me.InternalAjouterElementRelance(edit)

		End Sub

		Public Sub SupprimerElementRelance(edit As BaseEditHisto) Implements IEditionRelance.SupprimerElementRelance

			Me.InternalSupprimerElementRelance(edit)

		End Sub

	End Class

End Namespace
