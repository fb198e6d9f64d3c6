' Represents an article category owned by an organisation: it is read from and saved to the
' database through stored procedures and cached per organisation in a shared dictionary. Rows fill
' an instance. Validation runs before a save: organisation code, category code and label are
' required, and a new code must not already exist. Both the standard and the fast serializer are
' supported. GetCategorieArticle and CategorieArticleExists look up the cache by organisation id
' and trimmed code, and load a missing entry on demand. A successful save evicts that entry and
' clears the ReferenceArticle and TarifArticle caches. A "[ALL]" sentinel instance stands for
' every category.
Imports System.Data.Common
Imports Lordaren.Core.Objets
Imports Lordaren.InterServices.Objets
Imports Lordaren.InterServices.Data
Imports GallaTor.Data
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Security

Namespace Objets

    <Serializable()>
    Public NotInheritable Class CategorieArticle
        Inherits BaseLordarenUpdatableDataEntity
        Implements GallaTor.Objets.Core.ICopyable(Of CategorieArticle)

#Region " Champs privés "

        ''' <summary>
        ''' Sentinel code that marks the "all categories" pseudo-entity; in this class it is only
        ''' assigned by AllCategorieArticle and only tested by IsAllCategorieArticle.
        ''' </summary>
        Private Const _ALL_CATEGORIE_ID As String = "[ALL]"

        Private _IDCategorie As String
        Private _LibCategorie As String

#End Region

#Region " Constructeurs "

        Public Sub New()
            ' The data-row constructor passes the same four rules, so new and loaded categories
            ' carry identical authorization settings.
            MyBase.New(RegleAutorisationEntite.Creation, RegleAutorisationEntite.Modification, RegleAutorisationEntite.Modification, RegleAutorisationEntite.Modification)
            _IDCategorie = String.Empty
            _LibCategorie = String.Empty
        End Sub

        ''' <summary>
        ''' Used only by Load, always with rowPosition 1; the base receives the row and position.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(RegleAutorisationEntite.Creation, RegleAutorisationEntite.Modification, RegleAutorisationEntite.Modification, RegleAutorisationEntite.Modification, dRow, rowPosition)
        End Sub

#End Region

