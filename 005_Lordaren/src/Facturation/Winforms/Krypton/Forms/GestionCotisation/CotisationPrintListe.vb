' Lets the user choose a year, an organisme, an espèce and a cotisation type, then preview or
' print the list of invoiced cotisations, limited to unpaid ones when the form is built with the
' unpaid flag. Year, organisme and espèce changes all go through LoadTypeCotisation, which
' rebuilds the type combo and then calls MajAffiche to update the label and buttons. Printing
' loads a FactureCollection with filters chosen by the flag and passes it to a ListeCotisation
' report that is wired to the form's status events. Loading closes the form when no printer is
' installed.
Option Strict On
Option Explicit On

Imports GallaTor.Extensions

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation

    Partial Public NotInheritable Class CotisationPrintListe
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

        ''' <summary>
        ''' Set once in the constructor; it picks both the label template in MajAffiche and the
        ''' TriState filters in PrintButtons_Click.
        ''' </summary>
        Private ReadOnly _Impaye As Boolean

        Public Sub New(ByVal bImpaye As Boolean)
            InitializeComponent()
            _Impaye = bImpaye
            ' Runs before For_Load has filled the year and espèce lists, so its result depends on
            ' the controls' state right after InitializeComponent; the change handlers below
            ' re-run it later.
            LoadTypeCotisation()
        End Sub

        Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Years start at 2004.
            ctlAnnee.FillAnnees(2004)

            Dim Especes As Lordaren.Facturation.Objets.DictionarySpecialized.CotisationEspeceDictionary = Lordaren.Facturation.Objets.DictionarySpecialized.CotisationEspeceDictionary.NewInstance()
            Dim refItems As New GallaTor.UI.Specialized.RefDiversComboItemCollection

            ' Each value of the espèce dictionary is wrapped as a RefFacturationDivers;
            ' LoadTypeCotisation later reads its ValRef back from the combo.
            For Each refDivers As Lordaren.Facturation.Objets.RefFacturationDivers In Lordaren.Facturation.Objets.RefFacturationDiversCollection.NewInstance(Especes.Values)
                refItems.Add(refDivers)
            Next

            cmbEspece.Initialize(refItems)

            ctlPrinter.ReloadPrinters()
            ' With no printer, the user is told and the form closes from inside its own Load
            ' event, so nothing can be printed.
            If ctlPrinter.Count = 0 Then
                GallaTor.UI.Core.UserMessage.MessageCritical( _
                    "Pas d'imprimante installée !", _
                    "L'impression demandée va être annulée car aucune imprimante n'est installée sur cet ordinateur.")
                Me.Close()
            End If
        End Sub

        Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlAnnee.AnneeChanged
            LoadTypeCotisation()
        End Sub

        ''' <summary>
        ''' NumericUpDown rejects a Value outside Minimum..Maximum, so set the bounds before the
        ''' count.
        ''' </summary>
        Public Property NombreCopies() As Integer
            Get
                Return CInt(nud_NbCopies.Value)
            End Get
            Set(ByVal value As Integer)
                nud_NbCopies.Value = value
                MajAffiche()
            End Set
        End Property

        Public Property NombreCopiesMinimum() As Integer
            Get
                Return CInt(nud_NbCopies.Minimum)
            End Get
            Set(ByVal value As Integer)
                nud_NbCopies.Minimum = value
                MajAffiche()
            End Set
        End Property

        ''' <summary>
        ''' Nombre maximum de copies pouvant être imprimées
        ''' </summary>
        Public Property NombreCopiesMaximum() As Integer
            Get
                Return CInt(nud_NbCopies.Maximum)
            End Get
            Set(ByVal value As Integer)
                nud_NbCopies.Maximum = value
                MajAffiche()
            End Set
        End Property

        ''' <summary>
        ''' False when both bounds are equal, for example 1 and 1; MajAffiche then disables the copy
        ''' box.
        ''' </summary>
        Public ReadOnly Property MultipleCopieEnabled() As Boolean
            Get
                Return (nud_NbCopies.Minimum <> nud_NbCopies.Maximum)
            End Get
        End Property

        Public ReadOnly Property Imprimante() As String
            Get
                Return ctlPrinter.SelectedPrinterName
            End Get
        End Property

        ''' <summary>
        ''' Buttons are enabled only when a type is selected. For example, with Libelle "Adhésion"
        ''' and _Impaye True, the label reads "Adhésion - Liste des impayés".
        ''' </summary>
        Private Sub MajAffiche()
            Dim TypeCotisation As Lordaren.Facturation.Objets.TypeCotisation = TryCast(cmbTypeCotisation.SelectedModel, Lordaren.Facturation.Objets.TypeCotisation)
            Dim Modele As String = If(_Impaye, "{0} - Liste des impayés", "{0} - Liste complète des cotisations facturées")

            If TypeCotisation Is Nothing Then
                lblTypeImpression.Text = String.Empty
                Btn_Print.Enabled = False
                Btn_Apercu.Enabled = False
            Else
                lblTypeImpression.Text = Modele.ToFormatInvariant(TypeCotisation.Libelle)
                Btn_Print.Enabled = True
                Btn_Apercu.Enabled = True
            End If

            nud_NbCopies.Enabled = MultipleCopieEnabled
        End Sub

        Private Sub LoadTypeCotisation()
            ' Refreshed before the guards below, so the department list follows the organisme even
            ' when the type list ends up empty.
            ctlDepartement.InitializeFromOrganisme(ctlOrganisme.Organisme)

            ' A missing year, organisme or espèce jumps to EMPTY_TYPE.
            If ctlAnnee.Annee Is Nothing Then GoTo EMPTY_TYPE
            If ctlOrganisme.Organisme Is Nothing Then GoTo EMPTY_TYPE

            Dim refDivers As Lordaren.Facturation.Objets.RefFacturationDivers = TryCast(cmbEspece.SelectedModel, Lordaren.Facturation.Objets.RefFacturationDivers)
            If refDivers Is Nothing Then
                GoTo EMPTY_TYPE
            End If

            Dim Cotisations As New GallaTor.UI.Specialized.IntegerComboItemCollection
            ' Each type is keyed by IdTypeCotisation and stores itself as the model, so
            ' SelectedModel later returns the TypeCotisation object.
            For Each TypeCotisation As Lordaren.Facturation.Objets.TypeCotisation In Lordaren.Facturation.Objets.TypeCotisationCollection.Load(refDivers.ValRef, ctlAnnee.Annee, ctlOrganisme.Organisme)
                Cotisations.Add(TypeCotisation.IdTypeCotisation, TypeCotisation.Libelle, TypeCotisation)
            Next
            ' The collection was created with New, so in practice only the empty count leads to
            ' EMPTY_TYPE.
            If Cotisations Is Nothing OrElse Cotisations.Count = 0 Then
                GoTo EMPTY_TYPE
            End If

            cmbTypeCotisation.Initialize(Cotisations)
            MajAffiche()
            Exit Sub

' MajAffiche still runs after clearing, so the label is blanked and both print buttons are
' disabled.
EMPTY_TYPE:
            cmbTypeCotisation.Clear()
            MajAffiche()
        End Sub

        Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
            Me.Close()
        End Sub

        ''' <summary>
        ''' Shared by preview and print; sender decides which action runs in the Using block.
        ''' </summary>
        Private Sub PrintButtons_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            Btn_Print.Click, _
            Btn_Apercu.Click
            Dim TypeCotisation As Lordaren.Facturation.Objets.TypeCotisation = TryCast(cmbTypeCotisation.SelectedModel, Lordaren.Facturation.Objets.TypeCotisation)
            If TypeCotisation Is Nothing Then GoTo Exit_For

            Dim Factures As Lordaren.Facturation.Objets.FactureCollection
            ' The two loads differ only in the fifth and sixth TriState arguments: OnlyTrue and
            ' OnlyFalse for the unpaid list, UnknownOrAll for both in the full list.
            If _Impaye Then
                Factures = Lordaren.Facturation.Objets.FactureCollection.LoadCotisations( _
                    TypeCotisation, _
                    ctlDepartement.Departement, _
                    GallaTor.Objets.Core.TriState.OnlyTrue, _
                    GallaTor.Objets.Core.TriState.UnknownOrAll, _
                    GallaTor.Objets.Core.TriState.OnlyTrue, _
                    GallaTor.Objets.Core.TriState.OnlyFalse, _
                    True, True, True, True, _
                    AddressOf HandleBaseFormEvents _
                )
            Else
                Factures = Lordaren.Facturation.Objets.FactureCollection.LoadCotisations( _
                    TypeCotisation, _
                    ctlDepartement.Departement, _
                    GallaTor.Objets.Core.TriState.OnlyTrue, _
                    GallaTor.Objets.Core.TriState.UnknownOrAll, _
                    GallaTor.Objets.Core.TriState.UnknownOrAll, _
                    GallaTor.Objets.Core.TriState.UnknownOrAll, _
                    True, True, True, True, _
                    AddressOf HandleBaseFormEvents _
                )
            End If

            ' The report is disposed by Using. Events are connected before Apercu or Imprimer and
            ' disconnected after, so the form's handlers receive the report's progress. If either
            ' call throws, the disconnect is skipped, although disposal still happens.
            Using Impression As Facturation.Editions.Etats.ListeCotisation = New Facturation.Editions.Etats.ListeCotisation(TypeCotisation, Factures, ctlPrinter.SelectedPrinterName, Me.NombreCopies)
                ConnectBaseFormEvents(Impression)
                If sender Is Btn_Apercu Then
                    Impression.Apercu()
                Else
                    Impression.Imprimer()
                End If
                DisconnectBaseFormEvents(Impression)
            End Using

