Imports System.Runtime.Serialization
Imports System.Security

Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

Namespace Objets
#Region " Class CotisationForValidation "

  ''' <summary>
  ''' Cotisation Facultative pour validation
  ''' </summary>
  ''' <remarks></remarks>
  <Serializable> _
  Public NotInheritable Class CotisationForValidationFacultatif : Inherits Cotisation : Implements ICopyable(Of CotisationForValidationFacultatif)

#Region " Constructeurs "
    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CotisationForValidation" />.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CotisationForValidation" />
    '''   à partir d'une ligne d'une table de données.
    ''' </summary>
    ''' <param name="dRow">Ligne de la table de données contenant les informations
    '''   nécessaires à l'initialisation de l'objet.</param>
    ''' <param name="rowPosition">Position de la ligne dans la table de données.</param>
    ''' <exception cref="ArgumentNullException">Si <paramref name="dRow" /> vaut null
    '''   (Nothing en VB).</exception>
    ''' <remarks></remarks>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
      ' Private, so outside code cannot build an instance straight from a row.
      MyBase.New(dRow, rowPosition)
    End Sub

    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CotisationForValidation" />
    '''   (<see cref="SerializationInfo" /> et <see cref="StreamingContext" />) à partir
    '''   des informations sérialisées contenues dans <paramref name="info" />.
    ''' </summary>
    ''' <param name="info">Informations sérialisées à utiliser pour initialiser les données
    '''   de l'objet.</param>
    ''' <param name="context">Contexte de sérialisation courant.</param>
    ''' <exception cref="ArgumentNullException">Si <paramref name="info" /> vaut null (Nothing
    '''   en VB).</exception>
    ''' <remarks>Cette procédure surcharge de la classe de base n'est pas utilisée
    '''   par le runtime même si la signature de la procédure est identique à celle utilisée
    '''   par la classe de base.</remarks>
    ''' <CodeExtension>
    ''' OK
    ''' </CodeExtension>
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Dans une classe dérivée de la classe <see cref="SerializableEntity" />
    ''' ou d'une de ses classes dérivées, rempli le paramètre <paramref name="info" />
    ''' des informations nécessaires à la sérialisation de l'objet courant.
    ''' </summary>
    ''' <param name="info">Objet à remplir pour la sérialisation.</param>
    ''' <param name="context">Contexte afférent à la sérialisation.</param>
    ''' <remarks>Cette procédure surcharge de la classe de base n'est pas utilisée
    '''   par le runtime même si la signature de la procédure est identique à celle utilisée
    '''   par la classe de base.</remarks>
    ''' <CodeExtension>
    ''' OK
    ''' </CodeExtension>
    <SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext)
      ' This class adds no fields, so only base data is written. Any field added here must be
      ' written in this method and read back in the serialization constructor.
      MyBase.GetObjectData(info, context)
    End Sub
#End Region

#Region " Méthodes Copy "
    ''' <summary>
    ''' Retourner une copie de l'objet implémentant l'interface <see cref="ICopyable(Of T)" />.
    ''' </summary>
    ''' <returns>Nouvelle instance de l'objet <see cref="CotisationForValidation" />.</returns>
    ''' <remarks></remarks>
    ''' <CodeExtension>
    ''' OK
    ''' </CodeExtension>
    Public Shadows Function Copy() As CotisationForValidationFacultatif _
        Implements ICopyable(Of CotisationForValidationFacultatif).Copy
      ' Shadows the base Copy so callers get this type without a cast; the copy itself is produced
      ' by the base CopyCore.
      Return MyBase.CopyCore(Of CotisationForValidationFacultatif)()
    End Function
#End Region

#Region " Membres de DataEntity "
    ''' <summary>
    ''' Remplir l'objet à partir d'un objet <see cref="DataRow" />.
    ''' </summary>
    ''' <param name="dRow">Objet <see cref="DataRow" />.</param>
    ''' <param name="rowPosition">Position de l'objet <see cref="DataRow" /> dans la collection.</param>
    ''' <exception cref="ArgumentNullException">Si <paramref name="dRow" /> vaut null (Nothing en VB).</exception>
    ''' <remarks></remarks>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
      ' No extra columns are read, so the row must have the shape Cotisation expects.
      MyBase.FillEntityFromDataRow(dRow, rowPosition)
    End Sub

    ''' <summary>
    ''' Obtenir le libellé du type de l'entité métier au pluriel.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property TypeEntiteMetier() As String
      Get
        Return "Cotisation pour validation art. facultatif"
      End Get
    End Property
#End Region

