' Provides a mass-edition screen for contributions. Changing the year or organisme reloads the
' contribution-type combo. Choosing a type sets the departement and reloads the edition models,
' which FilterEditions narrows to the type's compatible ones. A search turns the checked radio
' button into a ModeRechercheMasse and runs the worker's mass search. It then warns about tiers
' listed more than once and binds and counts the items. The selected TypeCotisation is shared by
' every step, and the search does nothing without it.
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets.Cotisations
Imports Lordaren.Facturation.UIWorkers
Imports GallaTor.UI.Core
Imports Lordaren.Winforms.Krypton.Forms.Editions
Imports Lordaren.Facturation.Winforms.Krypton.Editions
Imports GallaTor.Objets.Editions
Imports GallaTor.UI
Imports GallaTor.Extensions
Imports GallaTor.UI.Specialized

Namespace Forms.Editions

    Public Class EditionMasseCotis
        Inherits Lordaren.Winforms.Krypton.Forms.Editions.EditionMasse

        Public Sub New(ByVal titreFenetre As String, ByVal anneeDepart As Integer, ByVal uiWorker As IEditionMasseCotisationUIWorker)
            MyBase.New(titreFenetre, anneeDepart, uiWorker)
            ' This call is required by the Windows Form Designer.
            Me.InitializeComponent()
        End Sub

        Protected Overrides Sub OnRechercherClick()
            If UIWorker.Publipostage Is Nothing OrElse TypeCotisation Is Nothing Then Return
            ' Each checked radio overwrites mode, so the last match in this order wins. If none is
            ' checked, mode keeps the enum's default zero value.
            Dim mode As ModeRechercheMasse
            If radTous.Checked Then mode = ModeRechercheMasse.Tous
            If radTousPrelOK.Checked Then mode = ModeRechercheMasse.FactureAndPrelTitre
            If radFacture.Checked Then mode = ModeRechercheMasse.Facture
            If radPrelevement_TitreNonTeste.Checked Then mode = ModeRechercheMasse.Prelevement
            If radPrelevement_TitreRealise.Checked Then mode = ModeRechercheMasse.PrelTitre
            If radPrelevement_TitreNonRealise.Checked Then mode = ModeRechercheMasse.PrelSansTitre
            ' The publipostage events stay connected from the search through the binding of items,
            ' and are released just after ElementsDataSource is set.
            ConnectBaseFormEvents(UIWorker.Publipostage)

            DirectCast(UIWorker, IEditionMasseCotisationUIWorker).RechercherMasse(NombreMaxRecherche, TypeCotisation, Departement, mode, ElevHcp, ElevCpl, ElevCpv, ElevCplv)

            ' Groups rows by tiers identifier and name and keeps groups seen more than once. For
            ' example, a tiers returned on three rows gives one entry with NbTiers = 3. Rows with
            ' the same identifier but different names fall into separate groups and are not
            ' flagged.
            Dim lstDoublons = From ti As ITiersInformation In UIWorker.Items
                              Group ti By NumTiers = ti.IdentifiantTiers, NomTiers = ti.DenominationTiers Into NbTiers = Count()
                              Select NumTiers,
                                     NomTiers,
                                     NbTiers
                              Where NbTiers <> 1
                              Order By NumTiers

            ' The warning does not stop the search: the items are still bound below, and the user
            ' is asked to uncheck the duplicate rows.
            If lstDoublons.Any Then
                Dim msg As New Text.StringBuilder
                msg.Append("La liste comporte des tiers qui apparaissent à plusieurs reprises." & Environment.NewLine _
                           & "Cette situation est sans doute la conséquence de doublons dans le base de données de la Chambre." & Environment.NewLine _
                           & "Décochez les lignes en doublons des tiers suivants ou corrigez le doublon directement dans la base Chambre avant de lancer cette édition de masse." & Environment.NewLine _
                           & "Les tiers concernés sont : " & Environment.NewLine)
                For Each doublon In lstDoublons
                    msg.Append(("{0} - {1} ({2} fois)".ToFormatInvariant(doublon.NumTiers, doublon.NomTiers, doublon.NbTiers)) & Environment.NewLine)
                Next
                UserMessage.MessageWarning("ATTENTION : Présence de doublons dans la liste !", msg.ToString())
            End If

            '================ Envoie les objets pour scripter ====================
            ElementsDataSource = UIWorker.Items
            DisconnectBaseFormEvents(UIWorker.Publipostage)
            CompteElements()
        End Sub

        Protected Overrides Sub OnAnneeChanged()
            LoadTypeCotisation()
        End Sub

        Protected Overrides Sub OnOrganismeChanged()
            LoadTypeCotisation()
        End Sub

        ''' <summary>
        ''' Returns Nothing, not an empty collection, when no type is selected or no models are
        ''' given. Otherwise colEdit must be a FacturationModeleEditionCollection, and only models
        ''' whose TypeDocument equals the type's CompatibleEdition are kept.
        ''' </summary>
        Protected Overrides Function FilterEditions(colEdit As IEnumerable(Of BaseModeleEdition)) As IEnumerable(Of BaseModeleEdition)
            If TypeCotisation Is Nothing Or colEdit Is Nothing Then Return Nothing
            Dim modeleEditions = CType(colEdit, FacturationModeleEditionCollection)
            Dim modeleEditionsFilttered = New FacturationModeleEditionCollection()
            For Each modeleEdit In modeleEditions
                If modeleEdit.TypeDocument = TypeCotisation.CompatibleEdition Then
                    modeleEditionsFilttered.Add(modeleEdit)
                End If
            Next
            Return modeleEditionsFilttered
        End Function

        Private Sub cmbTypeCotisation_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbTypeCotisation.ValueChanged
            ' With no type, the departement is reset to None. In both cases the edition list is
            ' reloaded after the departement is set.
            If TypeCotisation Is Nothing Then
                Me.UpdateDepartement(GallaTor.Objets.References.Departement.None)
            Else
                Me.UpdateDepartement(TypeCotisation.DepartementSelectionEnum)
            End If
            Me.LoadEditions()
        End Sub

        ''' <summary>
        ''' Reads the model carried by the selected combo item. LoadTypeCotisation stores each
        ''' TypeCotisation there, keyed by IdTypeCotisation and shown by Libelle.
        ''' </summary>
        Protected ReadOnly Property TypeCotisation() As TypeCotisation
            Get
                Return DirectCast(Me.cmbTypeCotisation.SelectedModel, TypeCotisation)
            End Get
        End Property

        Private Sub LoadTypeCotisation()
            ' Skips work in the designer and before the combo exists. With no organisme or year,
            ' the combo is emptied instead of loaded.
            If Me.DesignMode OrElse Me.cmbTypeCotisation Is Nothing Then Return
            If Me.Organisme Is Nothing Or Me.Annee Is Nothing Then
                cmbTypeCotisation.Clear()
                Exit Sub
            End If

            Dim itemsTypeCot As New IntegerComboItemCollection
            For Each typeCot As TypeCotisation In TypeCotisationCollection.Load(Me.Annee, Me.Organisme)
                itemsTypeCot.Add(typeCot.IdTypeCotisation, typeCot.Libelle, typeCot)
            Next
            cmbTypeCotisation.Initialize(itemsTypeCot)
            cmbTypeCotisation.SelectFirstItem()
        End Sub
    End Class
End Namespace
