' Adds mail-merge editions to a BonCommande model. Each LoadPublipostage method checks its
' argument and, for some editions, a condition on the Facture. It then clears the current
' publipostage, asks an overridable Load hook for the edition model type, and instantiates that
' type with the bon's Annee. The base hooks all return Nothing, so a derived class enables an
' edition by overriding its hook; otherwise the user gets a critical message and nothing is
' loaded. AjouterElement, Print and Reedition then act on the current publipostage, and WithEvents
' handlers adjust its selection or inform the user when its searches return data or find none.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core

Namespace Objets.ModeleCommande
' Implémente la structure standard d'un bon de commande comportant un publipostage
Public MustInherit Class PublipostageBonCommande
    Inherits BonCommande
    Implements ICommandePublipostage


#Region " Constructors "
    ''' <summary>
    ''' Protected, so only derived classes can build one, each from an existing BonCommande whose
    ''' values the base copy constructor takes over.
    ''' </summary>
    Protected Sub New(bon As BonCommande)
        ' On appelle le constructeur de recopie par valeurs
        ' du bon de commande original
        MyBase.New(bon)
    End Sub
#End Region


#Region " Implémentation de l'interface 'ICommandePublipostage' "
    ' On doit gérer la possibilité de fabriquer les différents publipostage
    Private WithEvents _Publipostage As IBasePublipostage

    ' On expose une propriété Publipostage qui permet de gérer le contenu éditionnel
    Public ReadOnly Property Publipostage As IBasePublipostage Implements ICommandePublipostage.Publipostage
        Get
            ' Nothing until a load succeeds, and Nothing again after ResetPublipostage or a failed
            ' load.
            Return _Publipostage
        End Get
    End Property
    ' On redéfinit la propriété 'UniqueId' afin d'assurer l'implémentation de
    ' l'interface
    Public Overloads ReadOnly Property UniqueId As String Implements ICommandePublipostage.UniqueId
        Get
            ' Overloads re-exposes the base value through a member that can carry the Implements
            ' clause; OrganismeUniqueId below works the same way.
            Return MyBase.UniqueId
        End Get
    End Property
    ' On redéfinit la propriété 'OrganismeUniqueId' afin d'assurer l'implémentation de
    ' l'interface
    Public Overloads ReadOnly Property OrganismeUniqueId As String Implements ICommandePublipostage.OrganismeUniqueId
        Get
            Return MyBase.OrganismeUniqueId
        End Get
    End Property


    ' Publipostages
    Public Sub LoadPublipostageBonFabricant(cde As Commande) Implements ICommandePublipostage.LoadPublipostageBonFabricant
        ' Ctrl
        If (cde Is Nothing) Then Throw New ArgumentNullException("cde")
        ' Init
        ResetPublipostage()
        ' On procède au chargement du publipostage <Bon de commande fabricant>
        Dim modeleType As Type = LoadBonCommandeFabricant(cde)
        ' On teste
        If (modeleType Is Nothing) Then
            ' Reached when the derived class does not override LoadBonCommandeFabricant. The
            ' publipostage stays Nothing because it was reset first.
            UserMessage.MessageCritical("Aucun modèle de publipostage n'est défini !", "Pour ce modèle de bon de commande, aucun modèle de publipostage de type <Bon de commande fabricant> n'est défini !")
        Else
            ' On peut passer à la procédure d'initialisation
            InternalLoadPublipostage(modeleType)
        End If
    End Sub
    ''' <summary>
    ''' Only a receipt invoice (EstRecu) can load this edition. Otherwise only a message is shown,
    ''' and because the check comes before ResetPublipostage, the previous publipostage is kept.
    ''' </summary>
    Public Sub LoadPublipostageRecu(fact As Facture) Implements ICommandePublipostage.LoadPublipostageRecu
        ' Ctrl
        If (fact Is Nothing) Then Throw New ArgumentNullException("fact")
        If Not fact.EstRecu Then
            UserMessage.MessageCritical("Edition non cohérente avec le type de facture", "Un publipostage de type <Reçu> ne peut être chargé que pour une commande de type <Reçu> !")
        Else
            ' Init
            ResetPublipostage()
            ' On procède au chargement du publipostage <Reçu>
            Dim modeleType As Type = LoadRecu(fact)
            ' On teste
            If (modeleType Is Nothing) Then
                UserMessage.MessageCritical("Aucun modèle de publipostage n'est défini !", "Pour ce modèle de bon de commande, aucun modèle de publipostage de type <Reçu> n'est défini !")
            Else
                ' On peut passer à la procédure d'initialisation
                InternalLoadPublipostage(modeleType)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Same sequence as LoadPublipostageRecu, gated on EstPrelevement; a refused facture also
    ''' leaves the previous publipostage in place.
    ''' </summary>
    Public Sub LoadPublipostageAvisPrelevement(fact As Facture) Implements ICommandePublipostage.LoadPublipostageAvisPrelevement
        ' Ctrl
        If (fact Is Nothing) Then Throw New ArgumentNullException("fact")
        If Not fact.EstPrelevement Then
            UserMessage.MessageCritical("Edition non cohérente avec le type de facture", "Un publipostage de type <Avis de prélèvement> ne peut être chargé que pour une commande de type <Prélèvement> !")
        Else
            ' Init
            ResetPublipostage()
            ' On procède au chargement du publipostage <Avis de prélèvement>
            Dim modeleType As Type = LoadAvisPrelevement(fact)
            ' On teste
            If (modeleType Is Nothing) Then
                UserMessage.MessageCritical("Aucun modèle de publipostage n'est défini !", "Pour ce modèle de bon de commande, aucun modèle de publipostage de type <Avis de prélèvement> n'est défini !")
            Else
                ' On peut passer à la procédure d'initialisation
                InternalLoadPublipostage(modeleType)
            End If

        End If
    End Sub
    ''' <summary>
    ''' No condition on the facture beyond null; only the override of LoadRenvoiCheque decides
    ''' whether an edition exists.
    ''' </summary>
    Public Sub LoadPublipostageRenvoiCheque(fact As Facture) Implements ICommandePublipostage.LoadPublipostageRenvoiCheque
        ' Ctrl
        If (fact Is Nothing) Then Throw New ArgumentNullException("fact")
        ' Init
        ResetPublipostage()
        ' On procède au chargement du publipostage <Lettre de renvoi de chèque>
        Dim modeleType As Type = LoadRenvoiCheque(fact)
        ' On teste
        If (modeleType Is Nothing) Then
            UserMessage.MessageCritical("Aucun modèle de publipostage n'est défini !", "Pour ce modèle de bon de commande, aucun modèle de publipostage de type <Lettre de renvoi de chèque> n'est défini !")
        Else
            ' On peut passer à la procédure d'initialisation
            InternalLoadPublipostage(modeleType)
        End If
    End Sub
    ''' <summary>
    ''' Proceeds only when fact.HasTitre is true; otherwise nothing is reset.
    ''' </summary>
    Public Sub LoadPublipostageDetailTitre(fact As Facture) Implements ICommandePublipostage.LoadPublipostageDetailTitre
        ' Ctrl
        If (fact Is Nothing) Then Throw New ArgumentNullException("fact")
        If Not fact.HasTitre Then
            UserMessage.MessageCritical("Edition non cohérente avec le type de facture", "Un publipostage de type <Titre détaillé> ne peut être chargé que pour une commande n'ayant pas de référence de titre !")
        Else
            ' Init
            ResetPublipostage()
            ' On procède au chargement du publipostage <Titre détaillé>
            Dim modeleType As Type = LoadDetailTitre(fact)
            ' On teste
            If (modeleType Is Nothing) Then
                UserMessage.MessageCritical("Aucun modèle de publipostage n'est défini !", "Pour ce modèle de bon de commande, aucun modèle de publipostage de type <Titre détaillé> n'est défini !")
            Else
                ' On peut passer à la procédure d'initialisation
                InternalLoadPublipostage(modeleType)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Proceeds only when fact.HasCvo is false; otherwise the message is shown and nothing is
    ''' reset.
    ''' </summary>
    Public Sub LoadPublipostageLettreAbandonCvo(fact As Facture) Implements ICommandePublipostage.LoadPublipostageLettreAbandonCvo
        ' Ctrl
        If (fact Is Nothing) Then Throw New ArgumentNullException("fact")
        If fact.HasCvo Then
            UserMessage.MessageCritical("Edition non cohérente avec le type de facture", "Un publipostage de type <Lettre d'abandon C.V.O> ne peut être chargé que pour une commande ayant encore de la C.V.O !")
        Else
            ' Init
            ResetPublipostage()
            ' On procède au chargement du publipostage <Lettre d'abandon C.V.O>
            Dim modeleType As Type = LoadLettreAbandonCvo(fact)
            ' On teste
            If (modeleType Is Nothing) Then
                UserMessage.MessageCritical("Aucun modèle de publipostage n'est défini !", "Pour ce modèle de bon de commande, aucun modèle de publipostage de type <Lettre d'abandon C.V.O> n'est défini !")
            Else
                ' On peut passer à la procédure d'initialisation
                InternalLoadPublipostage(modeleType)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Assigning Nothing to the WithEvents field also detaches its handlers, so a discarded
    ''' publipostage no longer changes selection or shows messages.
    ''' </summary>
    Public Sub ResetPublipostage() Implements ICommandePublipostage.ResetPublipostage
        _Publipostage = Nothing
    End Sub
    ''' <summary>
    ''' Ignored when either the commande or the publipostage is missing. The DirectCast throws
    ''' InvalidCastException if the current publipostage does not implement IEditionPonctuelle(Of
    ''' Commande); the Facture overload below has the same rule.
    ''' </summary>
    Public Sub AjouterElement(cde As Commande) Implements ICommandePublipostage.AjouterElement
        If (cde IsNot Nothing) AndAlso (_Publipostage IsNot Nothing) Then DirectCast(_Publipostage, IEditionPonctuelle(Of Commande)).AjouterElement(cde)
    End Sub
    Public Sub AjouterElement(fact As Facture) Implements ICommandePublipostage.AjouterElement
        If (fact IsNot Nothing) AndAlso (_Publipostage IsNot Nothing) Then DirectCast(_Publipostage, IEditionPonctuelle(Of Facture)).AjouterElement(fact)
    End Sub
    ''' <summary>
    ''' Passes Nothing as the printer arguments.
    ''' </summary>
    Public Sub Print() Implements ICommandePublipostage.Print
        Print(Nothing)
    End Sub
    ''' <summary>
    ''' Does nothing when no publipostage is loaded.
    ''' </summary>
    Public Sub Print(ePrinter As ChoosePrinterEventArgs) Implements ICommandePublipostage.Print
        If (_Publipostage IsNot Nothing) Then _Publipostage.Print(True, True, ePrinter)
    End Sub
    ''' <summary>
    ''' The null check on edit runs only when a publipostage exists, so with none loaded a null edit
    ''' is accepted and nothing happens.
    ''' </summary>
    Public Sub Reedition(edit As BaseEditHistoView) Implements ICommandePublipostage.Reedition
        If (_Publipostage IsNot Nothing) Then
            If (edit Is Nothing) Then Throw New ArgumentNullException("edit")
            _Publipostage.Reedition(edit)
        End If
    End Sub
#End Region

#Region " Internals "
    ''' <summary>
    ''' These three properties give derived classes the untyped item collections of the current
    ''' publipostage, or Nothing when none is loaded.
    ''' </summary>
    Protected ReadOnly Property InternalUntypedItems As IEntityCollection
        Get
            Return If(_Publipostage IsNot Nothing, _Publipostage.UntypedItems, Nothing)
        End Get
    End Property
    Protected ReadOnly Property InternalAttenteReponseItems As IEntityCollection
        Get
            Return If(_Publipostage IsNot Nothing, _Publipostage.UntypedAttenteReponseItems, Nothing)
        End Get
    End Property
    Protected ReadOnly Property InternalRelanceItems As IEntityCollection
        Get
            Return If(_Publipostage IsNot Nothing, _Publipostage.UntypdedRelanceItems, Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Base hooks: each one checks its argument and returns Nothing, meaning no edition model.
    ''' Derived classes override the hooks they support and return a type that CreateInstance can
    ''' build from an Annee and that implements IBasePublipostage.
    ''' </summary>
    Protected Overridable Function LoadBonCommandeFabricant(cde As Commande) As Type
        If (cde Is Nothing) Then Throw New ArgumentNullException("cde")
        Return Nothing
    End Function
    Protected Overridable Function LoadRecu(fact As Facture) As Type
        If (fact Is Nothing) Then Throw New ArgumentNullException("fact")
        Return Nothing
    End Function
    Protected Overridable Function LoadAvisPrelevement(fact As Facture) As Type
        If (fact Is Nothing) Then Throw New ArgumentNullException("fact")
        Return Nothing
    End Function
    Protected Overridable Function LoadRenvoiCheque(fact As Facture) As Type
        If (fact Is Nothing) Then Throw New ArgumentNullException("fact")
        Return Nothing
    End Function
    Protected Overridable Function LoadDetailTitre(fact As Facture) As Type
        If (fact Is Nothing) Then Throw New ArgumentNullException("fact")
        Return Nothing
    End Function
    Protected Overridable Function LoadLettreAbandonCvo(fact As Facture) As Type
        If (fact Is Nothing) Then Throw New ArgumentNullException("fact")
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the model with the bon's Annee as the constructor argument. CType throws if the
    ''' created object is not an IBasePublipostage. A Nothing result leaves _Publipostage empty
    ''' after the critical message, so later Print and AjouterElement calls do nothing.
    ''' </summary>
    Private Sub InternalLoadPublipostage(modeleType As Type)
        If (modeleType Is Nothing) Then Throw New ArgumentNullException("modeleType")
        ' On crée une nouvelle instance
        ' du publipostage à partir du type et de l'année
        _Publipostage = CType(modeleType.CreateInstance(Annee), IBasePublipostage)
        ' On teste
        If (_Publipostage Is Nothing) Then
            UserMessage.MessageCritical("Erreur d'initialisation du publipostage !", "Le publipostage n'a pas pû être correctement initialisé, l'édition est par conséquent annulée.")
        End If
    End Sub
#End Region

#Region " Event Handlers "
    Private Sub _Publipostage_EditMasseLoaded(sender As Object, e As EventArgs) Handles _Publipostage.EditMasseLoaded
        ' Once the mass-edition data is loaded, every item is selected.
        _Publipostage.SelectAll()
    End Sub
    Private Sub Publipostage_NoMasseData(sender As Object, e As EventArgs) Handles _Publipostage.NoMasseData
        UserMessage.MessageInformation("Aucune édition de masse à faire", "Pour ce publipostage, la recherche n'a pas permis de trouver d'autres éléments à éditer en masse.")
    End Sub

    ' Relance
    Private Sub Publipostage_RelanceDataLoaded(sender As Object, e As EventArgs) Handles _Publipostage.RelanceDataLoaded
        ' Reminder items start with none selected.
        _Publipostage.SelectNone()
    End Sub
    Private Sub Publipostage_NoRelanceData(sender As Object, e As EventArgs) Handles _Publipostage.NoRelanceData
        UserMessage.MessageInformation("Aucune édition de relance à faire", "Pour ce publipostage, la recherche n'a pas permis de trouver d'autres édition à relancer.")
    End Sub

    ' Réponse
    Private Sub Publipostage_ReponseDataLoaded(sender As Object, e As EventArgs) Handles _Publipostage.ReponseDataLoaded
        ' Pending-reply items likewise start with none selected.
        _Publipostage.SelectNone()
    End Sub
    Private Sub Publipostage_NoReponseData(sender As Object, e As EventArgs) Handles _Publipostage.NoReponseData
        UserMessage.MessageInformation("Aucune validation à faire", "Pour ce publipostage, la recherche n'a pas permis de trouver d'autres éléments en attente pour lesquels la validation de la réponse est à effectuer.")
    End Sub
#End Region

End Class
End Namespace
