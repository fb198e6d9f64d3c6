' Exposes the per-user Ipg settings as typed properties. Each one reads and writes a key of the
' same name in the "Ipg" section of the base class's Ini member, and returns a fixed default when
' the key is absent.
Imports GallaTor.Config

Namespace Elevage.Winforms.Krypton.Forms.Ipg

	Public NotInheritable Class OpComUserSettings
		Inherits BaseUserSettings

		''' <summary>
		''' Initialise une nouvelle instance de la classe <see cref="OpComUserSettings"/> avec les paramètres par défaut
		''' </summary>
		Public Sub New()
			' The literal string goes to the base constructor unchanged, and every property below
			' works through the Ini member of that base class.
			MyBase.New("UserConfigFileName")
		End Sub

		Public Property LastPickedFileName As String
			Get
				' When nothing is stored, the user's desktop folder path is returned.
				Return Ini.GetString("Ipg", "LastPickedFileName", Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
			End Get
			Set(ByVal value As String)
				Ini.SetString("Ipg", "LastPickedFileName", value)
			End Set
		End Property

		Public Property SeekFilesFolder As String
			Get
				' Defaults to the desktop folder path, the same as the other folder settings.
				Return Ini.GetString("Ipg", "SeekFilesFolder", Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
			End Get
			Set(ByVal value As String)
				Ini.SetString("Ipg", "SeekFilesFolder", value)
			End Set
		End Property

		Public Property VseStorageFolder As String
			Get
				Return Ini.GetString("Ipg", "VseStorageFolder", Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
			End Get
			Set(ByVal value As String)
				Ini.SetString("Ipg", "VseStorageFolder", value)
			End Set
		End Property

		Public Property DecalageSemaine As Integer
			Get
				' Read and written as an integer, with 0 returned when no value is stored.
				Return Ini.GetInteger("Ipg", "DecalageSemaine", 0)
			End Get
			Set(ByVal value As Integer)
				Ini.SetInteger("Ipg", "DecalageSemaine", value)
			End Set
		End Property

		Public Property NomFichierEntrees As String
			Get
				' Defaults to a bare file name with no folder part.
				Return Ini.GetString("Ipg", "NomFichierEntrees", "entrees.csv")
			End Get
			Set(ByVal value As String)
				Ini.SetString("Ipg", "NomFichierEntrees", value)
			End Set
		End Property

		Public Property NomFichierSorties As String
			Get
				' Defaults to a bare file name with no folder part, paired with the entries file
				' setting above.
				Return Ini.GetString("Ipg", "NomFichierSorties", "sorties.csv")
			End Get
			Set(ByVal value As String)
				Ini.SetString("Ipg", "NomFichierSorties", value)
			End Set
		End Property

	End Class

End Namespace
