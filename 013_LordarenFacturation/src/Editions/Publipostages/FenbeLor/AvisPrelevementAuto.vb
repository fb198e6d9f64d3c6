' Builds the FenbeLor mailings for auto-debit notices, receipts and annual livestock cotisation
' calls. Each notice class hands one fixed document group to its base class. Its
' CheckElementValidity override first filters on the prestation's category or special type, then
' uses MyBase to reach the shared rules on invoice type, year and notice date. Factures and
' cotisations can be added to or removed from these editions one at a time. The cotisation call
' classes instead pick their document groups by edition mode in OnLoadingGroupeDocuments. They
' fill their work list through RechercheEditMasse, and the bovine and ovine/caprine calls also
' pass response tracking and reminders to their base.
#Region "Imports"

Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Facturation.Editions.GroupeDocuments.FenbeLor
Imports Lordaren.Elevage


#End Region

#Region "Avis prélèvement auto contrôle Mat"

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Facture-based auto-debit notice limited to prestations of category "CMAT". Every other rule
    ''' comes from BaseAvisPrelevementAuto, and the single group it prints is
    ''' Grp_AvisPrelevementAuto_ControleMat for the given year.
    ''' </summary>
    Public NotInheritable Class AvisPrelevementAutoControleMat
        Inherits BaseAvisPrelevementAuto


#Region "Constructeur"

        ''' <summary>
        ''' The parameterless constructor chains to the year constructor with Annee(1950). The
        ''' Obsolete attribute flags every direct call, so code that builds this edition by hand
        ''' should pass the real edition year.
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            ' The year goes into the one document group that this mono-group publipostage
            ' receives; the class builds no other group.
            MyBase.New(New Grp_AvisPrelevementAuto_ControleMat(annee))
        End Sub

#End Region

#Region "Méthodes privées"

        ''' <summary>
        ''' The category is tested before the base rules. A facture whose category is "CPVIA"
        ''' returns False at once, and its type, year and notice date are never looked at. A facture
        ''' of category "CMAT" gets whatever BaseAvisPrelevementAuto decides.
        ''' </summary>
        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            ' A null entity throws instead of returning False, so callers must filter out Nothing
            ' before asking.
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            ' The category must equal the code exactly; an empty or different category ends the
            ' check here.
            If entity.Prestation.CodeCategorie <> "CMAT" Then
                Return False

            Else
                Return MyBase.CheckElementValidity(entity)
            End If
        End Function

#End Region

    End Class

End Namespace

#End Region

#Region "Avis prélèvement auto contrôle Performance viande"

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Same shape as the CMAT notice, but it keeps only prestations of category "CPVIA" and prints
    ''' Grp_AvisPrelevementAuto_ControlePerfViande.
    ''' </summary>
    Public NotInheritable Class AvisPrelevementAutoControlePerfViande
        Inherits BaseAvisPrelevementAuto


#Region "Constructeur"

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            ' The year flows into the performance-viande notice group, which is the only group
            ' this edition owns.
            MyBase.New(New Grp_AvisPrelevementAuto_ControlePerfViande(annee))
        End Sub

#End Region

#Region "Méthodes privées"

        ''' <summary>
        ''' Category filter first, then the shared facture rules. A CPVIA facture of the wrong year
        ''' passes this test and is then refused by the base year comparison.
        ''' </summary>
        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            If entity.Prestation.CodeCategorie <> "CPVIA" Then
                Return False

            Else
                Return MyBase.CheckElementValidity(entity)
            End If
        End Function

#End Region

    End Class

End Namespace

#End Region

#Region "Avis prélèvement auto cotisation bovine"

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Notice for bovine cotisations. Because it derives from BaseAvisPrelevementAutoCotisation, it
    ''' can take a Cotisation directly or a Facture that is mapped to its ComplementCotisation.
    ''' </summary>
    Public NotInheritable Class AvisPrelevementAutoCotisationBovine
        Inherits BaseAvisPrelevementAutoCotisation


#Region "Constructeur"

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            ' Grp_AvisPrelevementAuto_CotisationBovin is also one of the groups that
            ' CotisationBovine adds for its first-mode editions.
            MyBase.New(New Grp_AvisPrelevementAuto_CotisationBovin(annee))
        End Sub

#End Region

