Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions

Imports Lordaren.Facturation.Objets

Namespace Editions.Documents.Quarelia
    ''' <summary>
    ''' Cheque or transfer payment terms notice sent with the 2010 contribution call, beside the
    ''' direct-debit terms notice.
    ''' </summary>
    Friend NotInheritable Class Doc_Cotis_ModaliteChequeVirement
        Inherits BaseDocCotisHorsPrelevement

        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires, "Modalités de paiement - Chèque ou virement", "\Cotisation\2010\COTIS_DALROLOR_Modalités Chèque Virement - Cotisation 2010.doc")
        End Sub

        Protected Overrides Sub Write(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            ' The template shows the payment deadline in two places.
            Dim dateLimite As String = e.DataEntity.Facture.DateLimitePaiement.ToShortDateString
            e.Document.FormFieldSetValue("DtLimite1", dateLimite)
            e.Document.FormFieldSetValue("DtLimite2", dateLimite)
        End Sub

    End Class
End Namespace
