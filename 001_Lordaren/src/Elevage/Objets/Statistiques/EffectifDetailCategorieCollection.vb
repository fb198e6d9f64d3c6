' Holds the category groups of a computed head count, with at most one group per category code.
' Uniqueness is enforced in InsertItem through Contains, which compares category codes rather than
' object references. Outside the class and serialization, instances come from NewInstance, the
' constructors being private.
Imports System.Runtime.Serialization
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core

Namespace Elevage.Objets.Statistiques
<Serializable()> _
Public NotInheritable Class EffectifDetailCategorieCollection
    Inherits BaseEntityCollection(Of EffectifDetailCategorie)


    Private Sub New()
        MyBase.New()
    End Sub


#Region " Code de la sérialisation "

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub
#End Region


    ''' <summary>
    ''' Two groups with the same CodeCategorie count as a match even if they are different objects
    ''' or carry different count codes.
    ''' </summary>
    Public Function Contains(ByVal effCat As EffectifDetailCategorie) As Boolean

        If effCat Is Nothing Then
            Throw New ArgumentNullException("effCat")
        End If

        For Each item As EffectifDetailCategorie In Me.Items
            If item.CodeCategorie = effCat.CodeCategorie Then Return True
        Next

        Return False

    End Function

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As EffectifDetailCategorie)

        If item Is Nothing Then
            Throw New ArgumentNullException("item")
        End If

        ' A second group for an existing category, for example a second category 3, throws
        ' InvalidOperationException here instead of being added, for each insert that reaches
        ' InsertItem.
        If Contains(item) Then
            Throw New InvalidOperationException("La collection possède déjà une catégorie d'effectif n°{0}".ToFormatInvariant(item.CodeCategorie.ToNumberInvariantString()))
        End If

        MyBase.InsertItem(index, item)

    End Sub

    Public Shared Function NewInstance() As EffectifDetailCategorieCollection

        Return New EffectifDetailCategorieCollection()

    End Function

    ''' <summary />
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of EffectifDetailCategorie)) As EffectifDetailCategorieCollection

        ' Fills a new instance from an existing sequence of groups.
        Dim resultEntity As EffectifDetailCategorieCollection = NewInstance()
        resultEntity.InitializeCollection(queryResult)
        Return resultEntity

    End Function

End Class
End Namespace
