Imports GallaTor.Extensions.StringExtensions
Imports Lordaren.Core.Extensions.CoreExtensions
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions.SerializableObjectExtensions

Namespace Objets

    ''' <summary>
    ''' Montant Hors Taxes et Montant TVA calculés par couple (Compte Budgétaire / Compte analytique).
    ''' </summary>
    ''' <remarks>
    ''' Le parent est <strong>forcément</strong> un article.
    ''' </remarks>
    <Serializable()>
    Public NotInheritable Class BilanImputationCompta
        Inherits GallaTor.Objets.Core.SerializableObject
        Implements GallaTor.Objets.Core.ICopyable(Of BilanImputationCompta)

        ''' <param name="art">Article à partir duquel le bilan est créé.</param>
        Public Sub New(art As Article)
            If art Is Nothing Then
                Throw New ArgumentNullException(NameOf(art))
            End If

            ' The budget account, analytic account and CVO flag all come from TarifArticle, so an
            ' article without one is refused.
            If art.TarifArticle Is Nothing Then
                Throw New ArgumentNullException(NameOf(art), "TarifArticle of 'art' cannot be null")
            End If

            _ParentTvaSum = New Dictionary(Of Integer, Decimal)

            Me._CdCompteBudgetaire = art.TarifArticle.CodeCompteBudgetaire
            Me._CdCompteAnalytique = art.TarifArticle.CodeCompteAnalytique
            ' HT is stored unrounded. Only the VAT is rounded, and only when it is read through
            ' SommeTva.
            Me.SommeHT = art.Net.HT
            ' VAT is kept per invoice parent (InternalParentCode) and not as one total, so that
            ' SommeTva can round each parent's VAT on its own. The dictionary is new here, so this
            ' Add cannot hit a duplicate key.
            Me._ParentTvaSum.Add(art.InternalParentCode, art.Net.Tva)
            Me._IsCvo = art.TarifArticle.IsCvo
        End Sub

#Region " Constructeurs spéciaux "

        ''' <summary>
        ''' Utilisé pour la désérialization via <see cref="ISerializable"/>.
        ''' </summary>
        ''' <param name="info">Objet <see cref="System.Runtime.Serialization.SerializationInfo"/> contenant l'information serialized.</param>
        ''' <param name="context">Objet <see cref="System.Runtime.Serialization.StreamingContext"/> contenant le context de la désérialization.</param>
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " ISerializable "

        ''' <summary>
        ''' Requis pour implémenter <see cref="ISerializable"/>.
        ''' </summary>
        ''' <param name="info">Objet <see cref="System.Runtime.Serialization.SerializationInfo"/> qui va contenir la serialization de l'objet courant.</param>
        ''' <param name="context">Objet <see cref="System.Runtime.Serialization.StreamingContext"/> qui décrit la source et la destination de la serialization.</param>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " SerializableObject "

        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException(NameOf(writer))
            End If

            ' The base data is written first. Every field below must be read back in exactly this
            ' order and with matching types in InternalDeserializeOwnedData.
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(Me._CdCompteBudgetaire)
            writer.WriteOptimized(Me._CdCompteAnalytique)
            writer.WriteOptimized(Me.SommeHT)
            writer.WriteObject(Me._ParentTvaSum)
            writer.Write(Me._IsCvo)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException(NameOf(reader))
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' The order must mirror InternalSerializeOwnedData: budget code, analytic code,
                ' HT, VAT dictionary, then the CVO flag.
                Me._CdCompteBudgetaire = .ReadOptimizedInt32()
                Me._CdCompteAnalytique = .ReadOptimizedInt32()
                Me.SommeHT = .ReadOptimizedDecimal()
                ' The VAT dictionary goes through ReadObject, so its type must stay Dictionary(Of
                ' Integer, Decimal) on both sides.
                Me._ParentTvaSum = CType(.ReadObject, Dictionary(Of Integer, Decimal))
                Me._IsCvo = .ReadBoolean()
            End With
        End Sub

#End Region

#Region " ICopyable "

        Public Overloads Function Copy() As BilanImputationCompta Implements GallaTor.Objets.Core.ICopyable(Of BilanImputationCompta).Copy
            Return CType(Me.CopyCore(), BilanImputationCompta)
        End Function

#End Region

#Region " Object "

        Public Overrides Function ToString() As String
            ' Placeholders 3 and 4 are the codes and placeholder 2 is SommeHT, shown as currency
            ' in the current culture.
            Return "{0} / {1} (ID: {3}/{4}) ==> {2:C2}".ToFormat(Me.NumeroCompteBudgetaire, Me.SectionAnalytique, Me.SommeHT, Me.CodeCompteBudgetaire, Me.CodeCompteAnalytique)
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            If obj Is Nothing Then
                Return False
            End If

            Dim other As BilanImputationCompta = TryCast(obj, BilanImputationCompta)
            If other Is Nothing Then
                Return False
            End If

            ' Equality depends on both codes and on the current SommeHT, not
            ' on the VAT or the CVO flag.
            Return Me.CodeCompteBudgetaire = other.CodeCompteBudgetaire AndAlso Me.CodeCompteAnalytique = other.CodeCompteAnalytique AndAlso Me.SommeHT = other.SommeHT
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' The hash includes SommeHT, so it changes every time a bilan is merged into. Don't
            ' keep a bilan in a hash-based set or use it as a key while it is still being summed.
            Return Me.CodeCompteBudgetaire Xor Me.CodeCompteAnalytique Xor Me.SommeHT.GetHashCode()
        End Function

#End Region

        Public ReadOnly Property CodeCompteBudgetaire As Integer
            Get
                Return _CdCompteBudgetaire
            End Get
        End Property
        Private _CdCompteBudgetaire As Integer

        Public ReadOnly Property CompteBudgetaire As CompteBudgetaire
            Get
                Return CompteBudgetaire.GetCompteBudgetaire(_CdCompteBudgetaire)
            End Get
        End Property

        Public ReadOnly Property CodeCompteAnalytique As Integer
            Get
                Return _CdCompteAnalytique
            End Get
        End Property
        Private _CdCompteAnalytique As Integer

        Public ReadOnly Property CompteAnalytique As CompteAnalytique
            Get
                Return CompteAnalytique.GetCompteAnalytique(_CdCompteAnalytique)
            End Get
        End Property

        Public ReadOnly Property NumeroCompteBudgetaire As String
            Get
                Dim cb As CompteBudgetaire = Me.CompteBudgetaire
                If (cb Is Nothing) Then
                    Return String.Empty
                Else
                    Return cb.NumeroCompte
                End If
            End Get
        End Property

        Public ReadOnly Property SectionAnalytique As String
            Get
                Dim ca As CompteAnalytique = Me.CompteAnalytique
                If (ca Is Nothing) Then
                    Return String.Empty
                Else
                    Return ca.NumeroCompte
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleComplet As String
            Get
                ' A budget code of 0 means no account was determined. An analytic code of 0 shows
                ' the budget account number alone.
                If (Me.CodeCompteBudgetaire = 0) Then
                    Return "[NON DETERMINE]"
                End If

                If (Me.CodeCompteAnalytique = 0) Then
                    Return Me.NumeroCompteBudgetaire
                End If

                Return Me.NumeroCompteBudgetaire & " / " & Me.SectionAnalytique
            End Get
        End Property

        Friend ReadOnly Property IdUniqueNumeroCompteAnalytique As String
            Get
                ' This key drives both merging and the dictionary keys. Unknown or zero accounts
                ' give empty numbers, so they collapse to "¤".
                Return Me.NumeroCompteBudgetaire.Trim() & "¤" & Me.SectionAnalytique.Trim()
            End Get
        End Property

        ''' <summary>
        ''' Somme Hors Taxes (Calculée) correspondant au couple [compte budgétaire, compte analytique]
        ''' </summary>
        Public Property SommeHT As Decimal

        ''' <summary>
        ''' Somme TVA (Calculée) correspondant au couple [compte budgétaire, compte analytique]
        ''' </summary>
        Public ReadOnly Property SommeTva As Decimal
            Get
                ' Each parent's VAT is rounded to 2 decimals (Math.Round's default banker's
                ' rounding) before the sum. For example, 0.004 and 0.004 on two different parents
                ' give 0.00 + 0.00 = 0.00, while the same amounts on one parent are first added to
                ' 0.008 and give 0.01.
                Return Me._ParentTvaSum.Values.Sum(Function(tva) Math.Round(tva, 2))
            End Get
        End Property

        ''' <summary>
        ''' Indique si les articles présent dans cet objet sont soumis à la CVO ou pas.
        ''' </summary>
        Public ReadOnly Property IsCvo As Boolean
            Get
                Return Me._IsCvo
            End Get
        End Property
        Private _IsCvo As Boolean

        Private ReadOnly Property ParentTvaSum As Dictionary(Of Integer, Decimal)
            Get
                Return Me._ParentTvaSum
            End Get
        End Property
        Private _ParentTvaSum As Dictionary(Of Integer, Decimal)

