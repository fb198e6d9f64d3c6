Imports Lordaren.Facturation.Core
Imports Lordaren.Facturation.Objets
Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports System.ComponentModel
Imports Microsoft.Data.SqlClient
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports GallaTor.Extensions
Imports GallaTor.Data.SqlServer

Namespace Objets
''' <summary>Objet article de facturation (ligne saisie manuellement).</summary>
<Serializable()> _
Public NotInheritable Class Article
   Inherits BaseArticle
   Implements ICopyable(Of Article)

#Region "Constructeur"
   ''' <summary>Constructeur de base</summary>
   Public Sub New()
      ' The concrete type is passed to the base class, which keeps it for the entity.
      MyBase.New(GetType(Article))
   End Sub
   ''' <summary>Constructeur initialisant les données depuis les données issues de la base de données.</summary>
   ''' <param name="dRow">Données source de l'objet issues de la base de données.</param>
   ''' <param name="rowPosition">Position de l'objet dans la DataTable d'origine.</param>
   Private Sub New(dRow As DataRow, rowPosition As Integer)
      MyBase.New(GetType(Article), dRow, rowPosition)
   End Sub
#End Region

#Region "Sérialisation"
   ''' <summary>Constructeur de désérialisation pour le remoting (cf. ISerializable)</summary>
   Private Sub New(info As SerializationInfo, context As StreamingContext)
      MyBase.New(info, context)
   End Sub
   ''' <summary>Sérialise les données spécifiques de l'article pour le Remoting</summary>
   <System.Security.SecurityCritical()> _
   Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
   End Sub

   ''' <summary>
   ''' Serialisation rapide de données spécifiques à cette classe.
   ''' </summary>
   Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
      If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
      MyBase.InternalSerializeOwnedData(writer, context)
      With writer
         ' Written after the base data; the read in InternalDeserializeOwnedData must stay in the
         ' same order and use the same type.
         .WriteOptimized(_BellemexCleRdo)
      End With
   End Sub
   ''' <summary>
   ''' Déserialisation rapide de données spécifiques à cette classe.
   ''' </summary>
   Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
      If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
      MyBase.InternalDeserializeOwnedData(reader, context)
      With reader
         _BellemexCleRdo = .ReadOptimizedString()
      End With
   End Sub
#End Region

#Region "Copie"
   ''' <summary>Retourne une copie de cet article.</summary>
   <EditorBrowsable(EditorBrowsableState.Advanced)> _
   Public Shadows Function Copy() As Article Implements ICopyable(Of Article).Copy
      Return CopyCore()
   End Function
#End Region

#Region "Données de la base de données"
   ''' <summary>Rechargement de la ligne de données depuis la base de données</summary>
   Protected Overrides ReadOnly Property ReloadDataRow As DataRow
      Get
         ' A reload reads the row again by the article's own id.
         Return ReadData(IdArticle)
      End Get
   End Property
#End Region

#Region "Accesseurs à la base de données"
   ''' <summary>Retourne l'objet connection à la base de données de la facturation.</summary>
   Protected Overrides ReadOnly Property UpdateDataWorker As DBWorker
      Get
         Return InterServicesDataWorker.NewInstance()
      End Get
   End Property
#End Region

