' A serializable dictionary, built on BasePublipostageDictionary, that maps an organisation, keyed
' by its IdOrganisme, to a Type. Its Add overload rejects null arguments and refuses a second
' entry for the same organisation.
Imports System.Runtime.Serialization
Imports GallaTor.Extensions
Imports Lordaren.InterServices.Objets

Namespace Lordaren.Core.UI
    <Serializable()> _
    Public NotInheritable Class LordarenPublipostageDictionary
        Inherits GallaTor.UI.Core.BasePublipostageDictionary

        Public Sub New()
            MyBase.new()
        End Sub

#Region " IDeserialization Constructor "
        ''' <summary>
        ''' Deserialization constructor, private because only the serializer calls it. It hands the
        ''' data straight to the base.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Serialization "
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

        ''' <summary>
        ''' Uses IdOrganisme as the key. Adding an organisation whose identifier is already present
        ''' throws InvalidOperationException with a message naming that identifier, and nothing is
        ''' added.
        ''' </summary>
        Public Overloads Sub Add(ByVal org As Organisme, ByVal publi As Type)
            If org Is Nothing Then Throw New ArgumentNullException("org")
            If publi Is Nothing Then Throw New ArgumentNullException("publi")

            If MyBase.ContainsKey(org.IdOrganisme) Then Throw New InvalidOperationException("Le dictionnaire contient déjà un entrée pour l'organisme {0}.".ToFormatInvariant(org.IdOrganisme))
            MyBase.Add(org.IdOrganisme, publi)
        End Sub
    End Class
End Namespace
