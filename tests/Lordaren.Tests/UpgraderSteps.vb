Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

''' <summary>
''' Calls an upgrader's own protected members (LoadUpdater for one version, …); their exceptions come through as is.
''' </summary>
Friend Module UpgraderSteps

    Function LoadStep(upgrader As Object, version As Integer) As BaseSqlServerUpdater
        Return CType(CallProtected(upgrader, "LoadUpdater", New DBVersion(version)), BaseSqlServerUpdater)
    End Function

    Function CallProtected(upgrader As Object, name As String, arg As Object) As Object
        Dim method As MethodInfo = upgrader.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic)
        Try
            Return method.Invoke(upgrader, {arg})
        Catch ex As TargetInvocationException
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Throw
        End Try
    End Function

    ''' <summary>The SQL texts the step has queued so far, in order.</summary>
    Function QueuedSql(updater As BaseSqlServerUpdater) As List(Of String)
        Dim queued As New List(Of String)
        For Each cmd As Object In CType(GetType(BaseSqlServerUpdater).GetField("_Commands", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(updater), IEnumerable)
            queued.Add(CStr(cmd.GetType().GetField("Text").GetValue(cmd)))
        Next
        Return queued
    End Function

    ''' <summary>The SQL texts of the whole step, as its FillSqlCommands queues them.</summary>
    Function FilledSql(updater As BaseSqlServerUpdater) As List(Of String)
        GetType(BaseSqlServerUpdater).GetMethod("FillSqlCommands", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(updater, Nothing)
        Return QueuedSql(updater)
    End Function

End Module
