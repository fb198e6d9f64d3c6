' Form for editing a bovine record: it fills its pickers when it opens, reports when each data
' table was last refreshed, and copies a holder's address into the bovine being edited. Opening
' fills the year, category, milk performance type and sex pickers, then calls ResetMajBovin.
' Closing calls ResetMajBovin again. The refresh report groups the Table rows by table name. The
' address button works only on the bovine that the binding source currently points to. It looks
' the holder up first in Cheptel and then in CheptelVosgienne.
Imports Lordaren.Core
Imports Lordaren.InterServices.Objets
Imports Lordaren.Elevage.Core
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.MajIC
Imports Lordaren.Elevage.Objets.References
Imports Lordaren.Elevage.Objets.ManifElevage
Imports Lordaren.Elevage.UI

Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.UI.Specialized
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Extensions

Partial Public NotInheritable Class GestBovinInscritManif
    Inherits BaseForm

#Region " EVENTS FORMULAIRE "

    ''' <summary>
    ''' ResetMajBovin is also the last step of loading, so the form both starts and ends with that
    ''' state reset.
    ''' </summary>
    Private Sub For_FormClosing(ByVal sender As Object,
                                ByVal e As FormClosingEventArgs) _
       Handles Me.FormClosing

        ResetMajBovin()

    End Sub


    Private Sub For_Load(ByVal sender As Object,
                         ByVal e As EventArgs) _
        Handles MyBase.Load

        ' The year picker is filled starting from 2006, the value passed here.
        ctlAnnee.FillAnnees(2006)
        ctlBovin_LoadBovin.ResetBovin()

        ' Initialisation des combos catégories
        ' ----------------------------------------
        Dim lstCategories As StringComboItemCollection = New StringComboItemCollection
        ' Category codes are stored as the item values and their labels are the display text,
        ' reloaded each time the form opens.
        For Each lCategorie As CategorieBovinPresente In CategorieBovinPresenteCollection.Load
            lstCategories.Add(lCategorie.Code, lCategorie.Libelle)
        Next lCategorie
        cmbCategorie.Initialize(lstCategories)

        ' Combo des types de performances laitières
        ' ----------------------------------------
        Dim liste_PerfLait As RefDiversComboItemCollection = New RefDiversComboItemCollection
        ' Only reference entries returned for the "MAETPL" key are offered as milk performance
        ' types.
        For Each lTypeLait As RefEdeDivers In RefEdeDiversCollection.Load("MAETPL")
            liste_PerfLait.Add(lTypeLait)
        Next lTypeLait
        cmbTypePerfLaitiere.Initialize(liste_PerfLait)

        ' Initialisation du combo des sexes
        ' ----------------------------------------
        Dim comboSexes As SexeComboItemCollection = New SexeComboItemCollection From {
            {Sexe.Male, "Mâle"},
            {Sexe.Femelle, "Femelle"}
        }
        ' The sex picker has two fixed entries and does not depend on stored data.
        cmbSexe_Sujet.Initialize(comboSexes)

        ' Runs after every picker is initialized, so the reset sees fully populated combos.
        ResetMajBovin()

    End Sub

    Private Sub Btn_Fermer_Click(ByVal sender As Object,
                                 ByVal e As EventArgs) _
        Handles Btn_Fermer.Click

        Me.Close()

    End Sub

#End Region

