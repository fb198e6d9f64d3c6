Imports System.Collections.ObjectModel

Namespace GallaTor.Objets.References

    ''' <summary>A list of years, e.g. the years a document model applies to.</summary>
    <Serializable()> _
    Public Class AnneeCollection
        Inherits Collection(Of Annee)

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Shared Function NewInstance() As AnneeCollection
            Return New AnneeCollection()
        End Function

        ''' <summary>A collection holding the given years, in the order given.</summary>
        Public Shared Function NewInstance(ByVal annees As IEnumerable(Of Annee)) As AnneeCollection
            If annees Is Nothing Then Throw New ArgumentNullException("annees")
            Dim col As New AnneeCollection()
            For Each an As Annee In annees
                col.Add(an)
            Next
            Return col
        End Function

    End Class

End Namespace
