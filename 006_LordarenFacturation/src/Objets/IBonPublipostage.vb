' Declares a mail-merge voucher driven by invoices. Each LoadPublipostage member takes a Facture
' for one kind of letter, and AjouterElement also takes a Facture. The two Print overloads differ
' only by a printer-choice argument, and Reedition works from an edition history view.
Imports GallaTor.Objets.Editions
Imports GallaTor.UI.Core

Namespace Objets
    ''' <summary>
    ''' Bon de publipostage
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IBonPublipostage

        ReadOnly Property Publipostage() As IBasePublipostage

        ReadOnly Property UniqueId() As String

        ReadOnly Property OrganismeUniqueId() As String

        Sub LoadPublipostageAvisPrelevement(fact As Facture)

        Sub LoadPublipostageRenvoiCheque(fact As Facture)

        Sub LoadPublipostageRecu(fact As Facture)

        Sub LoadPublipostageDetailTitre(fact As Facture)

        Sub LoadPublipostageLettreAbandonCvo(fact As Facture)

        Sub ResetPublipostage()

        Sub AjouterElement(fact As Facture)

        Sub Print()

        Sub Print(ePrinter As ChoosePrinterEventArgs)

        Sub Reedition(edit As BaseEditHistoView)

    End Interface
End Namespace
