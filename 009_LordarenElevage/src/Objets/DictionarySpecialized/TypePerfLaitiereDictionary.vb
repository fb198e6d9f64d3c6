' Gives one shared, lazily created dictionary of reference entries for the "MAETPL" code, with no
' extra entries of its own. Callers obtain it through NewInstance, and the serialization
' constructor and GetObjectData pass straight to the base.
Imports System.Runtime.Serialization

Namespace Objets.DictionarySpecialized

    <Serializable()>
    Public NotInheritable Class TypePerfLaitiereDictionary
        Inherits BaseEdeDiversDictionary

#Region "Constructeurs (Private, Private Shared, Shared)"

        ''' <summary>
        ''' The constructor is private, so NewInstance is the only place that builds this dictionary
        ''' outside deserialization.
        ''' </summary>
        Private Sub New()
            MyBase.New("MAETPL")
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

        Private Shared _Instance As TypePerfLaitiereDictionary
        Private Shared ReadOnly _Mylock As New Object

        ''' <summary>
        ''' Fonction de création d'une instance qui en cours de développement doit être utilisée plutôt que par l'éditeur de code
        ''' sont comportement est susceptible d'être changé.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Shadows Function NewInstance() As TypePerfLaitiereDictionary
            ' The check and the creation happen under the lock, so two threads calling at once
            ' cannot each build a dictionary. All callers afterwards receive the same object.
            SyncLock _Mylock
                If _Instance Is Nothing Then
                    _Instance = New TypePerfLaitiereDictionary
                End If
                Return _Instance
            End SyncLock
        End Function

#End Region


    End Class

End Namespace