#Region "Méthodes privées"

        Protected Overrides Function CheckElementValidity(entity As Cotisation) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            ' "And" evaluates both sides and rejects only when both differ. A cotisation passes
            ' this filter if either its category is IPGBO or its special type is
            ' COBO.
            If entity.Prestation.CodeCategorie <> "IPGBO" And _
               entity.Prestation.TypeSpecial <> "COBO" Then
                Return False

            Else
                ' Reached, for example, by category IPGOC with special type COBO, or by category
                ' IPGBO with any special type. The base then applies its type, year and
                ' facture-date rules.
                Return MyBase.CheckElementValidity(entity)
            End If
        End Function

#End Region

    End Class

End Namespace

#End Region

#Region "Avis prélèvement auto cotisation OC"

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Notice for ovine/caprine cotisations. It filters on the prestation's special type alone,
    ''' never on its category.
    ''' </summary>
    Public NotInheritable Class AvisPrelevementAutoCotisationOC
        Inherits BaseAvisPrelevementAutoCotisation


#Region "Constructeur"

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(New Grp_AvisPrelevementAuto_CotisationOC(annee))
        End Sub

#End Region

#Region "Méthodes privées"

        Protected Overrides Function CheckElementValidity(entity As Cotisation) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            ' Unlike the bovine filter, the category plays no part. A cotisation whose TypeSpecial
            ' is "COOC" reaches the base checks whatever its CodeCategorie is, and any other
            ' special type is refused.
            If entity.Prestation.TypeSpecial <> "COOC" Then
                Return False

            Else
                Return MyBase.CheckElementValidity(entity)
            End If
        End Function

#End Region

    End Class

End Namespace

#End Region

#Region "Avis prélèvement auto divers"

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Facture-based notice kept to prestations of category "DIVER", printed through
    ''' Grp_AvisPrelevementAuto_Divers.
    ''' </summary>
    Public NotInheritable Class AvisPrelevementAutoDivers
        Inherits BaseAvisPrelevementAuto


#Region "Constructeur"

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(New Grp_AvisPrelevementAuto_Divers(annee))
        End Sub

#End Region

#Region "Méthodes privées"

        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            ' Only "DIVER" passes; factures of the other categories handled in this file go to
            ' their own notice classes.
            If entity.Prestation.CodeCategorie <> "DIVER" Then
                Return False

            Else
                Return MyBase.CheckElementValidity(entity)
            End If
        End Function

#End Region

    End Class

End Namespace

#End Region

#Region "Avis prélèvement auto OC"

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Works on factures of category "IPGOC". It is distinct from AvisPrelevementAutoCotisationOC,
    ''' which works on cotisations and filters on special type "COOC".
    ''' </summary>
    Public NotInheritable Class AvisPrelevementAutoOvinCaprin
        Inherits BaseAvisPrelevementAuto


#Region "Constructeur"

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(New Grp_AvisPrelevementAuto_OvinCaprin(annee))
        End Sub

#End Region

#Region "Méthodes privées"

        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            ' Exact match on "IPGOC"; any other category is refused before the shared rules run.
            If entity.Prestation.CodeCategorie <> "IPGOC" Then
                Return False

            Else
                Return MyBase.CheckElementValidity(entity)
            End If
        End Function

#End Region

    End Class

End Namespace

#End Region

#Region "Avis prélèvement auto Porcins"

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Facture-based notice for prestations of category "IPGPO", printed through
    ''' Grp_AvisPrelevementAuto_Porcins.
    ''' </summary>
    Public NotInheritable Class AvisPrelevementAutoPorcins
        Inherits BaseAvisPrelevementAuto


#Region "Constructeur"

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(New Grp_AvisPrelevementAuto_Porcins(annee))
        End Sub

#End Region

#Region "Méthodes privées"

        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            ' A facture of any other category stops here with False; only "IPGPO" goes on to the
            ' base.
            If entity.Prestation.CodeCategorie <> "IPGPO" Then
                Return False

            Else
                Return MyBase.CheckElementValidity(entity)
            End If
        End Function

#End Region

    End Class

End Namespace

#End Region

#Region "Base Avis prélèvement auto"

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Shared rules for facture-based auto-debit notices. It holds the single group passed in by a
    ''' derived class and exposes one-by-one add and remove through IEditionPonctuelle. Its
    ''' CheckElementValidity applies the type, year and notice-date rules after the derived class
    ''' has filtered on category.
    ''' </summary>
    Public MustInherit Class BaseAvisPrelevementAuto
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Facture)
        Implements IEditionPonctuelle(Of Facture)


