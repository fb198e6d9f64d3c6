Imports System.Runtime.Serialization

Namespace Lordaren.Progs.Objets.Security
	''' <summary>
	''' Exception levée lorsque l'utilisateur courant n'est pas publié dans l'application Progs.
	''' </summary>
	<Serializable()> _
	Public NotInheritable Class UserNotRegistredException
		Inherits Lordaren.Core.Objets.LordarenException

#Region " Constructeurs "

		''' <summary>
		''' Constructeur par défaut. Initialise une nouvelle instance de la classe UserNotRegistredException.
		''' </summary>
		Public Sub New()
			' The constructors pass everything to LordarenException unchanged. This type only
			' gives callers a distinct exception to catch.
			MyBase.New()
		End Sub

		''' <summary>
		''' Crée une nouvelle instance de <see cref="UserNotRegistredException">UserNotRegistredException</see> avec un message d'erreur spécifié.
		''' </summary>
		''' <param name="message">Message décrivant l'exception. Ce message tient compte de la culture du système.</param>
		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		''' <summary>
		''' Crée et initialise une nouvelle instance de <see cref="UserNotRegistredException">UserNotRegistredException</see> avec un message d'erreur
		''' spécifié et une référence vers l'exception interne qui est la cause de cette exception.
		''' </summary>
		''' <param name="message">Message décrivant l'exception. Ce message tient compte de la culture du système.</param>
		''' <param name="innerException">Exception qui est la cause de l'exception actuelle. Si <paramref name="innerException" /> a une valeur différente de null, 
		''' l'exception actuelle est levée à l'intérieur du bloc catch exécutant <paramref name="innerException" />.</param>
		Public Sub New(ByVal message As String, ByVal innerException As Exception)
			' innerException keeps the original failure available through InnerException.
			MyBase.New(message, innerException)
		End Sub

		''' <summary>
		''' Constructeur de désérialisation.
		''' </summary>
		''' <param name="info">Objet SerializationInfo transportant les informations nécessaires à la désérialisation de l'objet.</param>
		''' <param name="context">Objet StreamingContext représentant le contexte de désérialisation de l'objet.</param>
		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			' Required to rebuild this Serializable exception from its serialized form. The
			' runtime calls it by reflection, so it can stay private.
			MyBase.New(info, context)
		End Sub

#End Region

	End Class
End Namespace
