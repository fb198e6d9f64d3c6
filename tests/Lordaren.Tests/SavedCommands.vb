Imports GallaTor.Config
Imports GallaTor.Data
Imports Lordaren.Core.Data
Imports Lordaren.Progs.Objets.Security

''' <summary>
''' The commands a save sends, as the data layer's journal (DataAccessSpy) shows them before they go to
''' the server: no server answers here, so each stops at the connection.
''' </summary>
Friend Module SavedCommands

    ''' <summary>Runs <paramref name="save"/> in the execution context of the programs and gives the journal's lines.</summary>
    Friend Function CommandsSent(save As Action) As String
        SetContexte()
        Dim journal As String = IO.Path.Combine(IO.Path.GetTempPath(), "saved-commands-" & Guid.NewGuid().ToString("N") & ".log")
        DataAccessSpy.FileName = journal
        Dim session As Guid = DataAccessSpy.BeginLogging("save", False)
        Try
            save()
        Catch ex As Exception When ScreenBuilding.ReachedServer(ex)
            ' The command was written to the journal before the connection was opened.
        Finally
            DataAccessSpy.StopLogging(session)
        End Try
        Dim text As String = IO.File.ReadAllText(journal)
        IO.File.Delete(journal)
        Return text
    End Function

    ''' <summary>Gives the data layer the execution context of the programs, when no test has set one yet.</summary>
    Friend Sub SetContexte()
        If LordarenSqlServerWorker.Contexte Is Nothing Then
            LordarenSqlServerWorker.Contexte = ContexteExecutionBuilder.GetContexte(SiteExecProg.Home, ModeExecProg.NORMAL, False, False)
        End If
    End Sub

End Module