#Region "Constructeur"

        ''' <summary>
        ''' The derived classes build the group; this base only forwards it, so it never chooses or
        ''' changes the document group itself.
        ''' </summary>
        Protected Sub New(uniqueGroup As Editions.GroupeDocuments.FacturationBaseGroupeDocument(Of Facture))
            MyBase.New(uniqueGroup)
        End Sub

#End Region

#Region "Méthodes privées"

        Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement As Boolean
            Get
                ' Returns True, as do BaseRecu and the three cotisation call classes.
                ' BaseAvisPrelevementAutoCotisation does not override this property and keeps the
                ' inherited value.
                Return True
            End Get
        End Property

        ''' <summary>
        ''' DirectCast means a history entry that is not an EditHistoFact raises
        ''' InvalidCastException instead of giving Nothing. The facture linked to that entry is the
        ''' element reloaded.
        ''' </summary>
        Protected Overrides Function LoadEntity(edit As IEditHisto) As Facture
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            Return DirectCast(edit, Editions.EditHistoFact).LinkedFacture
        End Function

        ''' <summary>
        ''' False here and in the cotisation notice base, while BaseRecu and the cotisation call
        ''' classes return True.
        ''' </summary>
        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The facture goes straight to InternalAjouterElement with no null check of its own.
        ''' </summary>
        Public Sub AjouterElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement
            Me.InternalAjouterElement(entity)
        End Sub

        ''' <summary>
        ''' Three rules are tested in order, and the first one that fails decides. A facture of type
        ''' "P", in the edition's year, with no notice date yet, is then judged by the parent class.
        ''' The same facture is refused once its DateEditionAvisPrelevement has been set.
        ''' </summary>
        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            ' Only factures of type "P" are taken; type "R" goes to the receipt editions built on
            ' BaseRecu.
            If entity.TypeFacture <> "P" Then
                Return False

            ElseIf entity.Annee.Notation2Chiffres <> Me.Annee.Notation2Chiffres Then
                ' The years are compared through their Notation2Chiffres values, not as full Annee
                ' objects.
                Return False

            ElseIf entity.DateEditionAvisPrelevement <> Nothing Then
                ' A facture whose notice date differs from Nothing already carries a notice
                ' edition and is left out.
                Return False

            Else
                Return MyBase.CheckElementValidity(entity)
            End If
        End Function

        ''' <summary>
        ''' Passes the facture straight to InternalSupprimerElement, the counterpart of
        ''' AjouterElement.
        ''' </summary>
        Public Sub SupprimerElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).SupprimerElement
            Me.InternalSupprimerElement(entity)
        End Sub

#End Region

    End Class

End Namespace

#End Region

#Region "Base Avis prélèvement auto cotisation"

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Notice base whose elements are cotisations. It implements IEditionPonctuelle for both
    ''' Cotisation and Facture, and the Facture members switch to the facture's
    ''' ComplementCotisation, so a caller holding either kind of object can add, remove or test an
    ''' element.
    ''' </summary>
    Public MustInherit Class BaseAvisPrelevementAutoCotisation
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Cotisation)
        Implements IEditionPonctuelle(Of Cotisation)
        Implements IEditionPonctuelle(Of Facture)


#Region "Constructeur"

        ''' <summary>
        ''' As in BaseAvisPrelevementAuto, the one group comes from the derived class, here typed
        ''' for Cotisation.
        ''' </summary>
        Protected Sub New(uniqueGroup As Editions.GroupeDocuments.FacturationBaseGroupeDocument(Of Cotisation))
            MyBase.New(uniqueGroup)
        End Sub

#End Region

#Region "Méthodes privées"

        ''' <summary>
        ''' Two hops: the history entry, cast with DirectCast, gives its linked facture, and the
        ''' cotisation is that facture's ComplementCotisation.
        ''' </summary>
        Protected Overrides Function LoadEntity(edit As IEditHisto) As Cotisation
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            Return DirectCast(edit, Editions.EditHistoFact).LinkedFacture.ComplementCotisation
        End Function

        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Cotisation entry point: the cotisation is stored as given, with no null check here.
        ''' </summary>
        Public Sub AjouterElement(entity As Cotisation) Implements IEditionPonctuelle(Of Cotisation).AjouterElement
            Me.InternalAjouterElement(entity)
        End Sub

        ''' <summary>
        ''' The same three rules as the facture base. Type and year are read from the cotisation
        ''' itself, but the notice date is read from its Facture, so a cotisation whose facture
        ''' already has a notice date is refused.
        ''' </summary>
        Protected Overrides Function CheckElementValidity(entity As Cotisation) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            ' Only cotisations of type "P" pass on to the year test.
            If entity.TypeFacture <> "P" Then
                Return False

            ElseIf entity.Annee.Notation2Chiffres <> Me.Annee.Notation2Chiffres Then
                Return False

            ElseIf entity.Facture.DateEditionAvisPrelevement <> Nothing Then
                Return False

            Else
                ' Reached only when the type, year and facture notice date all pass. The derived
                ' class's category or special-type filter has already run before this override was
                ' called through MyBase.
                Return MyBase.CheckElementValidity(entity)
            End If
        End Function

        Public Sub SupprimerElement(entity As Cotisation) Implements IEditionPonctuelle(Of Cotisation).SupprimerElement
            Me.InternalSupprimerElement(entity)
        End Sub

#End Region

        ''' <summary>
        ''' The null check is needed because ComplementCotisation is dereferenced. What gets stored
        ''' is the cotisation, not the facture.
        ''' </summary>
        Public Sub AjouterElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            Me.InternalAjouterElement(entity.ComplementCotisation)
        End Sub

        ''' <summary>
        ''' Declared with Overloads, so it sits beside the Cotisation override and is chosen by
        ''' argument type. It repeats the rules on the facture, then calls MyBase with the
        ''' ComplementCotisation. That MyBase call binds to the parent's Cotisation check without
        ''' virtual dispatch, so the Cotisation override in this class and the filters in derived
        ''' classes are not run on this path.
        ''' </summary>
        Protected Overloads Function CheckElementValidity(entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            If entity.TypeFacture <> "P" Then
                Return False

            ElseIf entity.Annee.Notation2Chiffres <> Me.Annee.Notation2Chiffres Then
                Return False

            ElseIf entity.DateEditionAvisPrelevement <> Nothing Then
                ' Here the notice date is read from the facture passed in, whereas the Cotisation
                ' version reads it from entity.Facture.
                Return False

            Else
                Return MyBase.CheckElementValidity(entity.ComplementCotisation)
            End If
        End Function

        ''' <summary>
        ''' Removal by facture goes through its ComplementCotisation, matching how
        ''' AjouterElement(Facture) stores it.
        ''' </summary>
        Public Sub SupprimerElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).SupprimerElement
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            Me.InternalSupprimerElement(entity.ComplementCotisation)
        End Sub

    End Class

