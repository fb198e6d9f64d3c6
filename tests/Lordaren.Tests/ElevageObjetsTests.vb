Imports System.IO
Imports Lordaren.Elevage.Objets.OpCom

Public Class ElevageObjetsTests

    ' A processed Op'Com file is archived beside itself under the extension .old, also when its
    ' name has no extension.
    <Fact>
    Public Sub ProcessedOpComFileWithoutExtensionIsArchivedAsOld()
        Dim root As String = Path.Combine(Path.GetTempPath(), "opcom-" & Guid.NewGuid().ToString("N"))
        Dim semaine As String = Path.Combine(root, "An_2015", "Sem07")
        Try
            Directory.CreateDirectory(semaine)
            ' Week 2015-W07 runs from Monday 9 to Sunday 15 February.
            File.WriteAllLines(Path.Combine(semaine, "ENTREES"), {"FR67123456;10;FR67999999;OP1;FR1234567890;FR67555555"})

            Dim files As FichierOpComCollection = FichierOpComCollection.Load(New DirectoryInfo(root), "ENTREES", "SORTIES", FindFilesOpComMode.StructureAnneeSemaine)
            Dim entrees As FichierOpCom = files.Single()
            entrees.Selected = True
            Assert.Single(MvtOpComCollection.Load(files, 0))

            Assert.True(entrees.Archiver())
            Assert.Equal({"ENTREES.old"}, Directory.GetFiles(semaine).Select(Function(f) Path.GetFileName(f)))
        Finally
            Directory.Delete(root, True)
        End Try
    End Sub

End Class
