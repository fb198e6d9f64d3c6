Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions

Imports Lordaren.Facturation.Objets

Namespace Editions.Documents.Quarelia
    ''' <summary>
    ''' The bank authorisation form of Doc_DemandeAutorisationPrelevementAuto_Tiers, sent with the
    ''' 2010 contribution call beside the direct-debit enrolment form and filled from the invoice's
    ''' herd.
    ''' </summary>
    Friend NotInheritable Class Doc_Cotis_DemandeAutorisationPrelevementAuto
        Inherits BaseDocCotisHorsPrelevement

        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires, "Demande et autorisation de prélèvement automatique (CRA Elevage) pour la banque",
                       "\Facturation\DALROLOR - Demande et autorisation de prélèvement automatique.doc")
        End Sub

        Protected Overrides Sub Write(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            Dim tiersDoc = e.DataEntity.Facture.Tiers
            e.Document.FormFieldSetValue("NumDetenteur", "FR " & tiersDoc.NumeroTiers.NumeroDetenteur)
            e.Document.FormFieldSetValue("Cheptel3", tiersDoc.FormattedNumeroTiers)
        End Sub

    End Class
End Namespace