End Namespace

#End Region

#Region "Base Reçu"

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Shared base for receipt editions on factures. It has the same structure as
    ''' BaseAvisPrelevementAuto but keeps type "R" and tracks DateEditionRecu instead of the notice
    ''' date.
    ''' </summary>
    Public MustInherit Class BaseRecu
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Facture)
        Implements IEditionPonctuelle(Of Facture)


#Region "Constructeur"

        Protected Sub New(uniqueGroup As Editions.GroupeDocuments.FacturationBaseGroupeDocument(Of Facture))
            MyBase.New(uniqueGroup)
        End Sub

#End Region

#Region "Méthodes privées"

        Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function LoadEntity(edit As IEditHisto) As Facture
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            Return DirectCast(edit, Editions.EditHistoFact).LinkedFacture
        End Function

        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                ' True here, unlike the two auto-debit notice bases.
                Return True
            End Get
        End Property

        Public Sub AjouterElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement
            Me.InternalAjouterElement(entity)
        End Sub

        ''' <summary>
        ''' Order of checks: type "R", then the same two-digit year match, then no receipt date yet.
        ''' An "R" facture of the right year that has been printed once has DateEditionRecu set and
        ''' is refused.
        ''' </summary>
        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            If entity.TypeFacture <> "R" Then
                Return False

            ElseIf entity.Annee.Notation2Chiffres <> Me.Annee.Notation2Chiffres Then
                Return False

            ElseIf entity.DateEditionRecu <> Nothing Then
                Return False

            Else
                Return MyBase.CheckElementValidity(entity)
            End If
        End Function

        ''' <summary>
        ''' Removal goes straight to the framework with no check of its own.
        ''' </summary>
        Public Sub SupprimerElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).SupprimerElement
            Me.InternalSupprimerElement(entity)
        End Sub

#End Region

    End Class

End Namespace

#End Region

#Region "Cotisation bovine"

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Annual bovine cotisation call. Unlike the notice classes it derives from the multi-group
    ''' base and gets no group at construction. Its groups are chosen per edition mode in
    ''' OnLoadingGroupeDocuments, and the mass search, response tracking and reminder members all
    ''' delegate to Internal methods of the base.
    ''' </summary>
    Public NotInheritable Class CotisationBovine
        Inherits ElevageFacturationBasePublipostage(Of Cotisation)
        Implements Editions.IEditionMasseCotisationElevage
        Implements ISuiviReponse
        Implements IEditionRelance


#Region "Constructeur"

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            ' Only the year is passed on; the document groups are created later, each time they
            ' are loaded.
            MyBase.New(annee)

        End Sub

#End Region

#Region "Publipostage"

        Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition As Boolean
            Get
                ' True, which goes with the Reedition1 and Reedition2 modes handled in
                ' OnLoadingGroupeDocuments.
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' Me.CodeModele is the model code that RechercheEditMasse passes to
                ' CotisationCollection.LoadForEdition, so changing it changes which cotisations
                ' the search returns.
                Return 40101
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

        Protected Overrides Function LoadEntity(edit As IEditHisto) As Cotisation
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            ' Same two-hop lookup as the cotisation notice base: history entry to linked facture
            ' to its ComplementCotisation.
            Return DirectCast(edit, Editions.EditHistoFact).LinkedFacture.ComplementCotisation
        End Function

        ''' <summary>
        ''' The base handler runs first and this class then adds to or clears e.Groupes, so what is
        ''' added here follows whatever the base put in. In the last branch, Clear also removes the
        ''' groups the base added.
        ''' </summary>
        Protected Overrides Sub OnLoadingGroupeDocuments(e As GallaTor.Objets.Editions.LoadingGroupeDocumentsEventArgs(Of Cotisation))
            If e Is Nothing Then Throw New ArgumentNullException("e")

            MyBase.OnLoadingGroupeDocuments(e)

            ' First edition and its re-edition get the same two groups, in this order: the bovine
            ' call, then the bovine auto-debit notice.
            If e.Mode = ModeEditionDocument.Reedition1 Or e.Mode = ModeEditionDocument.Edition1 Then
                e.Groupes.Add(New Editions.GroupeDocuments.FenbeLor.Grp_CotisationBovine(Me.Annee))
                e.Groupes.Add(New Editions.GroupeDocuments.FenbeLor.Grp_AvisPrelevementAuto_CotisationBovin(Me.Annee))

            ElseIf e.Mode = ModeEditionDocument.Reedition2 Or e.Mode = ModeEditionDocument.Edition2 Then
                ' Second edition and its re-edition print only the reminder group, with no
                ' auto-debit notice.
                e.Groupes.Add(New Editions.GroupeDocuments.FenbeLor.Grp_CotisationBovine_Rappel(Me.Annee))

            Else
                ' Any other mode leaves the list empty.
                e.Groupes.Clear()

            End If

        End Sub

        Protected Overrides Sub PromptUserBeforePrinterChoice(mode As ModeEditionDocument)
            ' The duplex-printer warning is shown before the base printer-choice step runs.
            UserMessage.MessageWarning("ATTENTION !", "Pour réaliser cette impression, veuillez choisir une imprimante configurée en Recto/Verso")
            MyBase.PromptUserBeforePrinterChoice(mode)
        End Sub