#Region " Membres liés aux articles facultatifs "
    ''' <summary>
    ''' Computed on every read from ArticlesTous, so it raises no change event itself. The select
    ''' and clear methods announce it through the two notification helpers. Returns False when
    ''' ArticlesTous is empty or holds only mandatory articles.
    ''' </summary>
    Public ReadOnly Property ArticlesFacultatifsSelectionnes() As Boolean
      Get
        For Each cotArticle As CotisationArticle In Me.ArticlesTous.Values
          If cotArticle.Facultatif AndAlso cotArticle.Selectionne Then Return True
        Next
        Return False
      End Get
    End Property

    ''' <summary>
    ''' Retourner le montant TTC dû par le client lié à
    '''   la sélection ou le déselection de l'article facultatif.
    ''' </summary>
    ''' <value></value>
    ''' <returns><c>String.Empty</c> si aucun article facultatif n'a été sélectionné.
    '''   Sinon, retourner le signe + suivi du montant TTC des articles facultatifs.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LibelleAjoutTtcFacultatif() As String
      Get
        ' This guard keeps the label empty when nothing optional is selected. Otherwise a "+"
        ' amount would appear. The amount comes from TotalTtcFacultatifSeul; this property only
        ' adds the "+ " prefix.
        If Not Me.ArticlesFacultatifsSelectionnes Then Return String.Empty
        Return "+ " & Me.TotalTtcFacultatifSeul.ToCurrencyString(2)
      End Get
    End Property

    ''' <summary>
    ''' Sélectionner tous les articles facultatifs.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AjouteArticlesFacultatifs()
      ' A validated levy is locked. The user gets a critical message, and neither the articles nor
      ' the notifications are touched.
      If Me.CotisationValidee Then
        UserMessage.MessageCritical( _
                "Action interdite", "Il n'est pas possible d'enregistrer la validation des articles facultatifs car cette cotisation est verrouillée !")
        Exit Sub
      End If

      ' Changing is raised before any article flag moves, so listeners can still read the old
      ' state and label.
      Me.OnPropertyChangingValidation()

      For Each cotArticle As CotisationArticle In Me.ArticlesTous.Values
        ' Mandatory articles keep their current Selectionne value; only optional ones are forced
        ' to selected.
        If cotArticle.Facultatif Then cotArticle.Selectionne = True
      Next

      ' Raised even when every optional article was already selected, since no comparison with the
      ' previous state is made.
      Me.OnPropertyChangedValidation()
    End Sub

    ''' <summary>
    ''' Désélectionner tous les articles facultatifs.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OterArticlesFacultatifs()
      ' Same lock rule as AjouteArticlesFacultatifs: nothing is changed or notified on a validated
      ' levy.
      If Me.CotisationValidee Then
        UserMessage.MessageCritical( _
                "Action interdite", "Il n'est pas possible de retirer la validation des articles facultatifs car cette cotisation est verrouillée !")
        Exit Sub
      End If

      Me.OnPropertyChangingValidation()

      For Each cotArticle As CotisationArticle In Me.ArticlesTous.Values
        ' Afterwards ArticlesFacultatifsSelectionnes is False and LibelleAjoutTtcFacultatif is
        ' empty.
        If cotArticle.Facultatif Then cotArticle.Selectionne = False
      Next

      Me.OnPropertyChangedValidation()
    End Sub

    Private Sub OnPropertyChangingValidation()
      ' The names are passed as strings, so they must match ArticlesFacultatifsSelectionnes and
      ' LibelleAjoutTtcFacultatif exactly. Renaming either property without updating this array
      ' and the one below leaves bound views showing stale values.
      MyBase.OnPropertyChanging(New String() {"ArticlesFacultatifsSelectionnes", "LibelleAjoutTtcFacultatif"})
    End Sub

    Private Sub OnPropertyChangedValidation()
      MyBase.OnPropertyChanged(New String() {"ArticlesFacultatifsSelectionnes", "LibelleAjoutTtcFacultatif"})
    End Sub
#End Region

  End Class
#End Region

#Region " Class CotisationForValidationCollection "

  ''' <summary>
  ''' Collection d'objets <see cref="CotisationForValidation" />.
  ''' </summary>
  ''' <remarks></remarks>
  <Serializable> _
  Public NotInheritable Class CotisationForValidationFacultatifCollection : Inherits BaseUpdatableDataEntityCollection(Of CotisationForValidationFacultatif)

#Region " Constructeurs "
    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CotisationForValidationCollection" />.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()
      ' Private: instances are created through NewInstance.
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CotisationForValidationCollection" />
    '''   (<see cref="SerializationInfo" /> et <see cref="StreamingContext" />) à partir
    '''   des informations sérialisées contenues dans <paramref name="info" /> en utilisant
    '''   le mode de sérialisation par défaut.
    ''' </summary>
    ''' <param name="info">Informations sérialisées à utiliser pour créer l'objet.</param>
    ''' <param name="context">Contexte de sérialisation courant.</param>
    ''' <exception cref="ArgumentNullException">Si <paramref name="info" /> vaut
    '''   null (Nothing en VB).</exception>
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub
#End Region