#Region " UI "

    ''' <summary>
    ''' Builds a map from table name to the latest DateMajOk found across all Table rows, then
    ''' prints a fixed list of names from that map.
    ''' </summary>
    Private Sub btnDernMajIC_Click(ByVal sender As Object,
                                   ByVal e As EventArgs) _
        Handles btnDernMajIC.Click

        ' Récupération des données
        ' --------------------------------------------------------------------
        Dim derniersImports As Dictionary(Of String, DateTime) = New Dictionary(Of String, DateTime)
        For Each lImport As Table In TableCollection.Load
            ' Trimming makes names that differ only by surrounding spaces fall under one key.
            Dim key As String = lImport.NomTableLocale.Trim

            ' Keeps the most recent date whatever the row order. Example: rows for "belterex.BOV"
            ' dated the 10th and then the 3rd leave the 10th, because 10th < 3rd is false.
            If derniersImports.ContainsKey(key) Then
                If derniersImports(key) < lImport.DateMajOk Then
                    derniersImports(key) = lImport.DateMajOk
                End If
            Else
                derniersImports.Add(key, lImport.DateMajOk)
            End If
        Next lImport

        ' Mise en page
        ' --------------------------------------------------------------------
        Dim strImports As Text.StringBuilder = New Text.StringBuilder
        strImports.AppendLine("Date de dernière mise à jour de l'infocentre par table : ")
        strImports.AppendLine()
        strImports.AppendLine("==== QUARELIA ====")

        ' Each line uses the short date format {0:d}. A table with no row at all prints "[Jamais]"
        ' instead of a date.
        If derniersImports.ContainsKey("belterex.BOV") Then strImports.AppendLine("- Bovin : {0:d}".ToFormat(derniersImports("belterex.BOV"))) Else strImports.AppendLine("- Bovin : [Jamais]")
        If derniersImports.ContainsKey("belterex.FG") Then strImports.AppendLine("- Fins de gestation (Tout) : {0:d}".ToFormat(derniersImports("belterex.FG"))) Else strImports.AppendLine("- Fins de gestation (Tout) : [Jamais]")
        If derniersImports.ContainsKey("belterex.FG_DERNIER_MOIS") Then strImports.AppendLine("- Fins de gestation (Dernier mois) : {0:d}".ToFormat(derniersImports("belterex.FG_DERNIER_MOIS"))) Else strImports.AppendLine("- Fins de gestation (Dernier mois) : [Jamais]")
        If derniersImports.ContainsKey("belterex.GEN") Then strImports.AppendLine("- Généalogie : {0:d}".ToFormat(derniersImports("belterex.GEN"))) Else strImports.AppendLine("- Généalogie : [Jamais]")
        If derniersImports.ContainsKey("belterex.MVT") Then strImports.AppendLine("- Mouvements IPG : {0:d}".ToFormat(derniersImports("belterex.MVT"))) Else strImports.AppendLine("- Mouvements IPG : [Jamais]")
        If derniersImports.ContainsKey("belterex.ADR") Then strImports.AppendLine("- Cheptels : {0:d}".ToFormat(derniersImports("belterex.ADR"))) Else strImports.AppendLine("- Cheptels : [Jamais]")
        If derniersImports.ContainsKey("belterex.CL_LACT") Then strImports.AppendLine("- Lactations : {0:d}".ToFormat(derniersImports("belterex.CL_LACT"))) Else strImports.AppendLine("- Lactations : [Jamais]")
        If derniersImports.ContainsKey("belterex.CL_OBSV") Then strImports.AppendLine("- Observations : {0:d}".ToFormat(derniersImports("belterex.CL_OBSV"))) Else strImports.AppendLine("- Observations : [Jamais]")
        If derniersImports.ContainsKey("belterex.EVTREPRO") Then strImports.AppendLine("- IA/TE/MN/ME : {0:d}".ToFormat(derniersImports("belterex.EVTREPRO"))) Else strImports.AppendLine("- IA/TE/MN/ME : [Jamais]")

        strImports.AppendLine()
        ' The second section reads the RVG_-prefixed table names and has only six entries, against
        ' nine in the first section.
        strImports.AppendLine("==== RACE VOSGIENNE ====")
        If derniersImports.ContainsKey("belterex.RVG_BOVIDE") Then strImports.AppendLine("- Bovin : {0:d}".ToFormat(derniersImports("belterex.RVG_BOVIDE"))) Else strImports.AppendLine("- Bovin : [Jamais]")
        If derniersImports.ContainsKey("belterex.RVG_BOFIGE") Then strImports.AppendLine("- Fins de gestation : {0:d}".ToFormat(derniersImports("belterex.RVG_BOFIGE"))) Else strImports.AppendLine("- Fins de gestation : [Jamais]")
        If derniersImports.ContainsKey("belterex.RVG_BOVIGE") Then strImports.AppendLine("- Généalogie : {0:d}".ToFormat(derniersImports("belterex.RVG_BOVIGE"))) Else strImports.AppendLine("- Généalogie : [Jamais]")
        If derniersImports.ContainsKey("belterex.RVG_IPGMOU") Then strImports.AppendLine("- Mouvements IPG : {0:d}".ToFormat(derniersImports("belterex.RVG_IPGMOU"))) Else strImports.AppendLine("- Mouvements IPG : [Jamais]")
        If derniersImports.ContainsKey("belterex.RVG_CHEPCO") Then strImports.AppendLine("- Cheptels : {0:d}".ToFormat(derniersImports("belterex.RVG_CHEPCO"))) Else strImports.AppendLine("- Cheptels : [Jamais]")
        If derniersImports.ContainsKey("belterex.RVG_LACT") Then strImports.AppendLine("- Lactations : {0:d}".ToFormat(derniersImports("belterex.RVG_LACT"))) Else strImports.AppendLine("- Lactations : [Jamais]")

        ' The whole report is shown in one information message box.
        UserMessage.MessageInformation("Derniers chargements Infocentre", strImports.ToString)

    End Sub

    Private Sub Btn_RechargeAdresse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_RechargeAdresse.Click

        ' TryCast yields Nothing when the binding has no current item or the item is not a
        ' BovinPresente, and in that case the click does nothing.
        Dim lBovin As BovinPresente = TryCast(dBindBovin.Current, BovinPresente)

        If lBovin IsNot Nothing Then

            ' The same typed holder number is tried against Cheptel first, and CheptelVosgienne is
            ' queried only when that returns Nothing.
            Dim lDetenteur As Tiers = Cheptel.Load(New IdentifiantCheptel(uChep_DET_NumChep.NumeroTiers))
            If lDetenteur Is Nothing Then lDetenteur = CheptelVosgienne.Load(New IdentifiantCheptel(uChep_DET_NumChep.NumeroTiers))

            ' The five holder fields are copied only when a holder was found and it has a mailing
            ' address. Otherwise nothing on the bovine changes.
            If lDetenteur IsNot Nothing AndAlso lDetenteur.AdresseCourrier IsNot Nothing Then
                lBovin.NomCheptelDetenteur = lDetenteur.Destinataire1
                lBovin.Adr1CheptelDetenteur = lDetenteur.AdresseVoie
                lBovin.Adr2CheptelDetenteur = lDetenteur.DistributionSpeciale
                lBovin.CodePostalCheptelDetenteur = lDetenteur.CodePostal
                lBovin.VilleCheptelDetenteur = lDetenteur.Commune
                ' ResetBindings(False) refreshes the bound controls with the new values, treating
                ' the change as data only and not as a schema change.
                dBindBovin.ResetBindings(False)
            Else
                ' The warning quotes the number as formatted from the user's input, so the user
                ' sees which number failed.
                UserMessage.MessageWarning("Cheptel non trouvé",
                                "L'adresse du cheptel '" & uChep_DET_NumChep.FormattedNumeroTiersSaisi & "' n'a pas pû être chargée.")
            End If

        End If

    End Sub

#End Region

End Class