#End Region

#Region "Editions de masse"

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' Years offered for the bovine call come from Annee.GetAnnees(2013, 2015); the
                ' special-mailing class uses (2014, 2014).
                Return Annee.GetAnnees(2013, 2015)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                ' All three cotisation call classes in this file return the same organisation
                ' code.
                Return FenbeLorGlobals.ServiceElevageCara
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As Editions.TypeDocEdit
            Get
                ' Shared with CotisationBovineCasParticuliers; the ovine/caprine call uses
                ' AppelCotisationOC.
                Return Editions.TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        ''' <summary>
        ''' Runs a search and hands its results to the base. The hourglass and status text are set
        ''' first, then LoadForEdition returns the cotisations still to be mass-edited for this
        ''' model code, and the cursor and status are reset once the results have been passed on.
        ''' </summary>
        Public Sub RechercheEditMasse(maxRecords As Integer, _
                   typeCotis As TypeCotisation, dept As Departement, _
                   mode As UIWorkers.ModeRechercheMasse, _
                   estAdherantHcp As Boolean, estAdherantCpl As Boolean,
                   estAdherantCpv As Boolean, estAdherantCplv As Boolean) _
                   Implements IEditionMasseCotisationElevage.RechercheEditMasse

            ' typeCotis must not be Nothing; dept and mode are passed on without a check.
            If typeCotis Is Nothing Then Throw New ArgumentNullException("typeCotis")

            MyBase.ParentCursorSetHourglass()
            MyBase.ParentStatusSetInfo(FormIcons.Loupe, "Recherche des cotisations restant à éditer en masse ...")
            ' The adherent flags are passed in the order Cpl, Cpv, Hcp, Cplv, which differs from
            ' this method's parameter order of Hcp, Cpl, Cpv, Cplv.
            Dim results As CotisationCollection = CotisationCollection.LoadForEdition(maxRecords, Me.CodeModele, typeCotis, dept, mode, estAdherantCpl, estAdherantCpv, estAdherantHcp, estAdherantCplv)
            MyBase.InternalRechercheMasseResult(results)
            MyBase.ParentCursorSetDefaut()
            MyBase.ParentResetAllStatusInfo()

        End Sub

#End Region

#Region "Suivi des réponse"

        Public Sub EnregistreReponse(codeReponse As String) Implements ISuiviReponse.EnregistreReponse
            ' The response code goes to the base without a check.
            MyBase.InternalEnregistreReponse(codeReponse)
        End Sub

        Public Sub RechercheNonReponse(dept As GallaTor.Objets.References.Departement) Implements GallaTor.Objets.Editions.ISuiviReponse.RechercheNonReponse
            ' Searches for editions with no response recorded, for the given department, through
            ' the facturation-specific base method.
            MyBase.InternalFacturationRechercheNonReponse(dept)
        End Sub

        Public Sub RechercheRelance(maxRecords As Integer, nbJoursDernierEnvoi As Integer) Implements GallaTor.Objets.Editions.IEditionRelance.RechercheRelance
            ' maxRecords and nbJoursDernierEnvoi are forwarded unchanged to the base reminder
            ' search.
            MyBase.InternalFacturationRechercheRelance(maxRecords, nbJoursDernierEnvoi)
        End Sub

        Public Sub AjouterElementRelance(edit As GallaTor.Objets.Editions.BaseEditHisto) Implements GallaTor.Objets.Editions.IEditionRelance.AjouterElementRelance
            ' Adding and removing reminder items both work on history entries, not on cotisations.
            MyBase.InternalAjouterElementRelance(edit)
        End Sub

        Public Sub SupprimerElementRelance(edit As GallaTor.Objets.Editions.BaseEditHisto) Implements GallaTor.Objets.Editions.IEditionRelance.SupprimerElementRelance
            MyBase.InternalSupprimerElementRelance(edit)
        End Sub

#End Region

    End Class

End Namespace

#End Region

#Region "Cotisation bovine - casparticuliers"

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Special-mailing variant of the bovine call. It has its own model code 40108 and a single
    ''' year, builds groups only for the first-mode editions, and implements neither response
    ''' tracking nor reminders.
    ''' </summary>
    Public NotInheritable Class CotisationBovineCasParticuliers
        Inherits ElevageFacturationBasePublipostage(Of Cotisation)
        Implements Editions.IEditionMasseCotisationElevage


