Imports Xunit.Abstractions
Imports Xunit.Sdk

<Assembly: TestFramework("Lordaren.Tests.LocalServersTestFramework", "Lordaren.Tests")>
' Mono's runtime can crash the test host when test classes load types on several threads at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs every test with its servers redirected to this machine, as the programs' RedirectedHost
''' setting does, before any test builds a context: no test names the servers written in
''' ContexteExecutionBuilder.
''' </summary>
Public NotInheritable Class LocalServersTestFramework
    Inherits XunitTestFramework

    Public Sub New(messageSink As IMessageSink)
        MyBase.New(messageSink)
        GallaTor.Common.ServerInformation.RedirectedHost = "localhost"
    End Sub

End Class