#Region " Membres de DataEntityCollection "
    ''' <summary>
    ''' Cette méthode est appelée avant le chargement final de la collection.
    ''' </summary>
    ''' <returns>Objet en cours de chargement ou Null.</returns>
    ''' <param name="element">Objet en cours de chargement.</param>
    ''' <exception cref="ArgumentNullException">Si <paramref name="element" /> vaut
    ''' null (Nothing en VB).</exception>
    ''' <remarks>Utiliser cette méthode pour déclencher tout traitement spécifique
    ''' de la collection lors de son chargement final comme inscrire le
    ''' conteneur de l'élément chargé ou mettre à jour les membres spécifiques
    ''' à la collection courante.</remarks>
    Protected Overrides Function ProcessLoadingElement( _
        ByVal element As CotisationForValidationFacultatif) As CotisationForValidationFacultatif
      ' A null element aborts the load with an exception instead of being skipped.
      If element Is Nothing Then Throw New ArgumentNullException("element")

      ' Renseigner le numéro de facture en cours.
      Dim numeroOrdre = element.FactureNumeroOrdre

      ' Retourner l'élément.
      Return element
    End Function
#End Region

#Region " Membres d'UpdatableDataEntityCollection "
    ''' <summary>
    ''' Obtenir l'objet <see cref="DBWorker" /> permettant la mise à jour des données.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
      Get
        Return InterServicesDataWorker.NewInstance()
      End Get
    End Property
#End Region

#Region " Shared Methods "
    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CotisationForValidationCollection" />.
    ''' </summary>
    ''' <returns>Une nouvelle instance de la classe <see cref="CotisationForValidationCollection" />.</returns>
    ''' <remarks></remarks>
    Public Shared Function NewInstance() As CotisationForValidationFacultatifCollection
      Return New CotisationForValidationFacultatifCollection
    End Function

    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CotisationForValidationCollection" />
    ''' à partir d'une liste d'objets.
    ''' </summary>
    ''' <param name="queryResult">Collection d'objets servant à initialiser
    '''   les données de la nouvelle collection.</param>
    ''' <returns>Une nouvelle instance de la classe <see cref="CotisationForValidationCollection" />.</returns>
    ''' <exception cref="ArgumentNullException">Si <paramref name="queryResult" /> vaut
    ''' null (Nothing en VB).</exception>
    ''' <remarks></remarks>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of CotisationForValidationFacultatif)) As CotisationForValidationFacultatifCollection
      ' The collection is built through NewInstance and then filled with queryResult as given.
      Dim col As CotisationForValidationFacultatifCollection = CotisationForValidationFacultatifCollection.NewInstance()
      col.InitializeCollection(queryResult)
      Return col
    End Function

    Public Shared Function Load(ByVal typCot As TypeCotisation) As CotisationForValidationFacultatifCollection
      Return CotisationForValidationFacultatifCollection.LoadTypeCot(typCot, Nothing)
    End Function

    Public Shared Function Load(ByVal typCot As TypeCotisation, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CotisationForValidationFacultatifCollection
      Return CotisationForValidationFacultatifCollection.LoadTypeCot(typCot, handler)
    End Function

    Private Shared Function LoadTypeCot(ByVal typCot As TypeCotisation, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CotisationForValidationFacultatifCollection
      ' A null type is a caller error. A type with no positive identifier is not an error and
      ' returns Nothing instead of an empty collection, so callers must test for Nothing.
      If typCot Is Nothing Then Throw New ArgumentNullException("typCot")

      If typCot.IdTypeCotisation <= 0 Then Return Nothing

      Dim wrk As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

      Dim col As CotisationForValidationFacultatifCollection = CotisationForValidationFacultatifCollection.NewInstance()
      ' Hooked before the query so the handler receives processing events from both the read and
      ' the Fill.
      BaseDataEntityCollection(Of CotisationForValidationFacultatif).ConnectDataProcessingEvents(col, wrk, handler)

      Dim dt As DataTable = wrk.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_COMPL_COTISATION_CotisationForValidation", _
          New SqlParameter("@CdTypeCotisation", typCot.IdTypeCotisation))
      ' When GetDataTable returns Nothing, the method returns Nothing rather than an empty
      ' collection.
      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, False, dt)
      End If

      BaseDataEntityCollection(Of CotisationForValidationFacultatif).DisconnectDataProcessingEvents(col, wrk, handler)

      Return col
    End Function
#End Region

  End Class
#End Region

End Namespace
