' Persists per-user Facturation folder paths through the base class's Ini store, with one key per
' property under the single "Facturation" section. Each getter passes a fallback to Ini.GetString:
' the user's desktop for the two export folders, and a fixed constant path for the Muse import.
' Each setter writes the value back under the same section and key.
Imports Lordaren.Facturation.Winforms.Krypton
Imports GallaTor.Config

Namespace Global.Lordaren.Facturation

''' <summary>
''' Classe de réglages par utilisateur spécifique
''' </summary>
Public NotInheritable Class FacturationUserSettings
  Inherits BaseUserSettings

  Public Sub New()
    MyBase.New("UserConfigFileName")
  End Sub

  Public Property ExportMuseFolder() As String
    Get
      ' The desktop fallback is resolved on every read, so it follows whichever user profile runs
      ' the program.
      Return Ini.GetString(_strIniSectionFacturation, _strExportMuseFolder, System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop))
    End Get
    Set(value As String)
      Ini.SetString(_strIniSectionFacturation, _strExportMuseFolder, value)
    End Set
  End Property
  Public Property ImportMuseFolder() As String
    Get
      ' This default is the fixed constant below and does not depend on the user profile.
      Return Ini.GetString(_strIniSectionFacturation, _strImportMuseFolder, _strDefaultImportMuseFolder)
    End Get
    Set(value As String)
      Ini.SetString(_strIniSectionFacturation, _strImportMuseFolder, value)
    End Set
  End Property

  Public Property ExportBellemexFolder() As String
    Get
      Return Ini.GetString(_strIniSectionFacturation, _strExportBellemexFolder, System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop))
    End Get
    Set(value As String)
      Ini.SetString(_strIniSectionFacturation, _strExportBellemexFolder, value)
    End Set
  End Property

#Region "Constantes"

  ' ### Copie de GallaTor.Facturation !!!!!!! ###

  ''' <summary>
  ''' Section du fichier ini concernant Facturation
  ''' </summary>
  Private Const _strIniSectionFacturation As String = "Facturation"
  ''' <summary>
  ''' These are the stored INI key names. Renaming one makes values already saved under the old name
  ''' unreachable.
  ''' </summary>
  Private Const _strExportMuseFolder As String = "ExportMuseFolder"
  Private Const _strImportMuseFolder As String = "ImportMuseFolder"
  Private Const _strDefaultImportMuseFolder As String = "Z:\magicr\muse\IM3"

  Private Const _strExportBellemexFolder As String = "ExportBellemexFolder"

#End Region

End Class

End Namespace
