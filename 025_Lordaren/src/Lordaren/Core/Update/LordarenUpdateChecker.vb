' Configures the base update checker for this application. It names the update program and its
' configuration file and lists the patterns to ignore. It always runs the update program, and it
' forces the update on every site except SiteExecProg.CA68, which it reads from the execution
' context given at construction.
Imports System.IO
Imports GallaTor.Extensions
Imports Lordaren.Progs.Objets.Security

Namespace Lordaren.Core.Update
    Public NotInheritable Class LordarenUpdateChecker
        Inherits GallaTor.Update.BaseUpdateChecker

#Region "Champs"

        Private ReadOnly _Context As ContexteExecution

#End Region

#Region "Constructeur"

        Public Sub New(ByVal nomProgramme As String, ByVal sourceDirectory As DirectoryInfo, ByVal splashForm As IDisposable, ByVal context As ContexteExecution)
            MyBase.New(nomProgramme, sourceDirectory, splashForm)
            ' The context is checked after the base constructor runs. A null context throws
            ' ArgumentNullException, because ForceToUpdate reads it later.
            If context Is Nothing Then Throw New ArgumentNullException("context")
            _Context = context
        End Sub

#End Region

#Region "Propriété abstraites"

        Protected Overrides ReadOnly Property UpdateProgramName() As String
            Get
                Return "CBUpdate.exe"
            End Get
        End Property

        Protected Overrides ReadOnly Property UpdateConfigFileName() As String
            Get
                Return "CBUpdate.cfg"
            End Get
        End Property

        Protected Overrides ReadOnly Property ForceToUpdate() As Boolean
            Get
                ' False only when the context's Site is CA68, and True on any other site.
                Return Not _Context.Site = SiteExecProg.CA68
            End Get
        End Property

        Protected Overrides ReadOnly Property IgnorePathOrExt() As IEnumerable(Of String)
            Get
                ' A new list is built on each read. Log files, batch files and files ending in
                ' .user.ini are excluded.
                Return New List(Of String)() From {"*.log", "*.bat", "*.user.ini"}
            End Get
        End Property

        Protected Overrides ReadOnly Property RunUpdateProg() As Boolean
            Get
                Return True
            End Get
        End Property

#End Region

    End Class
End Namespace