#Region "Constructeur"

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)

        End Sub

#End Region

#Region "Publipostage"

        Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' Used by RechercheEditMasse below, so this class's search returns cotisations for
                ' model 40108 rather than 40101.
                Return 40108
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Bovins - Appel Cotisation Annuelle - Envoi spécial"
            End Get
        End Property

        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function LoadEntity(edit As IEditHisto) As Cotisation
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            Return DirectCast(edit, Editions.EditHistoFact).LinkedFacture.ComplementCotisation
        End Function

        Protected Overrides Sub OnLoadingGroupeDocuments(e As GallaTor.Objets.Editions.LoadingGroupeDocumentsEventArgs(Of Cotisation))
            If e Is Nothing Then Throw New ArgumentNullException("e")

            MyBase.OnLoadingGroupeDocuments(e)

            ' First edition and re-edition print only the special-cases call group, with no
            ' auto-debit notice.
            If e.Mode = ModeEditionDocument.Reedition1 Or e.Mode = ModeEditionDocument.Edition1 Then
                e.Groupes.Add(New Editions.GroupeDocuments.FenbeLor.Grp_CotisationBovine_CasParticuliers(Me.Annee))

            Else
                ' Every other mode, the second-mode editions included, leaves the group list
                ' empty.
                e.Groupes.Clear()

            End If

        End Sub

        Protected Overrides Sub PromptUserBeforePrinterChoice(mode As ModeEditionDocument)
            UserMessage.MessageWarning("ATTENTION !", "Pour réaliser cette impression, veuillez choisir une imprimante configurée en Recto/Verso")
            MyBase.PromptUserBeforePrinterChoice(mode)
        End Sub