#Region "Remplissage de l'article depuis une ligne de données de la base de données"
   ''' <summary>Rempli l'objet <see cref="Article" /> depuis une ligne de données de la base de données.</summary>
   ''' <param name="dRow">Ligne de la table de données d'origine.</param>
   ''' <param name="rowPosition">La position de la ligne de données.</param>
   ''' <remarks>La position de la ligne de données est utilisée pour identifier les messages d'erreur.
   ''' Dans le cas où cette procédure de remplissage n'est pas utilisée dans un contexte de chargement multiple d'objets,
   ''' il suffit de passer la valeur 1 pour ce paramètre <paramref name="rowPosition" />.</remarks>
   Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
      If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")
      ' IDArticle and CdFacture must not be null in the row, because CInt on DBNull throws.
      SetObjectDatabasePrimaryKeyValue(CInt(dRow("IDArticle")))
      Me.InternalParentCode = CInt(dRow("CdFacture"))
      ' A null key becomes String.Empty and a present one is trimmed, so the property never holds
      ' Nothing after a load.
      If Not dRow.IsNull("BellemexCleRdo") Then _BellemexCleRdo = dRow("BellemexCleRdo").ToString().Trim() Else _BellemexCleRdo = String.Empty
      ' The base fill runs last, after the key and parent code are set.
      MyBase.FillEntityFromDataRow(dRow, rowPosition)
   End Sub

   ''' <summary>Mise à jour de l'article par dbo.Action_FAC_ARTICLE.</summary>
   Protected Overrides Function InternalSaveEntityToDatabase(mode As String) As Boolean
      Dim pIdArticle As New SqlParameter("@IdArticle", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(IdArticle))}
      Dim success As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_ARTICLE",
         New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
         pIdArticle,
         New SqlParameter("@CdFacture", SqlDbType.Int) With {.Value = FillParameter(CodeFacture)},
         New SqlParameter("@NbElement", SqlDbType.Decimal) With {.Precision = 9, .Scale = 3, .Value = FillParameter(NombreElement)},
         New SqlParameter("@CdTarifArticle", SqlDbType.Int) With {.Value = FillParameter(CodeTarifArticle)},
         New SqlParameter("@Observations", SqlDbType.VarChar, 255) With {.Value = FillParameter(Observations)},
         New SqlParameter("@TauxRemise", SqlDbType.Decimal) With {.Precision = 5, .Scale = 4, .Value = FillParameter(TauxRemise)},
         New SqlParameter("@BellemexCleRdo", SqlDbType.VarChar, 50) With {.Value = FillParameter(_BellemexCleRdo)}))
      ' Sur une insertion, la procédure rend la clé créée.
      If success AndAlso mode = ModeInsert AndAlso TypeOf pIdArticle.Value Is Integer Then SetObjectDatabasePrimaryKeyValue(pIdArticle.Value)
      Return success
   End Function
#End Region

   Protected Overrides Sub OnValidating(e As ValidatingEventArgs)
      If (e Is Nothing) Then Throw New ArgumentNullException("e")
      ' Base validation runs first; this check can only turn the result to False, never back to
      ' True.
      MyBase.OnValidating(e)
      ' Only zero is refused; a negative count passes this check.
      If (NombreElement = 0) Then
         UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le nombre d'éléments doit être différent de zéro !")
         e.Validated = False
      End If
   End Sub

   Public Overrides ReadOnly Property TypeEntiteMetier() As String
      Get
         Return "Article d'une facture"
      End Get
   End Property

#Region "Code de facture d'origine de l'article"
   ''' <summary>
   ''' Alias of InternalParentCode; events are raised only when the value really changes.
   ''' </summary>
   Public Property CodeFacture As Integer
      Get
         Return Me.InternalParentCode
      End Get
      Set(value As Integer)
         If (Not Object.Equals(InternalParentCode, value)) Then
            OnPropertyChanging("CodeFacture")
            InternalParentCode = value
            OnPropertyChanged("CodeFacture")
         End If
      End Set
   End Property
#End Region

#Region "Clé de regroupement rdo"
   Private _BellemexCleRdo As String
   ''' <summary>Renvoie ou fixe la clé de regroupement dans RDO.</summary>
   ''' <value>Une chaine de caractères.</value>
   Public Overloads Property BellemexCleRdo As String
      Get
         Return _BellemexCleRdo
      End Get
      Set(value As String)
         ' Object.Equals sees Nothing and String.Empty as different, so going from one to the
         ' other raises both events.
         If (Not Object.Equals(_BellemexCleRdo, value)) Then
            OnPropertyChanging("BellemexCleRdo")
            _BellemexCleRdo = value
            OnPropertyChanged("BellemexCleRdo")
         End If
      End Set
   End Property
#End Region

#Region "Accesseurs en base de données"
   Private Shared Function ReadData(idArticle As Integer) As DataRow
      Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      Return dw.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_ARTICLE", _
                                                        New SqlParameter("@IdArticle", idArticle))
   End Function

   Public Shared Function Load(idArticle As Integer) As Article
      ' A zero or negative id returns Nothing without querying the database.
      If (idArticle <= 0) Then Return Nothing
      Dim row As DataRow = ReadData(idArticle)
      ' rowPosition 1 is the value the fill remarks ask for when a single object is loaded.
      Return If(row IsNot Nothing, New Article(row, 1), Nothing)
   End Function
#End Region

End Class
End Namespace
