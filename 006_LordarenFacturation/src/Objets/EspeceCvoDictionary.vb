Imports System.Runtime.Serialization
Imports System.Security

Namespace Objets

	''' <summary>Cette classe sert de parent à un dictionnaire d'EspeceCvo.</summary>
	<Serializable()> _
	Public NotInheritable Class EspeceCvoDictionary : Inherits Dictionary(Of String, MontantCvo)

		''' <summary>
		''' Maps a String key to a MontantCvo.
		''' </summary>
		Public Sub New()
			MyBase.New()
		End Sub

		''' <summary>Constructeur spécial pour la serialisation.</summary>
		Private Sub New(ByVal serializationInfo As SerializationInfo, ByVal streamingContext As StreamingContext)
			' Dictionary implements ISerializable, so binary deserialization needs this
			' constructor. Without it, deserialization throws.
			MyBase.New(serializationInfo, streamingContext)
		End Sub

		''' <summary>Cette procedure permet de serializer les informations de cet objet.</summary>
		<SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

	End Class

End Namespace
