Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Facturation.Objets
Imports GallaTor.Extensions
Imports Lordaren.InterServices.Data
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Objets
Imports Lordaren.Facturation.Core
Imports Microsoft.Data.SqlClient

Namespace Objets
''' <summary>Collection d'articles de facturation.</summary>
<Serializable()> _
Public NotInheritable Class ArticleCollection
   Inherits BaseUpdatableDataEntityCollection(Of Article)

#Region "Constructeur"
   Private Sub New()
   End Sub
#End Region

#Region "Accesseurs en base de données de la collection"
   ''' <summary>Retourne l'objet connection à la base de données de la facturation, pour la sauvegarde de la collection.</summary>
   Protected Overrides ReadOnly Property UpdateDataWorker As DBWorker
      Get
         Return InterServicesDataWorker.NewInstance()
      End Get
   End Property
#End Region

#Region "Sérialisation"
   ''' <summary>Constructeur de déserialialisation pour le remoting (cf. ISerializable)</summary>
   Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
   End Sub
   ''' <summary>Sérialise les données spécifiques de la collection pour le Remoting</summary>
   <System.Security.SecurityCritical()> _
   Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
   End Sub
#End Region

#Region "Nombres d'éléments"
   ''' <summary>Renvoie TRUE si cette liste d'articles contient un article dont le champ NombreElement est un nombre décimal, FALSE dans le ca contraire.</summary>
   Public ReadOnly Property NombreElementsContainsDecimales As Boolean
      Get
         ' Any stops at the first article with decimals, and deleted items are counted too because
         ' Items is used, not ActiveItems.
         Return (From art In Items Where art.NombreElementAvecDecimales Select art.IdArticle).Any()
      End Get
   End Property
#End Region

#Region "Bilans comptables"
   ''' <summary>
   ''' Renvoie un dictionnaire de clé le numéro de compte analytique et de valeur le montant à affecter à ce numéro de compte.
   ''' </summary>
   Public ReadOnly Property ImputationsComptables() As BilanImputationComptaDictionary
      Get
         Dim totaux As New BilanImputationComptaDictionary
         ' Only active articles are totalled.
         For Each article As Article In Me.ActiveItems
            Dim elt As New BilanImputationCompta(article)
            ' Articles with the same analytic account are merged with the += operator of
            ' BilanImputationCompta. For example, three articles where two share an account give
            ' two entries.
            If totaux.ContainsKey(elt.IdUniqueNumeroCompteAnalytique) Then
               totaux(elt.IdUniqueNumeroCompteAnalytique) += elt
            Else
               totaux.Add(elt.IdUniqueNumeroCompteAnalytique, elt)
            End If
         Next article
         Return totaux
      End Get
   End Property
   Public ReadOnly Property BilanCvo As ITotauxCvo
      Get
         ' A fresh total is built on every read, so the result reflects the articles at the time
         ' of the call.
         Dim bilan As New TotalCvo
         For Each article As Article In ActiveItems
            bilan.AddCvo(article, False)
         Next article
         Return bilan
      End Get
   End Property
#End Region

#Region "Factories"
   Public Shared Function NewInstance() As ArticleCollection
      Return New ArticleCollection()
   End Function
   Public Shared Function NewInstance(queryResult As IEnumerable(Of Article)) As ArticleCollection
      Dim f As ArticleCollection = NewInstance()
      ' Builds the collection from an already materialised query result instead of from the
      ' database.
      f.InitializeCollection(queryResult)
      Return f
   End Function
#End Region

#Region "Chargement des articles d'une facture"
   ''' <summary>Chargement de l'ensemble des articles liés à une facture.</summary>
   ''' <param name="fact">Facture pour laquelle les articles doivent être chargés.</param>
   Public Shared Function Load(fact As Facture) As ArticleCollection
      If fact Is Nothing Then Throw New ArgumentNullException("fact")
      ' The invoice's id is used; the Facture object itself is not kept.
      Return Load_Fact(fact.IdFacture, Nothing)
   End Function
   ''' <summary>Chargement de l'ensemble des articles liés à une facture.</summary>
   ''' <param name="fact">Facture pour laquelle les articles doivent être chargés.</param>
   ''' <param name="handler">Handler de gestion des erreurs du DataWorker.</param>
   Public Shared Function Load(fact As Facture, handler As EventHandler(Of DataProcessingEventArgs)) As ArticleCollection
      If fact Is Nothing Then Throw New ArgumentNullException("fact")
      Return Load_Fact(fact.IdFacture, handler)
   End Function
   ''' <summary>Chargement de l'ensemble des articles liés à une facture.</summary>
   ''' <param name="idFacture">Identifiant unique de la facture (code facture) pour laquelle les articles doivent être chargés.</param>
   Public Shared Function Load(idFacture As Integer) As ArticleCollection
      Return Load_Fact(idFacture, Nothing)
   End Function
   ''' <summary>Chargement de l'ensemble des articles liés à une facture.</summary>
   ''' <param name="idFacture">Identifiant unique de la facture (code facture) pour laquelle les articles doivent être chargés.</param>
   ''' <param name="handler">Handler de gestion des erreurs du DataWorker.</param>
   Public Shared Function Load(idFacture As Integer, handler As EventHandler(Of DataProcessingEventArgs)) As ArticleCollection
      Return Load_Fact(idFacture, handler)
   End Function
   ''' <summary>Processus de chargement des articles depuis la base de données.</summary>
   ''' <param name="idFacture">Identifiant unique de la facture (code facture) pour laquelle les articles doivent être chargés.</param>
   ''' <param name="handler">Handler de gestion des erreurs du DataWorker.</param>
   Private Shared Function Load_Fact(idFacture As Integer, handler As EventHandler(Of DataProcessingEventArgs)) As ArticleCollection
      ' A zero or negative id returns Nothing before any worker is created or any event is
      ' connected.
      If (idFacture <= 0) Then Return Nothing
      Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      Dim col As ArticleCollection = NewInstance()
      ' Connected before the query so that errors raised during GetDataTable reach the handler.
      ConnectDataProcessingEvents(col, dw, handler)
      Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_ARTICLE", _
                                            New SqlParameter("@CdFacture", idFacture))
      ' A missing table gives Nothing; an invoice with no articles gives an empty collection.
      If (dt Is Nothing) Then
         col = Nothing
      Else : col.Fill(True, False, dt)
      End If
      DisconnectDataProcessingEvents(col, dw, handler)
      Return col
   End Function
#End Region

End Class
End Namespace
