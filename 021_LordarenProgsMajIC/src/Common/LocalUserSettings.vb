Imports System.IO
Imports GallaTor.Config


Namespace Common
   ''' <summary>
   ''' Alimente les paramètres de la configuration de l'utilisateur
   ''' </summary>
   ''' <remarks>
   '''   Exemple de fichier ini utilisateur :
   '''   [Application]
   '''   PreProd=1      (seulement si on désire avoir accès aux applications de préproduction)
   ''' </remarks>
   Public NotInheritable Class LocalUserSettings

      Private Const _ModelIniFileName As String = "MajIC.model.ini"

      Private Shared _IniFile As IniFile

      ''' <summary>
      ''' Private so the class is used only through its shared members.
      ''' </summary>
      Private Sub New()
         'Cet objet ne doit pas être instancié
      End Sub

      ''' <summary>
      ''' Must be called before PreProduction is used, or _IniFile is Nothing.
      ''' </summary>
      Public Shared Sub Initialize(iniFileName As String)
         Dim fileExists As Boolean = File.Exists(iniFileName)

         ' The second argument is True only when the file does not exist yet.
         LocalUserSettings._IniFile = New IniFile(iniFileName, Not fileExists)
         ' The model file is merged on every start, whether or not the user file existed.
         LocalUserSettings._IniFile.MergeFile(LocalUserSettings._ModelIniFileName)
      End Sub

      Public Shared Property PreProduction() As Boolean
         Get
            ' A missing key reads as False, so pre-production access needs PreProd set explicitly.
            Return LocalUserSettings._IniFile.GetBoolean("Application", "PreProd", False)
         End Get
         Set(Value As Boolean)
            LocalUserSettings._IniFile.SetBoolean("Application", "PreProd", Value)
         End Set
      End Property

   End Class

End Namespace