Exit_For:
        End Sub

        ''' <summary>
        ''' A new organisme also rebuilds the department list inside LoadTypeCotisation.
        ''' </summary>
        Private Sub ctlOrganisme_OrganismeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlOrganisme.OrganismeChanged
            LoadTypeCotisation()
        End Sub

        Private Sub cmbEspece_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbEspece.ValueChanged
            LoadTypeCotisation()
        End Sub

        ''' <summary>
        ''' Choosing a type only refreshes the label and buttons. Nothing is reloaded.
        ''' </summary>
        Private Sub cmbTypeCotisation_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbTypeCotisation.ValueChanged
            MajAffiche()
        End Sub

        ''' <summary>
        ''' The base handling runs first, then the status bar shows the search message.
        ''' </summary>
        Protected Overrides Sub BeginExecQueryAction(ByVal e As GallaTor.Data.BeginExecQueryEventArgs)
            MyBase.BeginExecQueryAction(e)
            StatusSetInfo(GallaTor.UI.Core.FormIcons.Loupe, "Recherche des cotisations extraites ...")
        End Sub

        ''' <summary>
        ''' Shown during the data-loading phase, after the base handling.
        ''' </summary>
        Protected Overrides Sub BeginLoadDataAction(ByVal e As GallaTor.Data.BeginLoadDataEventArgs)
            MyBase.BeginLoadDataAction(e)
            StatusSetInfo(GallaTor.UI.Core.FormIcons.Import, "Chargement des données ...")
        End Sub

    End Class
End Namespace