#Region " Soutien à la sérialisation "

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Write order must match InternalDeserializeOwnedData exactly: base data first, then code,
        ''' then label; reordering either side corrupts every stream written before the change.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            With writer
                .WriteOptimized(_IDCategorie)
                .WriteOptimized(_LibCategorie)
            End With
        End Sub
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                _IDCategorie = .ReadOptimizedString()
                _LibCategorie = .ReadOptimizedString()
            End With
        End Sub

#End Region


        '=======================================
        Public Shadows Function Copy() As CategorieArticle Implements GallaTor.Objets.Core.ICopyable(Of CategorieArticle).Copy
            ' CopyCore returns the base type, so the cast gives callers a typed copy through
            ' ICopyable.
            Return CType(MyBase.CopyCore(), CategorieArticle)
        End Function

        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Reload queries with the trimmed code and the current organisation code, so it
                ' follows any change made to either since loading.
                Return ReadData(IdCategorie, CodeOrganisme)
            End Get
        End Property

        '=======================================
        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

        '=============================================================
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean

            Dim result As GallaTor.Data.QueryResult
            ' Sizes bound what is sent: a one-character mode, a code of up to 5 characters, a
            ' 5-character organisation code and a label of up to 30 characters.
            Dim pMode As New SqlParameter("@MODE", SqlDbType.Char, 1)
            Dim pIDCategorie As New SqlParameter("@IdCategorie", SqlDbType.VarChar, 5)
            Dim pCDOrganisme As New SqlParameter("@CdOrganisme", SqlDbType.Char, 5)
            Dim pLibCategorie As New SqlParameter("@LibCategorie", SqlDbType.VarChar, 30)

            pMode.Value = FillParameter(mode)
            pIDCategorie.Value = FillParameter(IdCategorie)
            pCDOrganisme.Value = FillParameter(CodeOrganisme)
            pLibCategorie.Value = FillParameter(LibelleCategorie)

            ' One procedure serves every save mode; the mode received from the base is forwarded
            ' unchanged with the three fields.
            result = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_CATEGORIE_ARTICLE", pMode, pIDCategorie, pCDOrganisme, pLibCategorie)

            ' Caches are touched only after a successful save. This category's entry is evicted,
            ' and the ReferenceArticle and TarifArticle caches are cleared whole, so the next
            ' lookups read fresh rows.
            Dim success As Boolean = ProcessEntityWithUpdateResults(result)
            If success Then
                ResetDictionary(Me.Organisme, Me.IdCategorie)
                ReferenceArticle.ResetDictionary()
                TarifArticle.ResetDictionary()
            End If
            Return success

        End Function

        '=======================================
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Column names must match the result sets of the get procedures; ToString turns a
            ' DBNull column into an empty string, which validation then reports as missing.
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")
            With dRow
                _IDCategorie = .Item("IDCategorie").ToString
                ' Goes through the base property because this class only shadows it with a
                ' pass-through.
                MyBase.CodeOrganisme = .Item("CdOrganisme").ToString
                _LibCategorie = .Item("LibCategorie").ToString
            End With
        End Sub

        '=======================================
        Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
            ' Base validation runs first. The checks then stop at the first failure, so the user
            ' sees one warning per attempt: with an organisation set but an empty code, only the
            ' code warning appears and the label is not checked.
            If e Is Nothing Then Throw New ArgumentNullException("e")

            MyBase.OnValidating(e)
            If String.IsNullOrEmpty(CodeOrganisme) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "Le code organisme propiétaire de cette catégorie est obligatoire !")

                e.Validated = False

            ElseIf String.IsNullOrEmpty(_IDCategorie) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "Le code de cette catégorie est obligatoire !")
                e.Validated = False

            ElseIf String.IsNullOrEmpty(_LibCategorie) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "Le libellé de cette catégorie est obligatoire !")

                e.Validated = False
            ElseIf DataState = GallaTor.Objets.Core.DataState.Creation Then
                If IdExists(Me.Organisme, Me) Then
                    GallaTor.UI.Core.UserMessage.MessageWarning( _
                            WarnTitleUidExists, _
                            "Le code '{0}' n'est pas valide car il est déjà utilisé dans une autre catégorie !", _
                            _IDCategorie)
                    e.Validated = False
                End If
            End If
        End Sub

        Public Overrides Function Delete() As Boolean
            ' Refuses the deletion with a critical message when the category is in use; only
            ' otherwise does the base delete run.
            If Me.EstUtilise Then
                GallaTor.UI.Core.UserMessage.MessageCritical(WarnTitleSuppressionImpossible, _
                        "La catégorie '{0}' ne peut être supprimée car il y a des types de tarif rattachés !", _
                        _IDCategorie)
                Return False
            End If
            Return MyBase.Delete()
        End Function


#Region " Propriétés "

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return _IDCategorie
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Catégorie d'article"
            End Get
        End Property

        Public Property IdCategorie() As String
            Get
                ' The field keeps the value as set while the getter trims it: a stored "AB  "
                ' reads back as "AB", and a null field reads as an empty string.
                If String.IsNullOrEmpty(_IDCategorie) Then Return String.Empty
                Return _IDCategorie.Trim
            End Get
            Set(ByVal value As String)
                ' Change events fire only when the raw value differs; assigning the same string is
                ' a no-op.
                If Not Equals(_IDCategorie, value) Then
                    OnPropertyChanging("IdCategorie")
                    _IDCategorie = value
                    OnPropertyChanged("IdCategorie")
                End If
            End Set
        End Property

        Public Overloads Property Organisme() As Lordaren.InterServices.Objets.Organisme
            Get
                Return MyBase.Organisme
            End Get
            Set(value As Lordaren.InterServices.Objets.Organisme)
                MyBase.Organisme = value
            End Set
        End Property

        Public Shadows Property CodeOrganisme() As String
            Get
                Return MyBase.CodeOrganisme
            End Get
            Set(ByVal value As String)
                MyBase.CodeOrganisme = value
            End Set
        End Property

        Public Property LibelleCategorie() As String
            Get
                Return _LibCategorie
            End Get
            Set(ByVal value As String)
                If Not Equals(_LibCategorie, value) Then
                    OnPropertyChanging("LibelleCategorie")
                    _LibCategorie = value
                    OnPropertyChanged("LibelleCategorie")
                End If
            End Set
        End Property

        Public ReadOnly Property EstUtilise() As Boolean
            Get
                ' Short-circuits on an empty code so no usage query is sent for a category that
                ' has no code yet.
                Return Not String.IsNullOrEmpty(IdCategorie) _
                    AndAlso IsUsed(Organisme, Me)
            End Get
        End Property

        Public ReadOnly Property IsAllCategorieArticle As Boolean
            Get
                ' Compares the trimmed code, so "[ALL] " with trailing spaces also counts as the
                ' sentinel.
                Return Me.IdCategorie = _ALL_CATEGORIE_ID
            End Get
        End Property

        Public ReadOnly Property PossedeReferenceActive As Boolean
            Get
                ' Hits the database on every read: it loads this category's references and returns
                ' True at the first one with an active tariff; no collection or no active tariff
                ' gives False.
                Dim refs = ReferenceArticleCollection.Load(Me)
                If refs Is Nothing Then Return False

                For Each r As ReferenceArticle In refs
                    If r.PossedeTarifActif Then Return True
                Next r

                Return False
            End Get
        End Property

#End Region ' Propriétés 

#Region " Méthodes d'instance "

        Public Function GetTarifsOnDate(ByVal dt As Date) As TarifArticleCollection
            ' Loads the tariffs valid on the date for this category code, then keeps only those of
            ' this category's organisation; a missing or empty result yields a new empty
            ' collection, never Nothing.
            Dim tarifs = TarifArticleCollection.Load(dt, _IDCategorie)
            If (tarifs Is Nothing) OrElse (tarifs.Count = 0) Then Return TarifArticleCollection.NewInstance()

            Return TarifArticleCollection.NewInstance(tarifs.Select(Function(tar) tar).Where(Function(tar) ((tar.CodeOrganisme = Me.CodeOrganisme))))

        End Function

#End Region ' Méthodes d'instance 

#Region " Méthodes de classe "

        Private Shared Function ReadData(ByVal idCategorie As String, _
                                         ByVal codeOrganisme As String) As DataRow
            ' Returns the single matching row; Load treats a Nothing result as "not found".
            Return InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, _
                                                                                                                     "dbo.sp_get_FAC_CATEGORIE_ARTICLE", _
                                                                                                                     New SqlParameter("@IdCategorie", idCategorie), _
                                                                                                                     New SqlParameter("@CdOrganisme", codeOrganisme))
        End Function

        Private Shared Function Load(ByVal idCategorie As String, _
                                     ByVal codeOrganisme As String) As CategorieArticle
            Dim dRow = ReadData(idCategorie, codeOrganisme)
            If dRow Is Nothing Then Return Nothing
            Return New CategorieArticle(dRow, 1)
        End Function

        Public Shared Function IsUsed(ByVal orga As Organisme, ByVal cat As CategorieArticle) As Boolean
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            If cat Is Nothing Then Throw New ArgumentNullException("cat")

            ' The procedure returns a count; any value above zero means the category is
            ' referenced.
            Dim nbRef As Integer = _
                CInt(InterServicesDataWorker.NewInstance(). _
                      ExecuteScalar(CommandType.StoredProcedure, _
                                    "dbo.sp_getused_FAC_CATEGORIE_ARTICLE", _
                                    New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                                    New SqlParameter("@CdCategorie", cat.IdCategorie)))

            Return nbRef > 0
        End Function

        Public Shared Function IdExists(ByVal orga As Organisme, ByVal cat As CategorieArticle) As Boolean
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            If cat Is Nothing Then Throw New ArgumentNullException("cat")

            ' Same count pattern as IsUsed, applied to code existence within the organisation.
            Dim nbCat As Integer = _
                CInt(InterServicesDataWorker.NewInstance(). _
                      ExecuteScalar(CommandType.StoredProcedure, "dbo.sp_getexists_FAC_CATEGORIE_ARTICLE", _
                                    New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                                    New SqlParameter("@IdCategorie", cat.IdCategorie)))

            Return nbCat > 0
        End Function

        '=========================================
        '=   Dictionnaire des catégories
        '=========================================
        Private Shared _DicCategorie As CategorieArticleDictionary
        ''' <summary>
        ''' Created lazily on first access; ResetDictionary sets the field back to Nothing, so the
        ''' next access starts an empty cache.
        ''' </summary>
        Private Shared ReadOnly Property Dictionary() As CategorieArticleDictionary
            Get
                If _DicCategorie Is Nothing _
                    Then _DicCategorie = New CategorieArticleDictionary()
                Return _DicCategorie
            End Get
        End Property

        ''' <summary>
        ''' A cache hit returns the stored instance; a miss triggers one database load. Codes not
        ''' found are not cached, so each lookup of an unknown code queries again. An empty code
        ''' returns Nothing without a query.
        ''' </summary>
        Public Shared Function GetCategorieArticle(ByVal orga As Organisme, ByVal codeCategorie As String) As CategorieArticle

            If orga Is Nothing Then Throw New ArgumentNullException("orga")

            If String.IsNullOrEmpty(codeCategorie) Then Return Nothing
            Dim tkey = BuildKey(orga, codeCategorie)

            If Dictionary.ContainsKey(tkey) Then
                Return Dictionary(tkey)
            Else
                UpdateDictionary(orga, codeCategorie, tkey)
                Return If(Dictionary.ContainsKey(tkey),
                          Dictionary(tkey),
                          Nothing)
            End If
        End Function

        ''' <summary>
        ''' Shares the cache and on-demand load of GetCategorieArticle; an empty code is False
        ''' without a query.
        ''' </summary>
        Public Shared Function CategorieArticleExists(ByVal orga As Organisme, ByVal codeCategorie As String) As Boolean
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            If String.IsNullOrEmpty(codeCategorie) Then Return False
            Dim tkey = BuildKey(orga, codeCategorie)

            If Dictionary.ContainsKey(tkey) Then
                Return True
            Else
                UpdateDictionary(orga, codeCategorie, tkey)
                Return Dictionary.ContainsKey(tkey)
            End If
        End Function

        Private Shared Sub UpdateDictionary(ByVal orga As Organisme, ByVal codeCategorie As String, ByVal tkey As String)
            ' A ce niveau, SEULEMENT si le code existe en base...
            Dim cat = Load(codeCategorie, orga.IdOrganisme)
            ' Only categories that exist in the database enter the cache.
            If Not cat Is Nothing Then Dictionary.Add(tkey, cat)
        End Sub

        Private Shared Function BuildKey(ByVal orga As Organisme, ByVal codeCategorie As String) As String
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            If String.IsNullOrEmpty(codeCategorie) Then Throw New ArgumentNullException("codeCategorie")
            ' Key is organisation id, the "¤" separator, then the trimmed code: organisation
            ' "ORG01" with code " A1 " gives "ORG01¤A1".
            Return orga.IdOrganisme & "¤" & codeCategorie.Trim
        End Function

        ''' <summary>
        ''' Drops the whole cache; every organisation's entries reload on next lookup.
        ''' </summary>
        Public Shared Sub ResetDictionary()
            _DicCategorie = Nothing
        End Sub

        ''' <summary>
        ''' Removes one key only. It does nothing when the cache has never been built or the code is
        ''' empty.
        ''' </summary>
        Private Shared Sub ResetDictionary(ByVal orga As Organisme, ByVal codeCategorie As String)
            If Not _DicCategorie Is Nothing Then
                If orga Is Nothing Then Throw New ArgumentNullException("orga")
                If Not String.IsNullOrEmpty(codeCategorie) Then
                    Dim tkey = BuildKey(orga, codeCategorie)
                    If _DicCategorie.ContainsKey(tkey) Then _DicCategorie.Remove(tkey)
                End If
            End If
        End Sub

#End Region ' Méthodes de classe 

#Region " Instances partagées "

        ''' <summary>
        ''' Each read builds a new, unsaved instance with no organisation. Identify it with
        ''' IsAllCategorieArticle rather than by reference.
        ''' </summary>
        Public Shared ReadOnly Property AllCategorieArticle As CategorieArticle
            Get
                Dim all As New CategorieArticle()
                all.IdCategorie = _ALL_CATEGORIE_ID
                all.LibelleCategorie = "[Toutes catégories]"
                Return all
            End Get
        End Property

#End Region ' Instances partagées 

#Region " Types imbriqués "

        <Serializable()>
        Private NotInheritable Class CategorieArticleDictionary
            Inherits Dictionary(Of String, CategorieArticle)

            Public Sub New()
                MyBase.new()
            End Sub

            ''' <summary>
            ''' Keys entries exactly like the lookups do; two categories with the same organisation
            ''' and trimmed code make Add throw.
            ''' </summary>
            Public Sub New(queryResult As IEnumerable(Of CategorieArticle))
                MyBase.New()
                For Each tar In queryResult
                    Dim tkey = BuildKey(tar.Organisme, tar.IdCategorie)
                    MyBase.Add(tkey, tar)
                Next tar
            End Sub

            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)
            End Sub

            <SecurityCritical()>
            Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

        End Class ' CategorieArticleDictionary

#End Region ' Types imbriqués 

    End Class ' CategorieArticle

End Namespace
