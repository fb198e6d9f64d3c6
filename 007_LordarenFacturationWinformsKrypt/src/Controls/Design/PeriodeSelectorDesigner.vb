' Control designer that gives a PeriodeSelector its smart-tag panel by returning a
' PeriodeSelectorActionList over the designed control.
Imports System.Windows.Forms.Design
Imports System.ComponentModel.Design

Namespace Controls.Design
    Friend NotInheritable Class PeriodeSelectorDesigner
        Inherits ControlDesigner

        Public Sub New()
            MyBase.New()
        End Sub

        ' Renvoie la collection des composants 
        ' des effets ajoutés par le concepteur
        Public Overrides ReadOnly Property ActionLists() As DesignerActionListCollection
            Get
                ' A fresh collection is built on each read and wraps Me.Control, the control being
                ' designed.
                Dim lists As New DesignerActionListCollection()
                Dim asAction As New PeriodeSelectorActionList(Me.Control)
                lists.Add(asAction)
                Return lists
            End Get
        End Property


    End Class
End Namespace
