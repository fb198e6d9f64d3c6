Imports GallaTor.Data.Common

Namespace Lordaren.Core.Data
    ''' <summary>
    ''' Marked DebuggerStepThrough, so the debugger steps over this class's code.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public NotInheritable Class MiscOleDBDataWorker
        Inherits OleDBWorker

        ''' <summary>
        ''' Single shared instance. NewInstance creates it on first use, under _Mylock.
        ''' </summary>
        Private Shared _Instance As MiscOleDBDataWorker
        Private Shared ReadOnly _Mylock As New Object

        ''' <summary>
        ''' Private, so NewInstance is the only way to get a worker. No connection string or
        ''' database name is passed to the base here.
        ''' </summary>
        Private Sub New()
            MyBase.New(String.Empty, "Diverses sources de données OleDB", String.Empty)
        End Sub

        ''' <summary>
        ''' Fonction qui cherche le nom de la propriété du paramètre de la DB contenant la version de la bdd
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function FindDatabaseVersionPropertyName() As String
            ' Returns no parameter name for the version. The update-date lookup below returns none
            ' either.
            Return String.Empty
        End Function


        ''' <summary>
        ''' Fonction qui cherche le nom de la propriété du paramètre de la DB contenant la date d'update de la bdd
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function FindDatabaseUpdateDatePropertyName() As String
            Return String.Empty
        End Function

        Public Shared Function NewInstance() As MiscOleDBDataWorker
            ' The lock makes the check and the creation one step, so concurrent first calls still
            ' get the same instance.
            SyncLock _Mylock
                If _Instance Is Nothing Then _Instance = New MiscOleDBDataWorker

                Return _Instance
            End SyncLock
        End Function

    End Class
End Namespace
