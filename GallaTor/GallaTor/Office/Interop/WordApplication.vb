Imports Word = NetOffice.WordApi

Namespace GallaTor.Office.Interop

    ''' <summary>
    ''' A Word session driven by automation: opens templates and new documents, and quits Word when
    ''' disposed.
    ''' </summary>
    Public NotInheritable Class WordApplication
        Implements IDisposable

        Private _Application As Word.Application

        Private Sub New()
        End Sub

        Public Shared Function NewInstance() As WordApplication
            Return New WordApplication()
        End Function

        ''' <summary>Starts Word (once), shown or hidden.</summary>
        Public Sub OpenApplication(visible As Boolean)
            If _Application Is Nothing Then _Application = New Word.Application()
            _Application.Visible = visible
        End Sub

        Private ReadOnly Property Application As Word.Application
            Get
                If _Application Is Nothing Then OpenApplication(False)
                Return _Application
            End Get
        End Property

        ''' <summary>Print jobs Word is still spooling.</summary>
        Public ReadOnly Property BackgroundPrintingStatus As Integer
            Get
                Return Application.BackgroundPrintingStatus
            End Get
        End Property

        ''' <summary>The printer Word prints on.</summary>
        Public WriteOnly Property ActivePrinter As String
            Set(value As String)
                Application.ActivePrinter = value
            End Set
        End Property

        Public Function NewDocument() As WordDocument
            Return New WordDocument(Application.Documents.Add())
        End Function

        ''' <summary>Opens a document (a template) from its file.</summary>
        Public Function OpenDocument(fileName As String) As WordDocument
            Return New WordDocument(Application.Documents.Open(fileName))
        End Function

        Public Sub Quit()
            If _Application Is Nothing Then Return
            _Application.Quit(False)
            _Application.Dispose()
            _Application = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Quit()
        End Sub

    End Class

End Namespace
