Imports System.IO
Imports System.Windows.Forms
Imports ApplicationContext = GallaTor.Config.ApplicationContext
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Belterex.DictionarySpecialized
Imports Lordaren.Elevage.Objets.OpCom
Imports Lordaren.Elevage.Winforms.Krypton.Forms.Ipg

''' <summary>
''' The commercial operators' screen (GestIpg, "Génération d'un fichier VSE"): the files found under
''' the settings' folder go through to one VSE record per movement and are archived.
''' </summary>
<Collection("MajIC")>
Public Class OpComVersVseTests

    ''' <summary>
    ''' Runs one of the screen's jobs to its end. With no synchronization context current, the job
    ''' resumes on the thread pool rather than through a message loop that no test thread runs.
    ''' </summary>
    Private Shared Sub Run(form As Form, job As String)
        Dim previous As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        Try
            Dim t = CType(form.GetType().GetMethod(job, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, Nothing), Task)
            Assert.True(t.Wait(TimeSpan.FromSeconds(30)), job)
        Finally
            Threading.SynchronizationContext.SetSynchronizationContext(previous)
        End Try
    End Sub

    Private Shared Function Zone(record As String, defs As VseDefinitionDictionary, id As String) As String
        Return record.Substring(defs(id).Debut - 1, defs(id).Longueur)
    End Function

    <Fact>
    Public Sub TickedFilesGiveOneVseRecordPerMovementAndAreArchived()
        Dim root As String = Path.Combine(Path.GetTempPath(), "opcomvse-" & Guid.NewGuid().ToString("N"))
        Dim semaine As String = Path.Combine(root, "opcom", "An_2015", "Sem07")
        Directory.CreateDirectory(semaine)
        Directory.CreateDirectory(Path.Combine(root, "vse"))
        ' Week 2015-W07 runs from Monday 9 to Sunday 15 February; the second field is the day.
        File.WriteAllLines(Path.Combine(semaine, "entrees.csv"), {"FR67123456;10;FR67999999;GAEC DU MOULIN;FR1234567890;FR67555555"})
        File.WriteAllLines(Path.Combine(semaine, "sorties.csv"), {"FR67123456;12;FR68888888;EARL DES PRES;FR1234567891;FR67555555"})
        ApplicationContext.SetContextValue("UserConfigFileName", Path.Combine(root, "user.ini"))
        Try
            Dim settings As New OpComUserSettings() With {.SeekFilesFolder = Path.Combine(root, "opcom"), .VseStorageFolder = Path.Combine(root, "vse")}

            Dim shown As List(Of String) = ScreenBuilding.MessagesShown(
                Sub()
                    Using form As New OpComVersVse()
                        Raise(form, "OnLoad")
                        Run(form, "Rechercher")
                        Dim grid = CType(form.Controls.Find("dGrid_Fichiers", False).Single(), DataGridView)
                        CType(CType(grid.DataSource, BindingSource).DataSource, FichierOpComCollection).SelectAll()
                        Run(form, "Generer")
                    End Using
                End Sub)

            Dim vse As String = Directory.GetFiles(Path.Combine(root, "vse")).Single()
            Assert.Equal(vse, New OpComUserSettings().LastPickedFileName)
            Assert.Contains("Fichier VSE créé | 2 mouvement(s) écrit(s) dans le fichier '" & vse & "' ; 2 fichier(s) archivé(s), 0 en erreur.", shown)
            Dim records As String() = File.ReadAllLines(vse)
            Assert.All(records, Sub(r) Assert.Equal(256, r.Length))

            Dim entr As New VseDefinitionDictionary("ENTR", CdcBdni.LLBdni)
            Dim sort As New VseDefinitionDictionary("SORT", CdcBdni.LLBdni)
            Assert.Equal({"CRE", "ENTR", "FR", "1234567890  ", "10022015", "FR", "67123456    ", "FR", "67999999    ", "GAEC DU MOULIN".PadRight(60), "025", "*"},
                         {"E5", "E6", "C1", "C2", "C4", "C6", "C7", "C8", "C9", "C10", "F3", "F5"}.Select(Function(z) Zone(records(0), entr, z)))
            Assert.Equal({"CRE", "SORT", "1234567891  ", "12022015", "67123456    ", "68888888    ", "EARL DES PRES".PadRight(60)},
                         {"E5", "E6", "C2", "C4", "C7", "C9", "C10"}.Select(Function(z) Zone(records(1), sort, z)))
            ' No file gives the header's codes, the result code, the cause, the former date or the reception date.
            For Each z In {"E3", "E4", "E8", "E9", "E10", "E12", "E13", "C3", "C5", "C11", "C12", "C13"}
                Assert.True(String.IsNullOrWhiteSpace(Zone(records(0), entr, z)), z)
            Next

            Assert.Equal({"entrees.old", "sorties.old"}, Directory.GetFiles(semaine).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        Finally
            ApplicationContext.SetContextValue("UserConfigFileName", Nothing)
            Directory.Delete(root, True)
        End Try
    End Sub

End Class