#End Region

#Region "Editions de masse"

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' Only 2014 is offered.
                Return Annee.GetAnnees(2014, 2014)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return FenbeLorGlobals.ServiceElevageCara
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As Editions.TypeDocEdit
            Get
                Return Editions.TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        Public Sub RechercheEditMasse(maxRecords As Integer, _
                   typeCotis As TypeCotisation, dept As Departement, _
                   mode As UIWorkers.ModeRechercheMasse, _
                   estAdherantHcp As Boolean, estAdherantCpl As Boolean,
                   estAdherantCpv As Boolean, estAdherantCplv As Boolean) _
                   Implements IEditionMasseCotisationElevage.RechercheEditMasse

            If typeCotis Is Nothing Then Throw New ArgumentNullException("typeCotis")

            MyBase.ParentCursorSetHourglass()
            MyBase.ParentStatusSetInfo(FormIcons.Loupe, "Recherche des cotisations restant à éditer en masse ...")
            ' Same call as in CotisationBovine, with the same reordering of the adherent flags.
            Dim results As CotisationCollection = CotisationCollection.LoadForEdition(maxRecords, Me.CodeModele, typeCotis, dept, mode, estAdherantCpl, estAdherantCpv, estAdherantHcp, estAdherantCplv)
            MyBase.InternalRechercheMasseResult(results)
            MyBase.ParentCursorSetDefaut()
            MyBase.ParentResetAllStatusInfo()

        End Sub

#End Region

    End Class

End Namespace

#End Region

