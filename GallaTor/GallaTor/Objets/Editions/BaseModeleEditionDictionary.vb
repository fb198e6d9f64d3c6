Imports System.Runtime.Serialization
Imports System.Security

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' Document models by code (<see cref="BaseModeleEdition.CodeModele"/>).
    ''' </summary>
    <Serializable()>
    Public MustInherit Class BaseModeleEditionDictionary(Of T As BaseModeleEdition)
        Inherits Dictionary(Of Integer, T)

        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>The models of <paramref name="queryResult"/>; a later model replaces an earlier one of the same code.</summary>
        Protected Sub New(ByVal queryResult As IEnumerable(Of T))
            MyBase.New()
            If queryResult Is Nothing Then Return
            For Each modele As T In queryResult
                If modele IsNot Nothing Then Me(modele.CodeModele) = modele
            Next
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

    End Class

End Namespace
