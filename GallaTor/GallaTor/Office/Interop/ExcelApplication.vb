Imports Excel = NetOffice.ExcelApi

Namespace GallaTor.Office.Interop

    ''' <summary>
    ''' An Excel session driven by automation: creates workbooks, and quits Excel when disposed.
    ''' </summary>
    Public NotInheritable Class ExcelApplication
        Implements IDisposable

        ''' <summary>
        ''' Wraps one Excel automation session that starts only when first needed: every call that
        ''' needs Excel goes through Application, which starts Excel hidden if OpenApplication was
        ''' not called first. Workbooks created here are wrapped as ExcelWorkbook. Quit, which
        ''' Dispose also runs, closes Excel and clears the field, so a later call starts a new
        ''' session.
        ''' </summary>
        Private _Application As Excel.Application

        Private Sub New()
        End Sub

        Public Shared Function NewInstance() As ExcelApplication
            Return New ExcelApplication()
        End Function

        ''' <summary>Starts Excel (once), shown or hidden.</summary>
        Public Sub OpenApplication(visible As Boolean)
            If _Application Is Nothing Then _Application = New Excel.Application()
            _Application.Visible = visible
        End Sub

        Private ReadOnly Property Application As Excel.Application
            Get
                If _Application Is Nothing Then OpenApplication(False)
                Return _Application
            End Get
        End Property

        ''' <summary>A new, empty workbook.</summary>
        Public Function NewWorkbook() As ExcelWorkbook
            Return New ExcelWorkbook(Application.Workbooks.Add())
        End Function

        Public Sub Quit()
            If _Application Is Nothing Then Return
            _Application.Quit()
            _Application.Dispose()
            ' Cleared so that Quit and Dispose can run more than once, and so that the next call
            ' starts a fresh session.
            _Application = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Quit()
        End Sub

    End Class

End Namespace