#Region "Cotisation OC"

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Annual ovine/caprine cotisation call. It is built like CotisationBovine, with model code
    ''' 41103, document type AppelCotisationOC and the ovine/caprine groups, and it also delegates
    ''' response tracking and reminders to the base.
    ''' </summary>
    Public NotInheritable Class CotisationOvineCaprine
        Inherits ElevageFacturationBasePublipostage(Of Cotisation)
        Implements Editions.IEditionMasseCotisationElevage
        Implements ISuiviReponse
        Implements IEditionRelance


#Region "Constructeur"

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)

        End Sub

#End Region

#Region "Publipostage"

        Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' This code is what RechercheEditMasse sends to LoadForEdition.
                Return 41103
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Ovins/Caprins - Appel Cotisation Annuelle"
            End Get
        End Property

        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function LoadEntity(edit As IEditHisto) As Cotisation
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            Return DirectCast(edit, Editions.EditHistoFact).LinkedFacture.ComplementCotisation
        End Function

        Protected Overrides Sub OnLoadingGroupeDocuments(e As GallaTor.Objets.Editions.LoadingGroupeDocumentsEventArgs(Of Cotisation))
            If e Is Nothing Then Throw New ArgumentNullException("e")

            MyBase.OnLoadingGroupeDocuments(e)

            ' First-mode editions print the ovine/caprine call followed by its auto-debit notice
            ' group, the one AvisPrelevementAutoCotisationOC also uses.
            If e.Mode = ModeEditionDocument.Reedition1 Or e.Mode = ModeEditionDocument.Edition1 Then
                e.Groupes.Add(New Editions.GroupeDocuments.FenbeLor.Grp_CotisationOvineCaprine(Me.Annee))
                e.Groupes.Add(New Editions.GroupeDocuments.FenbeLor.Grp_AvisPrelevementAuto_CotisationOC(Me.Annee))

            ElseIf e.Mode = ModeEditionDocument.Reedition2 Or e.Mode = ModeEditionDocument.Edition2 Then
                ' Second-mode editions print only the reminder group.
                e.Groupes.Add(New Editions.GroupeDocuments.FenbeLor.Grp_CotisationOvineCaprine_Rappel(Me.Annee))

            Else
                ' Other modes leave the list empty, removing anything the base handler added.
                e.Groupes.Clear()

            End If

        End Sub

        Protected Overrides Sub PromptUserBeforePrinterChoice(mode As ModeEditionDocument)
            ' Same duplex warning as the bovine classes, shown before the base printer-choice
            ' step.
            UserMessage.MessageWarning("ATTENTION !", "Pour réaliser cette impression, veuillez choisir une imprimante configurée en Recto/Verso.")
            MyBase.PromptUserBeforePrinterChoice(mode)
        End Sub

#End Region

#Region "Editions de masse"

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' Only 2013 to 2015 are offered, the years its groups have documents for.
                Return Annee.GetAnnees(2013, 2015)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return FenbeLorGlobals.ServiceElevageCara
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As Editions.TypeDocEdit
            Get
                ' The only one of the three call classes whose document type is not
                ' AppelCotisationBovin.
                Return Editions.TypeDocEdit.AppelCotisationOC
            End Get
        End Property

        Public Sub RechercheEditMasse(maxRecords As Integer, _
       typeCotis As TypeCotisation, dept As Departement, _
       mode As UIWorkers.ModeRechercheMasse, _
       estAdherantHcp As Boolean, estAdherantCpl As Boolean,
       estAdherantCpv As Boolean, estAdherantCplv As Boolean) _
       Implements IEditionMasseCotisationElevage.RechercheEditMasse

            If typeCotis Is Nothing Then Throw New ArgumentNullException("typeCotis")

            MyBase.ParentCursorSetHourglass()
            MyBase.ParentStatusSetInfo(FormIcons.Loupe, "Recherche des cotisations restant à éditer en masse ...")
            ' LoadForEdition is called with maxRecords, model code 41103, typeCotis, dept and mode
            ' only.
            Dim results As CotisationCollection = CotisationCollection.LoadForEdition(maxRecords, Me.CodeModele, typeCotis, dept, mode)
            MyBase.InternalRechercheMasseResult(results)
            MyBase.ParentCursorSetDefaut()
            MyBase.ParentResetAllStatusInfo()

        End Sub

#End Region

#Region "Suivi des réponse"

        Public Sub EnregistreReponse(codeReponse As String) Implements ISuiviReponse.EnregistreReponse
            ' As in the bovine class, the code is passed to InternalEnregistreReponse without a
            ' check.
            MyBase.InternalEnregistreReponse(codeReponse)
        End Sub

        Public Sub RechercheNonReponse(dept As GallaTor.Objets.References.Departement) Implements GallaTor.Objets.Editions.ISuiviReponse.RechercheNonReponse
            MyBase.InternalFacturationRechercheNonReponse(dept)
        End Sub

        Public Sub RechercheRelance(maxRecords As Integer, nbJoursDernierEnvoi As Integer) Implements GallaTor.Objets.Editions.IEditionRelance.RechercheRelance
            ' Reminder search: the limit and the day count since the last mailing go to the base
            ' unchanged.
            MyBase.InternalFacturationRechercheRelance(maxRecords, nbJoursDernierEnvoi)
        End Sub

        Public Sub AjouterElementRelance(edit As GallaTor.Objets.Editions.BaseEditHisto) Implements GallaTor.Objets.Editions.IEditionRelance.AjouterElementRelance
            MyBase.InternalAjouterElementRelance(edit)
        End Sub

        Public Sub SupprimerElementRelance(edit As GallaTor.Objets.Editions.BaseEditHisto) Implements GallaTor.Objets.Editions.IEditionRelance.SupprimerElementRelance
            ' Removal works on the history entry itself, like AjouterElementRelance.
            MyBase.InternalSupprimerElementRelance(edit)
        End Sub

#End Region

    End Class

End Namespace

#End Region
