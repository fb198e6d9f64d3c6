Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>Base of the application's composite controls: a user control with a background style.</summary>
    Public Class KryptonUserControl
        Inherits UserControl
        Implements ISupportInitialize

        Private _BackStyleType As BackStyleType = BackStyleType.[Default]

        <DefaultValue(BackStyleType.[Default])>
        Public Property BackStyleType As BackStyleType
            Get
                Return _BackStyleType
            End Get
            Set(value As BackStyleType)
                _BackStyleType = value
                BackColor = BackStyleHelper.BackColorOf(value, Parent)
            End Set
        End Property

        ''' <summary>The user the program runs for (the thread's principal).</summary>
        Protected ReadOnly Property CurrentUser As GallaTor.Objets.Security.WinUser
            Get
                Return TryCast(Threading.Thread.CurrentPrincipal, GallaTor.Objets.Security.WinUser)
            End Get
        End Property

        ''' <summary>
        ''' Whether the control runs inside a designer: its site's design mode, or the designer's
        ''' licence context while it is being built (DesignMode is still False then).
        ''' </summary>
        Public ReadOnly Property IsDesignMode As Boolean
            Get
                Return DesignMode OrElse LicenseManager.UsageMode = LicenseUsageMode.Designtime
            End Get
        End Property

#Region " Demandes à la fenêtre "

        ''' <summary>The form connected to the control (see BaseForm.ConnectBaseFormEvents), Nothing when none is.</summary>
        Friend Property ConnectedBaseForm As Forms.BaseForm

        ''' <summary>
        ''' The form that receives the requests below: the connected one, else the application form
        ''' hosting the control; Nothing elsewhere (the requests then do nothing).
        ''' </summary>
        Private ReadOnly Property ParentBaseForm As Forms.BaseForm
            Get
                Return If(ConnectedBaseForm, TryCast(FindForm(), Forms.BaseForm))
            End Get
        End Property

        Protected Sub ParentCursorSetHourglass()
            If ParentBaseForm IsNot Nothing Then ParentBaseForm.CursorSetHourglass()
        End Sub

        Protected Sub ParentCursorSetDefaut()
            If ParentBaseForm IsNot Nothing Then ParentBaseForm.CursorSetDefaut()
        End Sub

        Protected Sub ParentStatusSetInfo(ByVal icon As GallaTor.UI.Core.FormIcons, ByVal text As String, ByVal ParamArray args() As Object)
            If ParentBaseForm IsNot Nothing Then ParentBaseForm.StatusSetInfo(icon, text, args)
        End Sub

        Protected Sub ParentResetAllStatusInfo()
            If ParentBaseForm IsNot Nothing Then ParentBaseForm.ResetAllStatusInfo()
        End Sub

#End Region

        Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
