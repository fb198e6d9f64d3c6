Imports GallaTor.Objets.Editions
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Controls

Namespace GallaTor.Winforms.Krypton.Forms

    ''' <summary>
    ''' Base of the dialogs that print one report (état): the report's title, an optional date and
    ''' an optional list of choices (layout, sort, organisme… the model of the chosen entry is read
    ''' with <see cref="GiveComboCurrentModel"/>), an optional "title page only" option, the printer
    ''' and the number of copies; Aperçu previews and Imprimer prints the report that the derived
    ''' dialog builds in <see cref="InitializeEtat"/>.
    ''' </summary>
    Public MustInherit Class BasePrintEtat
        Inherits BaseForm

        ''' <summary>How the caller produces the report (kept for it, see <see cref="ModeTraitement"/>).</summary>
        Public Enum ModeTraitementEtat
            ''' <summary>A list built from the data given.</summary>
            Automatique
            ''' <summary>A document edited as it stands (a slip and its pages).</summary>
            Edition
            ''' <summary>A list by holder (tiers).</summary>
            ListeTiers
        End Enum

        Private ReadOnly _ModeTraitement As ModeTraitementEtat
        Private ReadOnly _LblLibelle As Label
        Private ReadOnly _DtpDate As LabeledDateSelector
        Private ReadOnly _CmbChoix As LabeledComboBox
        Private ReadOnly _CkPageGarde As CheckBox
        Private ReadOnly _Printer As PrinterSelector
        Private ReadOnly _NudCopies As NumericUpDown
        Private ReadOnly _BtnApercu As Button
        Private ReadOnly _BtnImprimer As Button
        Private ReadOnly _BtnFermer As Button

        Protected Sub New(ByVal titreFenetre As String, ByVal avecDate As Boolean, ByVal avecPageGarde As Boolean, ByVal mode As ModeTraitementEtat)
            Me.New(titreFenetre, avecDate, avecPageGarde, mode, Nothing, String.Empty)
        End Sub

        ''' <summary>
        ''' <paramref name="choix"/> (with its caption <paramref name="libelleChoix"/>) lists the
        ''' choices offered, the first one selected; Nothing offers none.
        ''' </summary>
        Protected Sub New(ByVal titreFenetre As String, ByVal avecDate As Boolean, ByVal avecPageGarde As Boolean, ByVal mode As ModeTraitementEtat,
                          ByVal choix As IEnumerable, ByVal libelleChoix As String)
            MyBase.New()
            _ModeTraitement = mode
            Text = titreFenetre
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            ClientSize = New Size(460, 200)

            _LblLibelle = New Label With {.Location = New Point(12, 12), .Size = New Size(436, 20), .Font = New Font(Control.DefaultFont, FontStyle.Bold)}
            _DtpDate = New LabeledDateSelector With {.Location = New Point(12, 40), .Size = New Size(200, 20), .LabelText = "Date", .Visible = avecDate}
            _CmbChoix = New LabeledComboBox With {.Location = New Point(12, 66), .Size = New Size(436, 21), .Titre = libelleChoix, .Visible = choix IsNot Nothing}
            _CkPageGarde = New CheckBox With {.Location = New Point(12, 92), .Size = New Size(300, 20), .Text = "Uniquement la page de garde", .Visible = avecPageGarde}
            _Printer = New PrinterSelector With {.Location = New Point(12, 118), .Size = New Size(340, 21)}
            _NudCopies = New NumericUpDown With {.Location = New Point(388, 118), .Size = New Size(60, 21), .Minimum = 1, .Maximum = 99, .Value = 1}
            _BtnApercu = New Button With {.Location = New Point(204, 160), .Size = New Size(80, 26), .Text = "Aperçu"}
            _BtnImprimer = New Button With {.Location = New Point(286, 160), .Size = New Size(80, 26), .Text = "Imprimer"}
            _BtnFermer = New Button With {.Location = New Point(368, 160), .Size = New Size(80, 26), .Text = "Fermer", .DialogResult = DialogResult.Cancel}
            Controls.AddRange(New Control() {_LblLibelle, _DtpDate, _CmbChoix, _CkPageGarde, _Printer,
                                             New Label With {.Location = New Point(356, 121), .AutoSize = True, .Text = "Copies"},
                                             _NudCopies, _BtnApercu, _BtnImprimer, _BtnFermer})
            CancelButton = _BtnFermer
            If choix IsNot Nothing Then _CmbChoix.Initialize(choix)

            AddHandler _DtpDate.Validated, Sub(s, e) OnDateValidated(EventArgs.Empty)
            AddHandler _BtnApercu.Click, Sub(s, e) Imprimer(True)
            AddHandler _BtnImprimer.Click, Sub(s, e) Imprimer(False)
            AddHandler _BtnFermer.Click, Sub(s, e) Close()
        End Sub

#Region " Propriétés "

        Public ReadOnly Property ModeTraitement As ModeTraitementEtat
            Get
                Return _ModeTraitement
            End Get
        End Property

        ''' <summary>Title of the report, shown above the options.</summary>
        Public Property LibelleEdition As String
            Get
                Return _LblLibelle.Text
            End Get
            Set(value As String)
                _LblLibelle.Text = value
            End Set
        End Property

        ''' <summary>The date chosen (shown when the dialog offers a date).</summary>
        Public Property DateTarifs As Date
            Get
                Return _DtpDate.Value
            End Get
            Set(value As Date)
                _DtpDate.Value = value
            End Set
        End Property

        Protected ReadOnly Property Imprimante As String
            Get
                Return _Printer.SelectedPrinterName
            End Get
        End Property

        Protected ReadOnly Property NombreCopies As Integer
            Get
                Return CInt(_NudCopies.Value)
            End Get
        End Property

        ''' <summary>True when only the title page is to be printed.</summary>
        Protected ReadOnly Property UniquementPageGarde As Boolean
            Get
                Return _CkPageGarde.Visible AndAlso _CkPageGarde.Checked
            End Get
        End Property

        ''' <summary>The model of the chosen entry, Nothing (the type's default) without one.</summary>
        Protected Function GiveComboCurrentModel(Of T)() As T
            Return _CmbChoix.GiveSelectedModel(Of T)()
        End Function

#End Region

#Region " Ce que la fenêtre dérivée définit "

        ''' <summary>The report to print, built from the options chosen.</summary>
        Protected MustOverride Function InitializeEtat() As BaseEtat

        ''' <summary>Called when the date has been entered.</summary>
        Protected Overridable Sub OnDateValidated(ByVal e As EventArgs)
        End Sub

#End Region

#Region " Impression "

        ''' <summary>With no printer installed the dialog says so and closes.</summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            _Printer.ReloadPrinters()
            If _Printer.Count = 0 Then
                UserMessage.MessageCritical("Pas d'imprimante installée !",
                                            "L'impression demandée va être annulée car aucune imprimante n'est installée sur cet ordinateur.")
                Close()
            End If
        End Sub

        Private Sub Imprimer(ByVal apercu As Boolean)
            Using etat As BaseEtat = InitializeEtat()
                If etat Is Nothing Then Return
                ConnectBaseFormEvents(etat)
                Try
                    If apercu Then etat.Apercu() Else etat.Imprimer()
                Finally
                    DisconnectBaseFormEvents(etat)
                End Try
            End Using
        End Sub

#End Region

    End Class

End Namespace
