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

End Module
