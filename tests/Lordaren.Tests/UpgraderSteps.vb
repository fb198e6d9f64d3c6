Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

''' <summary>
''' Calls an upgrader's own LoadUpdater (protected) for one version; its exception comes through as is.
''' </summary>
Friend Module UpgraderSteps

    Function LoadStep(upgrader As Object, version As Integer) As BaseSqlServerUpdater
        Dim load As MethodInfo = upgrader.GetType().GetMethod("LoadUpdater", BindingFlags.Instance Or BindingFlags.NonPublic)
        Try
            Return CType(load.Invoke(upgrader, {New DBVersion(version)}), BaseSqlServerUpdater)
        Catch ex As TargetInvocationException
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Throw
        End Try
    End Function

End Module
