Imports GallaTor.Objets.Core.SqlServer

Namespace Objets.DictionarySpecialized
	''' <summary>
	''' Serializable, so a copy can cross a serialization boundary; a deserialized copy is a
	''' separate object from the shared instance returned by NewInstance.
	''' </summary>
	<Serializable>
	Public NotInheritable Class TypeSpecialPrestationDictionary
		Inherits BaseFactDictionary

#Region "Constructeurs"

		''' <summary>
		''' Instance unique de la classe
		''' </summary>
		Private Shared _Instance As TypeSpecialPrestationDictionary

		''' <summary>
		''' Object de verrou du singleton
		''' </summary>
		Private Shared ReadOnly _Mylock As New Object

		''' <summary>
		''' Constructeur
		''' </summary>
		Private Sub New()
			' The code string passed to the base is the only thing that sets this dictionary apart
			' from its sibling dictionaries.
			MyBase.New("PRTYSP")
		End Sub

		''' <summary>
		''' Constructeur privé de désérialisation
		''' </summary>
		Private Sub New(serializationInfo As Runtime.Serialization.SerializationInfo, streamingContext As Runtime.Serialization.StreamingContext)
			' Required by the ISerializable pattern, and private so that NewInstance stays the
			' only public way to create an instance.
			MyBase.New(serializationInfo, streamingContext)
		End Sub

		''' <summary>
		''' Désérialisation
		''' </summary>
		''' <param name="info">Conteneur des données od sérialisation</param>
		''' <param name="context">Source et destination de l'objet sérialisé</param>
		<Security.SecurityCritical()>
		Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		''' <summary>
		''' Point central pour obtenir une instance de cette classe.
		''' (implémentation concrète du pattern Singleton)
		''' </summary>
		Public Shared Function NewInstance() As TypeSpecialPrestationDictionary
			' The lock keeps two threads from each building an instance on first use; every caller
			' then shares one object.
			SyncLock _Mylock
				If (_Instance Is Nothing) Then
					_Instance = New TypeSpecialPrestationDictionary
				End If
				Return _Instance
			End SyncLock
		End Function

#End Region

	End Class

End Namespace