#Region " Méthodes publiques "

        ''' <summary>
        ''' Fonction qui ajouter un bilan à l'objet courant.
        ''' </summary>
        ''' <param name="bilan">Bilan à ajouter</param>
        ''' <returns>Objet avec les nouvelles sommes calculées</returns>
        ''' <remarks>A ne pas utiliser car l'objet courant est modifié ! (Et donc retourné)</remarks>
        Public Function Add(bilan As BilanImputationCompta) As BilanImputationCompta
            ' Same as the + operator: the current object receives the sums and is the one
            ' returned.
            Return Me + bilan
        End Function

#End Region

#Region " Opérateurs "

        Public Overloads Shared Operator =(bilan1 As BilanImputationCompta, bilan2 As BilanImputationCompta) As Boolean
            ' Object.Equals handles nulls itself: both null gives True, and one null gives False
            ' without calling the override.
            Return Object.Equals(bilan1, bilan2)
        End Operator

        Public Overloads Shared Operator <>(bilan1 As BilanImputationCompta, bilan2 As BilanImputationCompta) As Boolean
            Return Not (bilan1 = bilan2)
        End Operator

        Public Overloads Shared Operator +(bilan1 As BilanImputationCompta, bilan2 As BilanImputationCompta) As BilanImputationCompta
            If bilan1 Is Nothing Then
                Throw New ArgumentNullException(NameOf(bilan1))
            End If
            If bilan2 Is Nothing Then
                Throw New ArgumentNullException(NameOf(bilan2))
            End If

            ' Bilans match on trimmed account numbers, not on codes. Two different codes that
            ' resolve to the same numbers are merged. All pairs whose accounts cannot be resolved
            ' share the key "¤".
            If bilan1.IdUniqueNumeroCompteAnalytique <> bilan2.IdUniqueNumeroCompteAnalytique Then
                Throw New InvalidOperationException("L'addition de <BilanImputationCompta> n'est pas valide car les comptes des bilans ne sont pas identiques.")
            End If

            ' The CVO status is only checked when the budget account resolves. Otherwise differing
            ' flags are accepted and bilan1's flag is kept.
            If (bilan1.CompteBudgetaire IsNot Nothing) AndAlso (bilan1.IsCvo <> bilan2.IsCvo) Then
                Throw New InvalidOperationException("L'addition de <BilanImputationCompta> n'est pas valide car les comptes des bilans n'ont pas le même statut par rapport à la CVO.")
            End If

            ' bilan1 itself is modified and returned, and no new instance is made. Any caller
            ' holding bilan1 sees the new sums.
            With bilan1
                .SommeHT += bilan2.SommeHT
                ' VAT of the same parent is added to the existing entry before any rounding.
                ' Parents not yet present are added, so the rounding in SommeTva still applies
                ' once per parent.
                For Each kvp As KeyValuePair(Of Integer, Decimal) In bilan2.ParentTvaSum
                    Dim Dico As Dictionary(Of Integer, Decimal) = bilan1.ParentTvaSum

                    If Dico.ContainsKey(kvp.Key) = True Then
                        Dico(kvp.Key) += kvp.Value
                    Else
                        Dico.Add(kvp.Key, kvp.Value)
                    End If
                Next
            End With
            Return bilan1
        End Operator

