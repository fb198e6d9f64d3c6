' Base for voucher types that can load and print a mail-merge edition for an invoice. Each public
' Load method validates the invoice, clears the current edition, asks an overridable hook for the
' edition type and, if one comes back, creates it through InternalLoadPublipostage with the
' invoice's year. The hooks here return Nothing, so a subclass overrides those it supports;
' otherwise the user sees a critical message and nothing is loaded. Printing, re-editing and
' adding items do nothing while no edition is loaded, and the edition's load events drive its
' selection or show information messages.
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core

Namespace Objets.ModeleCotisation
    Public MustInherit Class PublipostageBonCotisation
        Inherits BonCotisation
        Implements ICotisationPublipostage

        Protected Sub New(orga As InterServices.Objets.Organisme, minAnnee As Annee, maxAnnee As Annee, espece As String, sousTypeCotis As String, uniqueId As String)
            MyBase.New(orga, minAnnee, maxAnnee, espece, sousTypeCotis, uniqueId)
        End Sub

        Protected Sub New(bon As BonCotisation)
            MyBase.New(bon)
        End Sub

        ''' <summary>
        ''' Declared WithEvents: each assignment moves the Handles handlers at the end of the class
        ''' onto the new instance, and setting it to Nothing detaches them.
        ''' </summary>
        Private WithEvents _Publipostage As IBasePublipostage
        Public ReadOnly Property Publipostage As IBasePublipostage Implements IBonPublipostage.Publipostage
            Get
                Return _Publipostage
            End Get
        End Property

        ''' <summary>
        ''' Shadows lets the base identifier implement the interface member; the value is read from
        ''' the base, so callers see the same id through either type.
        ''' </summary>
        Public Shadows ReadOnly Property UniqueId As String Implements IBonPublipostage.UniqueId
            Get
                Return MyBase.UniqueId
            End Get
        End Property

        Public Shadows ReadOnly Property OrganismeUniqueId As String Implements IBonPublipostage.OrganismeUniqueId
            Get
                Return MyBase.OrganismeUniqueId
            End Get
        End Property

        ''' <summary>
        ''' A null invoice throws, but a wrong invoice kind only shows a message and returns before
        ''' ResetPublipostage, so any edition loaded earlier stays in place; once the check passes
        ''' the old edition is cleared, and a missing template leaves nothing loaded.
        ''' </summary>
        Public Sub LoadPublipostageAvisPrelevement(fact As Facture) Implements IBonPublipostage.LoadPublipostageAvisPrelevement
            ' Vérifications
            If fact Is Nothing Then
                Throw New ArgumentNullException("fact")
            End If

            ' Edition correcte
            If Not fact.EstPrelevement Then
                UserMessage.MessageCritical("Edition non cohérente avec le type de facture", "Un publipostage de type <Avis de prélèvement> ne peut être chargé que pour une cotisation de type <Prélèvement> !")
                Return
            End If

            ' Réinit
            ResetPublipostage()

            ' Chargement de la ressource pour cotisation
            Dim tpPublipostage As Type = LoadAvisPrelevement(fact)
            If tpPublipostage Is Nothing Then
                UserMessage.MessageCritical("Aucun modèle de publipostage n'est défini !", "Pour ce modèle de bon de cotisation, aucun modèle de publipostage de type <Avis de prélèvement> n'est défini !")
                Return
            End If

            ' Instancier le modèle en vue de son chargement
            InternalLoadPublipostage(tpPublipostage, fact.Annee)
        End Sub

        Public Sub LoadPublipostageRecu(fact As Facture) Implements IBonPublipostage.LoadPublipostageRecu
            ' Vérifications
            If fact Is Nothing Then
                Throw New ArgumentNullException("fact")
            End If

            ' Edition correcte
            If Not fact.EstRecu Then
                UserMessage.MessageCritical("Edition non cohérente avec le type de facture", "Un publipostage de type <Reçu> ne peut être chargé que pour une cotisation de type <Reçu> !")
                Return
            End If

            ' Réinit
            ResetPublipostage()

            ' Chargement de la ressource pour cotisation
            Dim tpPublipostage As Type = LoadRecu(fact)
            If tpPublipostage Is Nothing Then
                UserMessage.MessageCritical("Aucun modèle de publipostage n'est défini !", "Pour ce modèle de bon de cotisation, aucun modèle de publipostage de type <Reçu> n'est défini !")
                Return
            End If

            ' Instancier le modèle en vue de son chargement
            InternalLoadPublipostage(tpPublipostage, fact.Annee)
        End Sub

        ''' <summary>
        ''' Unlike the other loaders there is no check on the invoice kind; any non-null invoice
        ''' goes straight to the hook.
        ''' </summary>
        Public Sub LoadPublipostageRenvoiCheque(fact As Facture) Implements IBonPublipostage.LoadPublipostageRenvoiCheque
            ' Vérifications
            If fact Is Nothing Then
                Throw New ArgumentNullException("fact")
            End If

            ' Réinit
            ResetPublipostage()

            ' Chargement de la ressource pour cotisation
            Dim tpPublipostage As Type = LoadRenvoiCheque(fact)
            If tpPublipostage Is Nothing Then
                UserMessage.MessageCritical("Aucun modèle de publipostage n'est défini !", "Pour ce modèle de bon de cotisation, aucun modèle de publipostage de type <Lettre de renvoi de chèque> n'est défini !")
                Return
            End If

            ' Instancier le modèle en vue de son chargement
            InternalLoadPublipostage(tpPublipostage, fact.Annee)
        End Sub
        ''' <summary>
        ''' Loading goes on only when fact.HasTitre is True; otherwise the message is shown and the
        ''' current edition is kept.
        ''' </summary>
        Public Sub LoadPublipostageDetailTitre(fact As Facture) Implements IBonPublipostage.LoadPublipostageDetailTitre
            ' Vérifications
            If fact Is Nothing Then
                Throw New ArgumentNullException("fact")
            End If

            ' Edition correcte
            If Not fact.HasTitre Then
                UserMessage.MessageCritical("Edition non cohérente avec le type de facture", "Un publipostage de type <Titre détaillé> ne peut être chargé que pour une cotisation n'ayant pas de référence de titre !")
                Return
            End If

            ' Réinit
            ResetPublipostage()

            ' Chargement de la ressource pour cotisation
            Dim tpPublipostage As Type = LoadDetailTitre(fact)
            If tpPublipostage Is Nothing Then
                UserMessage.MessageCritical("Aucun modèle de publipostage n'est défini !", "Pour ce modèle de bon de cotisation, aucun modèle de publipostage de type <Titre détaillé> n'est défini !")
                Return
            End If

            ' Instancier le modèle en vue de son chargement
            InternalLoadPublipostage(tpPublipostage, fact.Annee)
        End Sub

        Public Sub LoadPublipostageLettreAbandonCvo(fact As Facture) Implements IBonPublipostage.LoadPublipostageLettreAbandonCvo
            ' Vérifications
            If fact Is Nothing Then
                Throw New ArgumentNullException("fact")
            End If

            ' Edition correcte
            If fact.Campagne <= 2010 AndAlso fact.HasCvo AndAlso Not (fact.HasTitre And fact.AnneeTitre = 2009) Then
                UserMessage.MessageCritical("Edition non cohérente avec le type de facture", "Un publipostage de type <Lettre d'abandon C.V.O> ne peut être chargé que pour une cotisation ayant encore de la C.V.O !")
                Return
            End If

            ' Réinit
            ResetPublipostage()

            ' Chargement de la ressource pour cotisation
            Dim tpPublipostage As Type = LoadLettreAbandonCvo(fact)
            If tpPublipostage Is Nothing Then
                UserMessage.MessageCritical("Aucun modèle de publipostage n'est défini !", "Pour ce modèle de bon de cotisation, aucun modèle de publipostage de type <Lettre d'abandon C.V.O>n'est défini !")
                Return
            End If

            ' Instancier le modèle en vue de son chargement
            InternalLoadPublipostage(tpPublipostage, fact.Annee)
        End Sub

        ''' <summary>
        ''' Clearing the field also unhooks the event handlers; every loader calls it before asking
        ''' for a new template.
        ''' </summary>
        Public Sub ResetPublipostage() Implements IBonPublipostage.ResetPublipostage
            _Publipostage = Nothing
        End Sub

        ''' <summary>
        ''' A null element or no loaded edition returns quietly; the cast throws
        ''' InvalidCastException if the loaded edition does not take Cotisation items.
        ''' </summary>
        Public Sub AjouterElement(cotis As Cotisation) Implements ICotisationPublipostage.AjouterElement
            If cotis Is Nothing Then Return
            If _Publipostage Is Nothing Then
                Return
            End If
            DirectCast(_Publipostage, IEditionPonctuelle(Of Cotisation)).AjouterElement(cotis)
        End Sub

        ''' <summary>
        ''' Same rules as the Cotisation overload, but the loaded edition must take Facture items.
        ''' </summary>
        Public Sub AjouterElement(fact As Facture) Implements IBonPublipostage.AjouterElement
            If fact Is Nothing Then Return
            If _Publipostage Is Nothing Then
                Return
            End If
            DirectCast(_Publipostage, IEditionPonctuelle(Of Facture)).AjouterElement(fact)
        End Sub


        ''' <summary>
        ''' Passes no printer choice to the edition.
        ''' </summary>
        Public Sub Print() Implements IBonPublipostage.Print
            Print(Nothing)
        End Sub


        Public Sub Print(ePrinter As ChoosePrinterEventArgs) Implements IBonPublipostage.Print
            If _Publipostage Is Nothing Then
                Return
            End If
            _Publipostage.Print(True, True, ePrinter)
        End Sub


        ''' <summary>
        ''' The loaded-edition check comes first, so a null argument is only rejected when an
        ''' edition is present.
        ''' </summary>
        Public Sub Reedition(edit As BaseEditHistoView) Implements IBonPublipostage.Reedition
            If _Publipostage Is Nothing Then
                Return
            End If

            If edit Is Nothing Then
                Throw New ArgumentNullException("edit")
            End If
            _Publipostage.Reedition(edit)
        End Sub

        ''' <summary>
        ''' The null-conditional gives Nothing when no edition is loaded instead of throwing; the
        ''' two properties below do the same.
        ''' </summary>
        Protected ReadOnly Property InternalUntypedItems As IEntityCollection
            Get
                Return _Publipostage?.UntypedItems
            End Get
        End Property

        Protected ReadOnly Property InternalAttenteReponseItems As IEntityCollection
            Get
                Return _Publipostage?.UntypedAttenteReponseItems
            End Get
        End Property

        Protected ReadOnly Property InternalRelanceItems As IEntityCollection
            Get
                Return _Publipostage?.UntypdedRelanceItems
            End Get
        End Property

        ''' <summary>
        ''' Each hook rejects a null invoice and returns Nothing, which the matching loader reports
        ''' as no template defined; an override returns the edition type to build for this voucher.
        ''' </summary>
        Protected Overridable Function LoadRecu(fact As Facture) As Type
            If fact Is Nothing Then
                Throw New ArgumentNullException("fact")
            End If

            Return Nothing
        End Function

        Protected Overridable Function LoadAvisPrelevement(fact As Facture) As Type
            If fact Is Nothing Then
                Throw New ArgumentNullException("fact")
            End If

            Return Nothing
        End Function

        Protected Overridable Function LoadRenvoiCheque(fact As Facture) As Type
            If fact Is Nothing Then
                Throw New ArgumentNullException("fact")
            End If

            Return Nothing
        End Function
        Protected Overridable Function LoadDetailTitre(fact As Facture) As Type
            If fact Is Nothing Then
                Throw New ArgumentNullException("fact")
            End If

            Return Nothing
        End Function

        Protected Overridable Function LoadLettreAbandonCvo(fact As Facture) As Type
            If fact Is Nothing Then
                Throw New ArgumentNullException("fact")
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Builds the edition from the template type and the invoice year. DirectCast throws if the
        ''' created object does not implement IBasePublipostage; a Nothing result shows a message
        ''' and leaves the field empty.
        ''' </summary>
        Private Sub InternalLoadPublipostage(modeleType As Type, an As Annee)
            ' Vérification
            If modeleType Is Nothing Then
                Throw New ArgumentNullException("modeleType")
            End If

            ' Chargement
            _Publipostage = DirectCast(modeleType.CreateInstance(an), IBasePublipostage)
            If _Publipostage Is Nothing Then
                UserMessage.MessageCritical("Erreur d'initialisation du publipostage !", "Le publipostage n'a pas pû être correctement initialisé, l'édition est par conséquent annulée.")
                Return
            End If
        End Sub

        ''' <summary>
        ''' After mass data is loaded every row is selected, while the reminder and response
        ''' handlers below clear the selection instead.
        ''' </summary>
        Private Sub _Publipostage_EditMasseLoaded(sender As Object, e As EventArgs) Handles _Publipostage.EditMasseLoaded
            ' Tout sélectionner
            _Publipostage.SelectAll()
        End Sub

        ''' <summary>
        ''' Only informs the user; the loaded edition is kept.
        ''' </summary>
        Private Sub Publipostage_NoMasseData(sender As Object, e As EventArgs) Handles _Publipostage.NoMasseData
            UserMessage.MessageInformation("Aucune édition de masse à faire", "Pour ce publipostage, la recherche n'a pas permis de trouver d'autres éléments à éditer en masse.")
        End Sub

        ''' <summary>
        ''' Reminder rows start unselected, so the user picks them one by one.
        ''' </summary>
        Private Sub Publipostage_RelanceDataLoaded(sender As Object, e As EventArgs) Handles _Publipostage.RelanceDataLoaded
            ' Tout désélectionner
            _Publipostage.SelectNone()
        End Sub

        Private Sub Publipostage_NoRelanceData(sender As Object, e As EventArgs) Handles _Publipostage.NoRelanceData
            UserMessage.MessageInformation("Aucune édition de relance à faire", "Pour ce publipostage, la recherche n'a pas permis de trouver d'autres édition à relancer.")
        End Sub

        ''' <summary>
        ''' Rows awaiting a response also start unselected.
        ''' </summary>
        Private Sub Publipostage_ReponseDataLoaded(sender As Object, e As EventArgs) Handles _Publipostage.ReponseDataLoaded
            ' Tout désélectionner
            _Publipostage.SelectNone()
        End Sub

        Private Sub Publipostage_NoReponseData(sender As Object, e As EventArgs) Handles _Publipostage.NoReponseData
            UserMessage.MessageInformation("Aucune validation à faire", "Pour ce publipostage, la recherche n'a pas permis de trouver d'autres éléments en attente pour lesquels la validation de la réponse est à effectuer.")

        End Sub


    End Class
End Namespace
