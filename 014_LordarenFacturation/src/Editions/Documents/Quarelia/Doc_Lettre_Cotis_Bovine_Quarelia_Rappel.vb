' Produces Word reminder letters for bovine cotisations: it picks a template from the year and
' model number, then fills its form fields from the cotisation, its invoice and the invoice's
' edition history. The constructor stores the year and the model. The framework then calls
' OnLoadingDocuments to choose the template file and OnDocumentBeginWriteData for each cotisation,
' which hands off to a year-specific writer. Each writer takes the reminder rank and send date
' either from the history entry being replayed or as the next rank dated now. It then lists the
' earlier sends in rank order and computes the payment deadline. Only 2009 to 2013 get a template
' and a writer; any other year loads nothing and writes nothing.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop
Imports Lordaren.Belterex.Core
Imports Lordaren.Core
Imports Lordaren.Core.Editions
Imports Lordaren.Elevage.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions
Imports System.ComponentModel
Imports System.Text
Imports System.Linq

Namespace Editions.Documents.Quarelia

  ''' <summary>
  ''' Représente un document pour l'édition de lettre de rappel de cotisation bovine.
  ''' </summary>
  Friend NotInheritable Class Doc_Lettre_Cotis_Bovine_Quarelia_Rappel
    Inherits LordarenWordDocument(Of Objets.Cotisation)

    ''' <summary>
    ''' Year that every member branches on to pick the title, the template file and the writer.
    ''' </summary>
    Private ReadOnly _Annee As Annee
    ''' <summary>
    ''' Only read for 2009, where it selects template 67 or 68 and, in Write2009, which department's
    ''' cotisations are written.
    ''' </summary>
    Private ReadOnly _NumModele As NumeroModeleDocument

    Public Sub New(ByVal nombreExemplaires As Int32, ByVal annee As Annee, ByVal numModele As NumeroModeleDocument)

      MyBase.New(nombreExemplaires)

      ' The year is mandatory because every override compares it; the model number is stored
      ' unchecked.
      If (annee Is Nothing) Then Throw New ArgumentNullException("annee")

      _Annee = annee
      _NumModele = numModele

    End Sub

    ''' <summary>
    ''' For 2009 the title carries the template number (N1 gives prefix 67, N2 gives 68); 2010 to
    ''' 2013 share an unnumbered title; any other year or 2009 model returns error text instead of
    ''' throwing.
    ''' </summary>
    Public Overrides ReadOnly Property Description() As String
      Get
        If (_Annee = 2009) Then
          If (_NumModele = NumeroModeleDocument.N1) Then
            Return "67 - Lettre - Rappel Cotisation Bovine - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
          ElseIf (_NumModele = NumeroModeleDocument.N2) Then
            Return "68 - Lettre - Rappel Cotisation Bovine - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
          Else
            Return "!! ERROR !!"
          End If
        ElseIf (_Annee >= 2010 And _Annee <= 2013) Then
          Return "Lettre - Rappel Cotisation Bovine - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
        Else
          Return "!! ERROR !!"
        End If
      End Get
    End Property

    Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
      MyBase.OnLoadingDocuments(e)

      If (e Is Nothing) Then Throw New ArgumentNullException("e")

      ' Each year maps to its own subfolder and file under ModeleDirectory; 2009 with a model
      ' other than N1 or N2, or a year outside 2009 to 2013, leaves ModeleFileName untouched.
      If (_Annee = 2009) Then
        If (_NumModele = NumeroModeleDocument.N1) Then
          e.ModeleFileName = ModeleDirectory & "\Cotisation\2009\COTIS_DALROLOR_67_Courrier 2009 RAPPEL.doc"

        ElseIf (_NumModele = NumeroModeleDocument.N2) Then
          e.ModeleFileName = ModeleDirectory & "\Cotisation\2009\COTIS_DALROLOR_68_Courrier 2009 RAPPEL.doc"
        End If

      ElseIf (_Annee = 2010) Then
        e.ModeleFileName = ModeleDirectory & "\Cotisation\2010\COTIS_DALROLOR_Courrier 2010 RAPPEL.doc"
      ElseIf (_Annee = 2011) Then
        e.ModeleFileName = ModeleDirectory & "\Cotisation\2011\COTIS_DALROLOR_Courrier 2011 RAPPEL.doc"
      ElseIf (_Annee = 2012) Then
        e.ModeleFileName = ModeleDirectory & "\Cotisation\2012\COTIS_DALROLOR_Courrier 2012 RAPPEL.doc"
      ElseIf (_Annee = 2013) Then
        e.ModeleFileName = ModeleDirectory & "\Cotisation\2013\COTIS_DALROLOR_Courrier 2013 RAPPEL.doc"
      End If

    End Sub

    Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
      MyBase.OnDocumentBeginWriteData(e)

      If (e Is Nothing) Then Throw New ArgumentNullException("e")

      ' In the set-up-by-deleting-documents mode nothing is filled: the entity is cancelled and
      ' marked handled before any writer runs.
      If (e.ModeEdition = ModeEditionDocument.MiseEnPlaceParSuppressionDocuments) Then
        e.Cancel = True
        e.Handled = True
        Return
      End If

      ' Handled is set after the writer returns even when Write2009 has cancelled the entity;
      ' outside 2009 to 2013 Handled keeps whatever the base set.
      If (_Annee = 2009) Then
        Me.Write2009(e)
        e.Handled = True

      ElseIf (_Annee = 2010) Then
        Write2010(e)
        e.Handled = True
      ElseIf (_Annee >= 2011 AndAlso _Annee <= 2013) Then
        Write2011_2013(e)
        e.Handled = True
      End If

    End Sub

    ''' <summary>
    ''' Fills the 2009 letter; it differs from Write2010 only by the department filter and a fixed
    ''' 30-day deadline.
    ''' </summary>
    Private Sub Write2009(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

      Dim cotisation As Cotisation = e.DataEntity
      Dim facture As Facture = cotisation.Facture
      ' When the tiers has no mailing address the tiers itself is used as the address, so
      ' DirectCast throws InvalidCastException if it does not implement IAdresse.
      Dim adrCourrier As IAdresse = If(cotisation.Tiers.AdresseCourrier, DirectCast(cotisation.Tiers, IAdresse))
      Dim numCheptel As String = facture.Tiers.FormattedNumeroTiers
      Dim rang As Byte
      Dim dtDernierEnvoi As DateTime

      ' The call's edition history is required because both the rank and the list of earlier sends
      ' come from it.
      If (facture.EditionAppelCotisation Is Nothing) Then
        Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(facture.IdFacture))
      End If

      ' In 2009 each cotisation is written by exactly one template: DalteRio tiers only with N1,
      ' every other department only with N2. Mismatches are cancelled, so a run for one model
      ' skips the other model's letters.
      If (cotisation.NumeroTiers.ToDepartement = Departement.DalteRio) Then
        If (_NumModele <> NumeroModeleDocument.N1) Then
          e.Cancel = True
          Return
        End If

      ElseIf (_NumModele <> NumeroModeleDocument.N2) Then
        e.Cancel = True
        Return

      End If

      ' Reprinting from history reuses the stored date and rank; otherwise the letter is dated now
      ' with a rank one above the last follow-up, e.g. last follow-up rank 1 gives rank 2.
      If (e.ModeEdition = ModeEditionDocument.RepriseParModificationHisto) Then
        dtDernierEnvoi = e.EditHistoView.DateHeureEdition
        rang = e.EditHistoView.Rang
      Else
        dtDernierEnvoi = DateTime.Now
        rang = facture.EditionAppelCotisation.DernierSuivi.Rang + 1
      End If

      With e.Document

        .FormFieldSetValue("Annee", facture.Annee.Notation4Chiffres)
        .FormFieldSetValue("Rang", "{0}".ToFormatInvariant(rang))
        ' French ordinal suffix: rank 1 prints as "1er", any other rank as for example "2ème".
        If (rang = 1) Then
          .FormFieldSetValue("Indice", "er")
        Else
          .FormFieldSetValue("Indice", "ème")
        End If
        .FormFieldSetValue("Cheptel", numCheptel)

        .FormFieldSetValue("NomEleveur", adrCourrier.Destinataire1)
        .FormFieldSetValue("Adresse", adrCourrier.AdresseSeuleFormatted.ToPrintString)
        .FormFieldSetValue("CPVille", adrCourrier.CodePostalCommune)
        .FormFieldSetValue("DtEdition", dtDernierEnvoi.ToShortDateString)
        .FormFieldSetValue("Annee1", facture.Annee.Notation4Chiffres)

        Dim listeOrdonnee As EditHistoSuiviFactCollection
        ' Sorting by Rang makes the sentence below follow send order whatever order the collection
        ' holds.
        listeOrdonnee = EditHistoSuiviFactCollection.NewInstance(facture.EditionAppelCotisation.Suivis.OrderBy(Function(suiv As EditHistoSuiviFact) suiv.Rang))

        Dim strListeEnvois As New StringBuilder

        ' Rank 0 contributes the initial call date, rank 1 appends " suivi d'un rappel le " and
        ' its date, higher ranks append " et le " and a date.
        For Each suivi As IEditHistoSuivi In listeOrdonnee
          If (suivi.Rang = 0) Then
            strListeEnvois.Append(suivi.DateHeureEdition.ToShortDateString)
          ElseIf (suivi.Rang = 1) Then
            strListeEnvois.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
          Else
            strListeEnvois.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
          End If
          ' Stops at the entry just before this letter's rank, so a reprint of rank 2 lists only
          ' ranks 0 and 1 even if later reminders exist; if no entry has rank−1, every entry is
          ' appended.
          If (suivi.Rang = rang - 1) Then
            Exit For
          End If
        Next

        .FormFieldSetValue("ListeEnvois", strListeEnvois.ToString)

        ' Both deadline fields get the same date, 30 days after the send date, whatever the rank.
        .FormFieldSetValue("DtLimite1", dtDernierEnvoi.AddDays(30).ToShortDateString)
        .FormFieldSetValue("SommeAPayer", facture.RestePayer.ToCurrencyString)

        .FormFieldSetValue("DtLimite2", dtDernierEnvoi.AddDays(30).ToShortDateString)

      End With

    End Sub

    ''' <summary>
    ''' Fills the 2010 letter for every department, with a deadline that depends on the rank.
    ''' </summary>
    Private Shared Sub Write2010(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

      Dim cotisation As Cotisation = e.DataEntity
      Dim facture As Facture = cotisation.Facture
      Dim adrCourrier As IAdresse = If(cotisation.Tiers.AdresseCourrier, DirectCast(cotisation.Tiers, IAdresse))
      Dim numCheptel As String = facture.Tiers.FormattedNumeroTiers
      Dim rang As Byte
      Dim dtDernierEnvoi As DateTime

      If (facture.EditionAppelCotisation Is Nothing) Then
        Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(facture.IdFacture))
      End If

      ' Same rank and date rule as in Write2009: the stored history values on reprint, otherwise
      ' now and last follow-up rank plus one.
      If (e.ModeEdition = ModeEditionDocument.RepriseParModificationHisto) Then
        dtDernierEnvoi = e.EditHistoView.DateHeureEdition
        rang = e.EditHistoView.Rang
      Else
        dtDernierEnvoi = DateTime.Now
        rang = facture.EditionAppelCotisation.DernierSuivi.Rang + 1
      End If

      With e.Document

        .FormFieldSetValue("Annee", facture.Annee.Notation4Chiffres)
        .FormFieldSetValue("Rang", "{0}".ToFormatInvariant(rang))
        If (rang = 1) Then
          .FormFieldSetValue("Indice", "er")
        Else
          .FormFieldSetValue("Indice", "ème")
        End If
        .FormFieldSetValue("Cheptel", numCheptel)

        .FormFieldSetValue("NomEleveur", adrCourrier.Destinataire1)
        .FormFieldSetValue("Adresse", adrCourrier.AdresseSeuleFormatted.ToPrintString)
        .FormFieldSetValue("CPVille", adrCourrier.CodePostalCommune)
        .FormFieldSetValue("DtEdition", dtDernierEnvoi.ToShortDateString)
        .FormFieldSetValue("Annee1", facture.Annee.Notation4Chiffres)

        Dim listeOrdonnee As EditHistoSuiviFactCollection
        listeOrdonnee = EditHistoSuiviFactCollection.NewInstance(facture.EditionAppelCotisation.Suivis.OrderBy(Function(suiv As EditHistoSuiviFact) suiv.Rang))

        Dim strListeEnvois As New StringBuilder

        ' Same sentence building and early stop at rank−1 as in Write2009.
        For Each suivi As IEditHistoSuivi In listeOrdonnee
          If (suivi.Rang = 0) Then
            strListeEnvois.Append(suivi.DateHeureEdition.ToShortDateString)
          ElseIf (suivi.Rang = 1) Then
            strListeEnvois.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
          Else
            strListeEnvois.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
          End If
          If (suivi.Rang = rang - 1) Then
            Exit For
          End If
        Next

        .FormFieldSetValue("ListeEnvois", strListeEnvois.ToString)

        ' The number of days added comes from Cotisation.DonneDelaiPaiementRappel for this rank;
        ' DtLimite2 repeats the same computation, so both fields always match.
        .FormFieldSetValue("DtLimite1", dtDernierEnvoi.AddDays(Cotisation.DonneDelaiPaiementRappel(rang)).ToShortDateString)
        .FormFieldSetValue("SommeAPayer", facture.RestePayer.ToCurrencyString)

        .FormFieldSetValue("DtLimite2", dtDernierEnvoi.AddDays(Cotisation.DonneDelaiPaiementRappel(rang)).ToShortDateString)

      End With

    End Sub

    ''' <summary>
    ''' The body is the same as Write2010 and serves 2011 to 2013, so a change meant for every year
    ''' from 2010 on has to be made in both.
    ''' </summary>
    Private Shared Sub Write2011_2013(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

      Dim cotisation As Cotisation = e.DataEntity
      Dim facture As Facture = cotisation.Facture
      Dim adrCourrier As IAdresse = If(cotisation.Tiers.AdresseCourrier, DirectCast(cotisation.Tiers, IAdresse))
      Dim numCheptel As String = facture.Tiers.FormattedNumeroTiers
      Dim rang As Byte
      Dim dtDernierEnvoi As DateTime

      If (facture.EditionAppelCotisation Is Nothing) Then
        Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(facture.IdFacture))
      End If

      ' Reprints take the history entry's date and rank; new letters are dated now, one rank after
      ' the last follow-up.
      If (e.ModeEdition = ModeEditionDocument.RepriseParModificationHisto) Then
        dtDernierEnvoi = e.EditHistoView.DateHeureEdition
        rang = e.EditHistoView.Rang
      Else
        dtDernierEnvoi = DateTime.Now
        rang = facture.EditionAppelCotisation.DernierSuivi.Rang + 1
      End If

      With e.Document

        .FormFieldSetValue("Annee", facture.Annee.Notation4Chiffres)
        .FormFieldSetValue("Rang", "{0}".ToFormatInvariant(rang))
        If (rang = 1) Then
          .FormFieldSetValue("Indice", "er")
        Else
          .FormFieldSetValue("Indice", "ème")
        End If
        .FormFieldSetValue("Cheptel", numCheptel)

        .FormFieldSetValue("NomEleveur", adrCourrier.Destinataire1)
        .FormFieldSetValue("Adresse", adrCourrier.AdresseSeuleFormatted.ToPrintString)
        .FormFieldSetValue("CPVille", adrCourrier.CodePostalCommune)
        .FormFieldSetValue("DtEdition", dtDernierEnvoi.ToShortDateString)
        .FormFieldSetValue("Annee1", facture.Annee.Notation4Chiffres)

        Dim listeOrdonnee As EditHistoSuiviFactCollection
        listeOrdonnee = EditHistoSuiviFactCollection.NewInstance(facture.EditionAppelCotisation.Suivis.OrderBy(Function(suiv As EditHistoSuiviFact) suiv.Rang))

        Dim strListeEnvois As New StringBuilder

        For Each suivi As IEditHistoSuivi In listeOrdonnee
          If (suivi.Rang = 0) Then
            strListeEnvois.Append(suivi.DateHeureEdition.ToShortDateString)
          ElseIf (suivi.Rang = 1) Then
            strListeEnvois.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
          Else
            strListeEnvois.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
          End If
          ' Only sends ranked before this letter are listed, so the text never names the reminder
          ' being printed or later ones.
          If (suivi.Rang = rang - 1) Then
            Exit For
          End If
        Next

        .FormFieldSetValue("ListeEnvois", strListeEnvois.ToString)

        ' The deadline is the send date plus the rank-dependent delay, and DtLimite2 gets the same
        ' value.
        .FormFieldSetValue("DtLimite1", dtDernierEnvoi.AddDays(Cotisation.DonneDelaiPaiementRappel(rang)).ToShortDateString)
        .FormFieldSetValue("SommeAPayer", facture.RestePayer.ToCurrencyString)

        .FormFieldSetValue("DtLimite2", dtDernierEnvoi.AddDays(Cotisation.DonneDelaiPaiementRappel(rang)).ToShortDateString)

      End With

    End Sub

    ''' <summary>
    ''' Runs the base reset, then marks the reset handled without clearing any form field itself.
    ''' </summary>
    Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
      MyBase.OnDocumentResetWrittenData(e)
      e.Handled = True
    End Sub

  End Class

End Namespace
