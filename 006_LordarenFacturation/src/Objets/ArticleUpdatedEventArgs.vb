Imports System.Diagnostics
Imports GallaTor.Objets.Core

Namespace Objets
''' <summary>Objet contenant les informations envoyées lors d'un évènement de modification d'un article.</summary>
<DebuggerStepThrough()> _
Public NotInheritable Class ArticleUpdatedEventArgs
   Inherits EventArgs

#Region "Constructeurs"
   ''' <summary>Construit un nouvel objet ArticleUpdatedEventArgs</summary>
   ''' <param name="currentArticle">Article mis à jour concerné par l'évènement.</param>
   ''' <param name="action">Action réalisée sur l'objet concerné par l'évènement.</param>
   ''' <remarks>Une copie de l'instance <paramref name="currentArticle" /> est effectuée lors de la création de l'objet {ArticleUpdatedEventArgs} pour préserver ses données au moment où il a été passé en paramètre.</remarks>
   Public Sub New(ByVal currentArticle As Article, ByVal action As ActionRealiseSurObjet)
      ' Checked because Copy is called on the argument next.
      If (currentArticle Is Nothing) Then Throw New ArgumentNullException("currentArticle")
      ' The snapshot keeps the article as it was when the event was raised, and changes a handler
      ' makes to it do not reach the source article.
      _CurrentArticle = currentArticle.Copy()
      _Action = action
   End Sub
#End Region

#Region "Accesseurs"
   ''' <summary>Accesseur en lecture seule sur l'article actuel concerné par l'action.</summary>
   ''' <value>Un <see cref="Article" />.</value>
   Public ReadOnly Property CurrentArticle As Article
      Get
         Return _CurrentArticle
      End Get
   End Property

   ''' <summary>Accesseur en lecture seule sur l'action réalisée sur l'objet.</summary>
   ''' <value>Une valeur de type <see cref="ActionRealiseSurObjet" />.</value>
   Public ReadOnly Property Action As ActionRealiseSurObjet
      Get
         Return _Action
      End Get
   End Property
#End Region

#Region "Stockage des données"
   Private _CurrentArticle As Article
   Private _Action As ActionRealiseSurObjet
#End Region
End Class
End Namespace
