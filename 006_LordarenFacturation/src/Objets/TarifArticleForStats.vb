Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports System.ComponentModel
Imports System.Runtime
Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.References

Namespace Objets

  ''' <summary>
  ''' Classe représentant les statistiques pour un tarif d'article.
  ''' </summary>
  <Serializable()>
  Public NotInheritable Class TarifArticleForStats
    Inherits BaseEntity
    Implements ICopyable(Of TarifArticleForStats)


#Region "Membres privés"

    ''' <summary>
    ''' Running totals for one tarif and discount rate pair. One instance is built per article line,
    ''' then others with the same GroupingUid are merged into it through the + operator.
    ''' </summary>
    Private _Tarif As TarifArticle

    ''' <summary>
    ''' _TauxRemise and _PrixUnitNet come from the first article of a group and are never summed.
    ''' Later articles only add to Nombre, Total and _ParentIds.
    ''' </summary>
    Private _TauxRemise As Decimal
    Private _PrixUnitNet As Decimal
    Private _ParentIds As HashSet(Of Integer)

    ''' <summary>
    ''' Set only by InitializePieceComptable and never serialized, so a deserialized instance needs
    ''' that call again before EstAncienTarif is read.
    ''' </summary>
    Private _DtPieceComptable As Date
    Private _AnneeComptable As Annee

    Private _Nombre As Decimal
    Private _Total As Montant

#End Region


#Region "Constructeurs"

    Private Sub New()
      ' Constructeur privé (ne doit pas être utilisé)
      ' Nécessaire pour la sérialisation...
    End Sub

    ''' <summary>
    ''' Crée un nouvel objet <see cref="TarifArticleForStats"/>.
    ''' </summary>
    ''' <param name="art">Article dont on souhaite récupérer les statistiques.</param>
    Public Sub New(art As BaseArticle)
      If art Is Nothing Then
        Throw New ArgumentNullException("art")
      End If

      ' The set must exist before the With block, which adds the first parent code to it. The set
      ' keeps codes distinct, so NombrePieceComptables counts parents, not article lines.
      _ParentIds = New HashSet(Of Integer)
      Total = New Montant
      With art
        _Tarif = .TarifArticle
        Nombre = .NombreElement
        Total.Add(.Net)
        _TauxRemise = .TauxRemise
        _PrixUnitNet = .MontantUnitTotalHT
        _ParentIds.Add(.InternalParentCode)
      End With
    End Sub

    Private Sub New(info As Serialization.SerializationInfo, context As Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub


#End Region


#Region "Sérialisation"

    ''' <summary>
    ''' Implémente la sérialisation des données pour cet objet.
    ''' </summary>
    ''' <param name="info">Contient les informations sérialisés.</param>
    ''' <param name="context">Contexte de sérialisation.</param>
    <Security.SecurityCritical()>
    Public Overloads Overrides Sub GetObjectData(info As Serialization.SerializationInfo, context As Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Sérialise les données spécifiques à cet objet (uniquement appelée
    ''' par les méthodes GetObjectData de cette class et celles dérivées.
    ''' </summary>
    ''' <param name="writer">Objet de sérialisation.</param>
    ''' <param name="context">Contexte de sérialisation.</param>
    Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
      If writer Is Nothing Then
        Throw New ArgumentNullException("writer")
      End If

      MyBase.InternalSerializeOwnedData(writer, context)

      With writer
        ' InternalDeserializeOwnedData reads these fields back in exactly this order, so any field
        ' added, removed or moved here must change there too. _DtPieceComptable and
        ' _AnneeComptable are not written.
        .WriteObject(_Tarif)

        .WriteOptimized(Nombre)
        .WriteObject(Total)
        .WriteOptimized(_TauxRemise)
        .WriteOptimized(_PrixUnitNet)
        .WriteObject(_ParentIds)
      End With

    End Sub

    ''' <summary>
    ''' Désérialise les données spécifiques à cet objet (uniquement appelée
    ''' par le constructeur de cette class et celles dérivées.
    ''' </summary>
    ''' <param name="reader">Objet de desérialisation.</param>
    ''' <param name="context">Contexte de sérialisation.</param>
    Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
      If reader Is Nothing Then
        Throw New ArgumentNullException("reader")
      End If

      MyBase.InternalDeserializeOwnedData(reader, context)

      With reader
        ' Same order as InternalSerializeOwnedData. A mismatch makes each later field read the
        ' bytes of another.
        _Tarif = DirectCast(.ReadObject(), TarifArticle)
        Nombre = .ReadOptimizedDecimal()
        Total = DirectCast(.ReadObject, Montant)
        _TauxRemise = .ReadOptimizedDecimal
        _PrixUnitNet = .ReadOptimizedDecimal()
        _ParentIds = DirectCast(.ReadObject(), HashSet(Of Integer))
      End With

    End Sub

#End Region


#Region "Méthodes d'instances"

    ''' <summary>
    ''' Compare deux instances d'objets pour déterminer si elles sont égales.
    ''' </summary>
    ''' <param name="obj">Objet à comparer avec l'objet actuel.</param>
    ''' <returns><c>True</c> s'ils sont égaux, sinon <c>False</c>.</returns>
    Public Overrides Function Equals(obj As Object) As Boolean
      If obj Is Nothing Then
        Return False
      End If

      Dim other As TarifArticleForStats = TryCast(obj, TarifArticleForStats)
      If other Is Nothing Then
        Return False
      End If

      Return Me.GroupingUid = other.GroupingUid AndAlso Me.Nombre = other.Nombre AndAlso Object.Equals(Me.Total, other.Total)
    End Function

    Public Overrides Function GetHashCode() As Integer
      ' Nombre and Total change on every addition, so the hash of an instance changes once another
      ' instance is added to it.
      Return GroupingUid.GetHashCode Xor Nombre.GetHashCode Xor Total.GetHashCode
    End Function

    Public Function Copy() As TarifArticleForStats Implements ICopyable(Of TarifArticleForStats).Copy
      Return DirectCast(CopyCore(), TarifArticleForStats)
    End Function

    Public Overrides ReadOnly Property IdentiteEntiteMetier As String
      Get
        ' Same text as GroupingUid, so the business identity of a stats entry is also its grouping
        ' key.
        Return "{0}/{1:P2}".ToFormatInvariant(Me.IdTarifArticle, Me.TauxRemise)
      End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier As String
      Get
        Return "Statistique pour le tarif d'un article"
      End Get
    End Property

#End Region


#Region "Propriétés"

    ''' <summary>
    ''' Obtient un <c>String</c> servant à grouper les articles.
    ''' </summary>
    Public ReadOnly Property GroupingUid As String
      Get
        ' The rate is formatted as a two-decimal percentage in the invariant culture, so id 42 at
        ' a rate of 0.1 gives "42/10.00 %". Rates that round to the same two decimals, such as 0.1
        ' and 0.100001, fall into the same group.
        Return "{0}/{1:P2}".ToFormatInvariant(Me.IdTarifArticle, Me.TauxRemise)
      End Get
    End Property

#Region "Propriétés du tarif"

    Public ReadOnly Property Tarif As TarifArticle
      Get
        Return _Tarif
      End Get
    End Property

    ''' <summary>
    ''' Obtient l'identifiant du tarif de l'article pour ces statistiques.
    ''' </summary>
    Public ReadOnly Property IdTarifArticle As Integer
      Get
        Return _Tarif.IdTarifArticle
      End Get
    End Property

    ''' <summary>
    ''' Obtient le code de l'organisme auquel s'applique ce tarif.
    ''' </summary>
    Public ReadOnly Property CodeOrganisme As String
      Get
        Return _Tarif.CodeOrganisme
      End Get
    End Property

    ''' <summary>
    ''' Obtient le libellé du tarif à appliquer pour l'article.
    ''' </summary>
    Public ReadOnly Property Libelle As String
      Get
        Return _Tarif.Libelle
      End Get
    End Property

    ''' <summary>
    ''' Obtient le montant unitaire hors taxe de l'article.
    ''' </summary>
    Public ReadOnly Property MontantUnitHT As Decimal
      Get
        Return _Tarif.MontantUnitHT
      End Get
    End Property

    ''' <summary>
    ''' Obtient le taux de TVA en cours pour ce type de tarif.
    ''' </summary>
    Public ReadOnly Property TauxTva() As Single
      Get
        Return _Tarif.TauxTva
      End Get
    End Property

    ''' <summary>
    ''' Obtient la date de début de validité du tarif.
    ''' </summary>
    Public ReadOnly Property DateDebutValidite As Date
      Get
        Return _Tarif.DateDebutValidite
      End Get
    End Property

    ''' <summary>
    ''' Obtient la date de fin de validité du tarif.
    ''' </summary>
    Public ReadOnly Property DateFinValidite As Date
      Get
        Return _Tarif.DateFinValidite
      End Get
    End Property

    ''' <summary>
    ''' Obtient le code de la catégorie de ce tarif.
    ''' </summary>
    Public ReadOnly Property CodeCategorie As String
      Get
        Return _Tarif.CodeCategorie
      End Get
    End Property

    ''' <summary>
    ''' Obtient le code de la référence de ce tarif.
    ''' </summary>
    Public ReadOnly Property CodeReference As String
      Get
        Return _Tarif.CodeReference
      End Get
    End Property

    ''' <summary>
    ''' Obtient une valeur chaine indiquant le type spécial du tarif.
    ''' </summary>
    Public ReadOnly Property TypeSpecial As String
      Get
        Return _Tarif.TypeSpecial
      End Get
    End Property

    ''' <summary>
    ''' Obtient un valeur indiquant si onrépercute la CVO pour cet article.
    ''' </summary>
    Public ReadOnly Property IsCvo As Boolean
      Get
        Return _Tarif.IsCvo
      End Get
    End Property

    ''' <summary>
    ''' Obtient le code de la catégorie et de la référence.
    ''' </summary>
    Public ReadOnly Property CodeCatRefComplet As String
      Get
        Return _Tarif.CodeCatRefComplet
      End Get
    End Property

    ''' <summary>
    ''' Obtient l'identifiant technique du tarif.
    ''' </summary>
    Public ReadOnly Property IdentifiantTechnique As String
      Get
        Return _Tarif.IdentifiantTechnique
      End Get
    End Property
    ''' <summary>
    ''' Obtient le code externe de la référence auquel s'applique ce tarif.
    ''' </summary>
    ''' <remarks>Si vide, cela signifie que le tarif ne s'applique pas
    ''' en particulier à une seule référence mais à plusieurs.</remarks>
    Public ReadOnly Property CodeExterne As String
      Get
        Return _Tarif.Reference.CodeExterne
      End Get
    End Property

#End Region


    ''' <summary>
    ''' Obtient une valeur déterminant si le tarif était un ancien tarif valide à la date de la pièce comptable.
    ''' <para>Pour utiliser cette propriété, il faut d'abord appeler la méthode <see cref="InitializePieceComptable()"/>
    ''' un peu partout (par exemple à chaque pièce comptable trouvée).</para>
    ''' </summary>
    ''' <exception cref="InvalidOperationException">Si la méthode <see cref="InitializePieceComptable()"/> n'a pas été appelée au préalable.</exception>
    Public ReadOnly Property EstAncienTarif As Boolean
      Get
        ' A Date equal to Nothing is Date.MinValue, so a document dated Date.MinValue counts as
        ' not initialised. Or does not short-circuit, so both conditions are always evaluated.
        If _DtPieceComptable = Nothing Or _AnneeComptable Is Nothing Then
          Throw New InvalidOperationException("Il faut initialiser la pièce comptable pour pouvoir utiliser <EstAncienTarif()>.")
        End If

        ' Uses whichever document was passed last to InitializePieceComptable. Each call
        ' overwrites the previous date and year.
        Return _Tarif.EstAncienTarif(_DtPieceComptable, _AnneeComptable)
      End Get
    End Property


    Public ReadOnly Property TauxRemise As Decimal
      Get
        Return _TauxRemise
      End Get
    End Property

    ''' <summary>
    ''' Obtient le montant unitaire hors taxe net de remise.
    ''' </summary>
    Public ReadOnly Property MontantUnitHTNetRemise As Decimal
      Get
        Return _PrixUnitNet
      End Get
    End Property

    ''' <summary>
    ''' Obtient ou définit le nombre d'éléments facturés.
    ''' </summary>
    Public Property Nombre As Decimal
      Get
        Return _Nombre
      End Get
      Set(value As Decimal)
        _Nombre = value
      End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit le montant total pour cet article.
    ''' </summary>
    Public Property Total As Montant
      Get
        Return _Total
      End Get
      Set(value As Montant)
        _Total = value
      End Set
    End Property

    ''' <summary>
    ''' Obtient le montant total hors taxe pour cet article.
    ''' </summary>
    Public ReadOnly Property TotalHT As Decimal
      Get
        Return Total.HT
      End Get
    End Property

    ''' <summary>
    ''' Obtient le montant total de la tva pour cet article.
    ''' </summary>
    Public ReadOnly Property TotalTva As Decimal
      Get
        Return Total.Tva
      End Get
    End Property

    ''' <summary>
    ''' Obtient le montant total toutes taxes comprises pour cet article.
    ''' </summary>
    Public ReadOnly Property TotalTtc As Decimal
      Get
        Return Total.Ttc
      End Get
    End Property

    ''' <summary>
    ''' Obtient le nombre de pièce comptable prises en compte dans
    ''' ces statistiques.
    ''' </summary>
    Public ReadOnly Property NombrePieceComptables As Integer
      Get
        ' Counts distinct parent codes. Lines from parents 7, 7 and 9 give 2.
        Return _ParentIds.Count
      End Get
    End Property

    ''' <summary>
    ''' Obtient les différents ID des parents pour cette stats.
    ''' </summary>
    Private ReadOnly Property ParentIds As HashSet(Of Integer)
      Get
        Return _ParentIds
      End Get
    End Property

#End Region


#Region "Méthodes de classe"

    ''' <summary>
    ''' Additionne les statistiques et retourne la nouvelle occurence.
    ''' </summary>
    ''' <param name="stats">Une nouvelle occurence de statistique dont il faut
    ''' ajouter les valeurs.</param>
    ''' <returns>Une nouvelle occurence représentant les statistiques pour tous
    ''' les articles.</returns>
    Public Function Add(stats As TarifArticleForStats) As TarifArticleForStats
      ' The + operator changes this instance and returns it. No new object is built.
      Return Me + stats
    End Function

    ''' <summary>
    ''' Initialise la date de la pièce comptable et l'année de la facture
    ''' pour évaluer les nouveaux tarifs.
    ''' <seealso cref="EstAncienTarif"/>
    ''' </summary>
    Public Sub InitializePieceComptable(demFact As DemandeFacturation)
      If demFact Is Nothing Then
        Throw New ArgumentNullException("demFact")
      End If

      With demFact
        _DtPieceComptable = .DateCreation
        _AnneeComptable = .Annee
      End With
    End Sub

    ''' <summary>
    ''' Initialise la date de la pièce comptable et l'année de la facture
    ''' pour évaluer les nouveaux tarifs.
    ''' <seealso cref="EstAncienTarif"/>
    ''' </summary>
    Public Sub InitializePieceComptable(lot As LotPaiements)
      If lot Is Nothing Then
        Throw New ArgumentNullException("lot")
      End If

      With lot
        _DtPieceComptable = .DateCreation
        _AnneeComptable = .Annee
      End With
    End Sub

    ''' <summary>
    ''' Initialise la date de la pièce comptable et l'année de la facture
    ''' pour évaluer les nouveaux tarifs.
    ''' <seealso cref="EstAncienTarif"/>
    ''' </summary>
    Public Sub InitializePieceComptable(bord As Bordereau)
      If bord Is Nothing Then
        Throw New ArgumentNullException("bord")
      End If

      With bord
        ' A Bordereau supplies its emission date and its accounting year. The other two overloads
        ' use DateCreation and Annee.
        _DtPieceComptable = .DateEmission
        _AnneeComptable = .AnneeComptable
      End With
    End Sub

    Public Shared Operator =(stats1 As TarifArticleForStats, stats2 As TarifArticleForStats) As Boolean
      Return Object.Equals(stats1, stats2)
    End Operator

    Public Shared Operator <>(stats1 As TarifArticleForStats, stats2 As TarifArticleForStats) As Boolean
      Return Not Object.Equals(stats1, stats2)
    End Operator

    Public Shared Operator +(stats1 As TarifArticleForStats, stats2 As TarifArticleForStats) As TarifArticleForStats
      If stats1 Is Nothing Then
        Throw New ArgumentNullException("stats1")
      End If

      If stats2 Is Nothing Then
        Throw New ArgumentNullException("stats2")
      End If

      ' Only stats with the same tarif id and the same rounded rate may be combined. Dictionary
      ' entries share a key only when GroupingUid matches, so merges made there always pass this
      ' check.
      If stats1.GroupingUid <> stats2.GroupingUid Then
        Throw New InvalidOperationException("L'addition de <TarifArticleForStats> n'est pas valide car les type de tarifs ne sont pas identiques.")
      End If

      ' On ajoute seulement le nombre et le total
      ' Pour le taux et montant unitaire, ils sont COMPLETEMENT différents
      With stats1
        ' Nombre et sous-total
        .Nombre += stats2.Nombre
        ' stats1 is changed in place and returned, so after a + b the left operand holds the sum.
        .Total += stats2.Total

        ' Pièces comptables
        For Each id In stats2.ParentIds
          If Not stats1.ParentIds.Contains(id) Then
            stats1.ParentIds.Add(id)
          End If
        Next
      End With

      Return stats1
    End Operator


#End Region

  End Class


  ''' <summary>
  ''' Dictionaire représentant les statistiques des articles groupés par tarif.
  ''' </summary>
  <Serializable()>
  Public NotInheritable Class TarifArticleForStatsDictionary
    Inherits Dictionary(Of String, TarifArticleForStats)

#Region "Constructeurs"

    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Articles are keyed by GroupingUid. The first article of a key is stored as is, and each
    ''' later one is merged into it. Two articles of tarif 12 at a rate of 0.05 with quantities 3
    ''' and 2 give one entry "12/5.00 %" with Nombre 5.
    ''' </summary>
    Public Sub New(queryResult As IEnumerable(Of Article))
      ' An empty sequence gives an empty dictionary. A null element fails in the
      ' TarifArticleForStats constructor.
      If queryResult Is Nothing Then
        Throw New ArgumentNullException("queryResult")
      End If

      For Each item As Article In queryResult
        Dim stats As New TarifArticleForStats(item)

        With stats
          Dim uid As String = .GroupingUid

          If MyBase.ContainsKey(uid) Then
            ' += assigns back the same instance that + changed, so the stored entry keeps its
            ' identity.
            MyBase.Item(uid) += stats
          Else
            Me.Add(uid, stats)
          End If
        End With
      Next
    End Sub

    Public Sub New(queryResult As IEnumerable(Of Facture))
      If queryResult Is Nothing Then
        Throw New ArgumentNullException("queryResult")
      End If

      For Each item As Facture In queryResult
        With item
          ' Only ActiveItems of each invoice are counted. Lines from different invoices with the
          ' same key are merged into one entry, and their distinct parent codes are kept.
          For Each art In .Articles.ActiveItems
            Dim stats As New TarifArticleForStats(art)

            With stats
              Dim uid As String = .GroupingUid

              If MyBase.ContainsKey(uid) Then
                MyBase.Item(uid) += stats
              Else
                Me.Add(uid, stats)
              End If
            End With
          Next
        End With
      Next
    End Sub

#End Region

#Region "Sérialisation binaire"

    ''' <summary>
    ''' Constructeur.
    ''' </summary>
    Private Sub New(info As Serialization.SerializationInfo, context As Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Implémente la sérialisation des données pour cet objet.
    ''' </summary>
    ''' <param name="info">Contient les informations sérialisés.</param>
    ''' <param name="context">Contexte de sérialisation.</param>
    <Security.SecurityCritical()>
    Public Overloads Overrides Sub GetObjectData(info As Serialization.SerializationInfo, context As Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

#End Region

  End Class

End Namespace