#End Region

    End Class

    ''' <summary>
    ''' Collection d'instance(s) de <see cref="BilanImputationCompta"/>.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class BilanImputationComptaDictionary
        Inherits Dictionary(Of String, BilanImputationCompta)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Construit l'objet à partir d'une requête retournée par <see cref="EF.ObservableFacturationContext.Execute{TResult}(Query.LinqEntitiesQuery{TResult})"/>.
        ''' </summary>
        ''' <param name="queryResult">Requête retournée.</param>
        ''' <exception cref="ArgumentNullException">Si <paramref name="queryResult"/> est null.</exception>
        Public Sub New(queryResult As IEnumerable(Of BilanImputationCompta))
            If queryResult Is Nothing Then
                Throw New ArgumentNullException(NameOf(queryResult))
            End If

            For Each bic As BilanImputationCompta In queryResult
                Dim key As String = bic.IdUniqueNumeroCompteAnalytique

                ' The first instance for a key is stored as-is, and later ones are merged into it
                ' with +. That stored object, which came from the query, is therefore changed in
                ' place.
                If Me.ContainsKey(key) Then
                    Me.Item(key) += bic
                Else
                    Me.Add(bic.IdUniqueNumeroCompteAnalytique, bic)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Construit l'objet à partir d'une collection de Factures.
        ''' </summary>
        ''' <param name="queryResult">Requête retournée par <see cref="EF.FacturationDbContext.GetFacturesAnnee"/>.</param>
        ''' <exception cref="ArgumentNullException">Si <paramref name="queryResult"/> est null.</exception>
        ''' <remarks>Souvent utilisé pour les exports d'articles vers un autre format (XLS par exemple).</remarks>
        Public Sub New(queryResult As IEnumerable(Of Facture))
            If queryResult Is Nothing Then
                Throw New ArgumentNullException(NameOf(queryResult))
            End If

            For Each factureDeLaQuery As Facture In queryResult
                For Each bic As BilanImputationCompta In factureDeLaQuery.ImputationsComptables.Values
                    ' A copy of the first invoice's bilan for a key becomes the stored entry, and
                    ' later invoices are added into it. The bilans inside the invoices'
                    ' ImputationsComptables keep their own sums.
                    If Me.ContainsKey(bic.IdUniqueNumeroCompteAnalytique) Then
                        Dim key As String = bic.IdUniqueNumeroCompteAnalytique
                        Me.Item(key) += bic
                    Else
                        Me.Add(bic.IdUniqueNumeroCompteAnalytique, bic.Copy())
                    End If
                Next bic
            Next
        End Sub

#Region " Constructeurs spéciaux "

        ''' <summary>
        ''' Utilisé pour la désérialization via <see cref="ISerializable"/>.
        ''' </summary>
        ''' <param name="info">Objet <see cref="System.Runtime.Serialization.SerializationInfo"/> contenant l'information serialized.</param>
        ''' <param name="context">Objet <see cref="System.Runtime.Serialization.StreamingContext"/> contenant le context de la désérialization.</param>
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " ISerializable "

        ''' <summary>
        ''' Requis pour implémenter <see cref="ISerializable"/>.
        ''' </summary>
        ''' <param name="info">Objet <see cref="System.Runtime.Serialization.SerializationInfo"/> qui va contenir la serialization de l'objet courant.</param>
        ''' <param name="context">Objet <see cref="System.Runtime.Serialization.StreamingContext"/> qui décrit la source et la destination de la serialization.</param>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

    End Class

End Namespace
