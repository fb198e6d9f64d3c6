Imports GallaTor.Extensions
Imports Lordaren.Elevage.Objets.References

Namespace Objets.ManifElevage

    <Serializable()>
    Public NotInheritable Class CategorieBovinPresente
        Inherits RefEdeDivers
        Implements GallaTor.Objets.Core.ICopyable(Of CategorieBovinPresente)

#Region " Champs constants "

        ''' <summary>
        ''' Value of the entry that stands for every category. EstToutesCategories and
        ''' ToutesCategories test for it, and the shared dictionary keeps it, but Load() and
        ''' Load(False) leave it out.
        ''' </summary>
        Friend Const _CODE_TOUTES_CATEGORIES As String = "--"

        ''' <summary> Code de la refence </summary>
        Friend Const _CODE_REFERENCE As String = "MAELCA"

#End Region

#Region " Champs privés "

        '' Dictionnaire en lecture seule
        Private Shared _DicCat As CategorieBovinPresenteDictionary

#End Region

#Region " Constructeurs "

        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur à partir d'une référence
        ''' </summary>
        ''' <param name="ref"> Référence </param>
        Friend Sub New(ref As RefEdeDivers)
            ' The base object is built before the family check below. An unsuitable reference
            ' therefore fails only after construction, through the exception, and no instance is
            ' returned.
            MyBase.New(ref.CodeRef, ref.ValRef, ref.LibRef)
            SetOrdre(ref.Ordre)
            ' Only references of the MAELCA family are accepted. Each row loaded by InternalLoad
            ' passes through here, so one row from another family makes the whole load throw.
            If ref.CodeRef <> _CODE_REFERENCE Then
                Throw New InvalidOperationException(
                                                StringExtensions.ToFormatInvariant(
                                                "Une reférence de dont le code est '{0}' ne peut être ajoutée à l'objet 'CategorieBovinPresente'", ref.CodeRef))
            End If
        End Sub

        ''' <summary>
        ''' Constructeur protégé pour la désérialisation
        ''' </summary>
        ''' <param name="info"> Information de sérialisation </param>
        ''' <param name="context"> Contexte de sérialisation </param>
        Private Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Copie de l'objet "

        ''' <summary>
        ''' Retourne une copie de l'objet
        ''' </summary>
        ''' <returns> CategorieBovinPresente </returns>
        Public Shadows Function Copy() As CategorieBovinPresente Implements GallaTor.Objets.Core.ICopyable(Of CategorieBovinPresente).Copy
            Return CType(CopyCore(), CategorieBovinPresente)
        End Function

#End Region

#Region " Propriétés "

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Catégorie de bovin présenté"
            End Get
        End Property

        ''' <summary>
        ''' Code unique
        ''' </summary>
        ''' <returns> String </returns>
        Public ReadOnly Property Code As String
            Get
                ' The category code is the reference value (ValRef), not CodeRef. CodeRef is
                ' always _CODE_REFERENCE for this class.
                Return ValRef
            End Get
        End Property

        ''' <summary>
        ''' Libellé de la catégorie
        ''' </summary>
        ''' <returns> String </returns>
        Public ReadOnly Property Libelle As String
            Get
                Return LibRef
            End Get
        End Property

        ''' <summary>
        ''' Retourne 'vrai' si toutes les catégories sont représentées
        ''' </summary>
        ''' <returns> Boolean </returns>
        Public ReadOnly Property EstToutesCategories As Boolean
            Get
                Return ValRef = _CODE_TOUTES_CATEGORIES
            End Get
        End Property

#End Region

#Region " Méthodes partagées "

#Region " Le dictionnaire "

        ''' <summary>
        ''' Loaded on first use and then kept for the life of the process. Categories added to or
        ''' removed from the database afterwards are not seen by GetCategorie or CategorieExists.
        ''' </summary>
        Private Shared ReadOnly Property Dictionary As CategorieBovinPresenteDictionary
            Get
                If _DicCat Is Nothing Then
                    _DicCat = CategorieBovinPresenteDictionary.Load()
                End If
                Return _DicCat
            End Get
        End Property

        <Serializable()>
        Private NotInheritable Class CategorieBovinPresenteDictionary
            Inherits Generic.Dictionary(Of String, CategorieBovinPresente)

            Private Sub New()
                MyBase.New()
            End Sub

            Public Sub New(queryResult As Generic.IEnumerable(Of CategorieBovinPresente))
                For Each c As CategorieBovinPresente In queryResult
                    ' Dictionary.Add throws on a duplicate key, so two references with the same
                    ' value make the first dictionary access fail.
                    Add(c.Code, c)
                Next
            End Sub

            ''' <summary>
            ''' Needed by Dictionary's own ISerializable support. Without it the nested class cannot
            ''' be deserialized.
            ''' </summary>
            Private Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
            End Sub

            <Security.SecurityCritical()>
            Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

            Public Shared Function Load() As CategorieBovinPresenteDictionary
                ' Loaded with the "all categories" entry so that ToutesCategories can resolve
                ' "--".
                Return New CategorieBovinPresenteDictionary(CategorieBovinPresenteCollection.Load(True))
            End Function

        End Class

#End Region

        ''' <summary>
        ''' Retourne la catégorie pour son code
        ''' </summary>
        ''' <param name="code"> Code </param>
        ''' <returns> CategorieBovinPresente </returns>
        Public Shared Function GetCategorie(code As String) As CategorieBovinPresente
            ' Null or empty returns Nothing before the dictionary is touched, so this case never
            ' triggers the database load. An unknown code also returns Nothing.
            If String.IsNullOrEmpty(code) Then Return Nothing
            Return If(Dictionary.ContainsKey(code), Dictionary.Item(code), Nothing)
        End Function

        ''' <summary>
        ''' Retourne 'vrai' si la catégorie correspondant au code existe dans le dictionnaire
        ''' </summary>
        ''' <param name="code"> Code </param>
        ''' <returns> Boolean </returns>
        Public Shared Function CategorieExists(code As String) As Boolean
            ' Null or empty is never a valid category. Callers such as
            ' CritereParticipation.CodeCategorie rely on this to reject the value.
            If String.IsNullOrEmpty(code) Then Return False
            Return Dictionary.ContainsKey(code)
        End Function

        ''' <summary>
        ''' Retourne la catégorie représentant toutes les catégories
        ''' </summary>
        ''' <returns> CategorieBovinPresente </returns>
        Public Shared ReadOnly Property ToutesCategories As CategorieBovinPresente
            Get
                ' Nothing when the reference table has no "--" row.
                Return GetCategorie(_CODE_TOUTES_CATEGORIES)
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Collection dédiée de catégorie de bovin présenté
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class CategorieBovinPresenteCollection
        Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of CategorieBovinPresente)

#Region " Constructeurs "

        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur protégé pour la désérialisation
        ''' </summary>
        ''' <param name="info"> Information de sérialisation </param>
        ''' <param name="context"> Contexte de sérialisation </param>
        Private Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Sérialisation "

        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Méthodes partagées "

