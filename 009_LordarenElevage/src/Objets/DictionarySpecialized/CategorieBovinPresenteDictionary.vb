' Gives one shared, lazily created dictionary of reference entries for the "FEBOCA" code. On
' construction it also adds a wildcard "*" entry labelled as any category. NewInstance hands out
' the single instance, while the serialization constructor and GetObjectData simply defer to the
' base.
Imports System.Runtime.Serialization
Imports Lordaren.Elevage.Objets.References

Namespace Objets.DictionarySpecialized

    <Serializable()>
    Public NotInheritable Class CategorieBovinPresenteDictionary
        Inherits BaseEdeDiversDictionary

#Region "Constructeurs (Private, Private Shared, Shared)"

        ''' <summary>
        ''' The constructor is private so outside code gets the dictionary only through NewInstance.
        ''' The "*" entry is added once, right after the base constructor has run.
        ''' </summary>
        Private Sub New()
            MyBase.New("FEBOCA")
            Add("*", New RefEdeDivers("FEBOCA", "*", "[Toute catégorie]"))
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region "Implémentation de l'interface ISerializable"

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Donne accès à l'instance statique"

        Private Shared _Instance As CategorieBovinPresenteDictionary
        Private Shared ReadOnly _Mylock As New Object

        ''' <summary>
        ''' Fonction de création d'une instance qui en cours de développement doit être utilisée plutôt que par l'éditeur de code
        ''' sont comportement est susceptible d'être changé.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Shadows Function NewInstance() As CategorieBovinPresenteDictionary
            ' The lock makes the check and the creation atomic, so concurrent first calls still
            ' build one instance. Every later caller gets that same object and sees any change
            ' made to it.
            SyncLock _Mylock
                If _Instance Is Nothing Then
                    _Instance = New CategorieBovinPresenteDictionary
                End If
                Return _Instance
            End SyncLock
        End Function

#End Region

    End Class

End Namespace