#Region " Création d'une nouvelle instance "

        ''' <summary>
        ''' Retourne une nouvelle instance de CategorieBovinPresenteCollection
        ''' </summary>
        ''' <returns> CategorieBovinPresenteCollection </returns>
        Public Shared Function NewInstance() As CategorieBovinPresenteCollection
            Return New CategorieBovinPresenteCollection()
        End Function

        ''' <summary>
        ''' Retourne une nouvelle instance de CategorieBovinPresenteCollection à partir du résultat d'une requête
        ''' </summary>
        ''' <param name="queryResult"> Résultat d'une requête </param>
        ''' <returns> CategorieBovinPresenteCollection </returns>
        Public Shared Function NewInstance(queryResult As Generic.IEnumerable(Of CategorieBovinPresente)) As CategorieBovinPresenteCollection
            Dim col As CategorieBovinPresenteCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

#End Region

#Region " Chargement d'une nouvelle instance "

        Public Shared Function Load() As CategorieBovinPresenteCollection
            Return InternalLoad(False, Nothing)
        End Function

        Public Shared Function Load(handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CategorieBovinPresenteCollection
            Return InternalLoad(False, handler)
        End Function

        Public Shared Function Load(avecToutesCategories As Boolean) As CategorieBovinPresenteCollection
            Return InternalLoad(avecToutesCategories, Nothing)
        End Function

        Public Shared Function Load(avecToutesCategories As Boolean, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CategorieBovinPresenteCollection
            Return InternalLoad(avecToutesCategories, handler)
        End Function

        ''' <summary>
        ''' Returns Nothing when the reference collection could not be loaded. This is distinct from
        ''' an empty collection when no rows exist.
        ''' </summary>
        Private Shared Function InternalLoad(avecToutesCategories As Boolean, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CategorieBovinPresenteCollection

            ' Worker
            Dim worker As Data.EdeDataWorker = Data.EdeDataWorker.NewInstance

            ' Nouvelle instance
            Dim col As CategorieBovinPresenteCollection = NewInstance()
            ' Events are connected before loading so the handler sees the progress of the load.
            ' The matching disconnect runs even when col has been set to Nothing.
            ConnectDataProcessingEvents(col, worker, handler)

            ' On récupère les catégories
            Dim catColl As RefEdeDiversCollection =
                If(avecToutesCategories,
                   RefEdeDiversCollection.Load(CategorieBovinPresente._CODE_REFERENCE, handler),
                   RefEdeDiversCollection.LoadExclude(CategorieBovinPresente._CODE_REFERENCE, CategorieBovinPresente._CODE_TOUTES_CATEGORIES))

            ' On remplit la collection
            If catColl Is Nothing Then
                col = Nothing
            Else
                col.Clear()
                For Each catRef As RefEdeDivers In catColl
                    ' Each reference is wrapped one by one. The constructor rejects any reference
                    ' whose CodeRef is not MAELCA.
                    col.Add(New CategorieBovinPresente(catRef))
                Next
                col = col
            End If

            ' On retourne la collection
            DisconnectDataProcessingEvents(col, worker, handler)
            Return col

        End Function

#End Region

#End Region

    End Class

End Namespace
