' Prints a payment-terms page for direct debit from a Cotisation, but only for cotisations that
' pass every filter. The base class loads the template named in OnLoadingDocuments.
' OnDocumentBeginWriteData then runs Write, which applies its filters in order and cancels at the
' first one that fails. Only a cotisation that passes them all gets the payment deadline written
' into two form fields. Reset writes nothing back and only marks the event handled.
Option Strict On
Option Explicit On 

Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions

Imports Lordaren.Facturation.Objets
Imports Lordaren.Core.Editions

Namespace Editions.Documents.Quarelia
    Friend NotInheritable Class Doc_Cotis_ModalitePrelevementAuto
        Inherits LordarenWordDocument(Of Cotisation)

#Region " Constructeurs "
        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub
#End Region

#Region " OnLoadingDocuments "
        Public Overrides ReadOnly Property Description As String
            Get
                Return "Modalités de paiement - Prélèvement automatique"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' The template path is fixed relative to ModeleDirectory, so the file must exist under
            ' exactly this name.
            e.ModeleFileName = String.Concat(ModeleDirectory, "\Cotisation\2010\COTIS_DALROLOR_Modalités Prélèvement Auto - Cotisation 2010.doc")
        End Sub
#End Region

#Region " OnDocumentBeginWriteData "
        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            ' Write may set Cancel, but Handled is set afterwards either way.
            Write(e)
            e.Handled = True
        End Sub

        Private Shared Sub Write(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            Dim cotis = e.DataEntity
            Dim fact = cotis.Facture
            ' The type check uses the invoice's tiers; any tiers type other than Cheptel cancels
            ' the document.
            If fact.Tiers.NumeroTiers.TypeTiers <> InterServices.Objets.TypeTiersEnum.Cheptel Then
                ' Ce document n'est pas adapté pour la facture refacturée à une OP.
                e.Cancel = True
                Return
            End If

            ' A TypeFacture of "P" cancels before the species code is even looked at.
            If cotis.TypeFacture = "P" Then
                ' On ne peut pas intégrer un document recouvrement "Mandat Banque" dans un mode de paiement PAR TIERS.
                ' On part du principe que ce type de facture ne peut être créée qu'avec le moyen de paiement PAR TIERS
                e.Cancel = True
                Return

            Else
                Select Case cotis.TypeCotisation.CodeEspece
                    Case "BO"
                        ' For "BO" the lower bound is strict: a TTC net of 99.99 cancels and
                        ' 100.00 prints.
                        If fact.Net.Ttc < 100 Then
                            e.Cancel = True
                            Return
                        End If
                    Case "OC"
                        ' For "OC" the bound is inclusive: 100 reproducers cancels and 101 prints.
                        If cotis.TotalReproducteurs <= 100 Then
                            e.Cancel = True
                            Return
                        End If
                    ' Every other species code gets no document.
                    Case Else
                        e.Cancel = True
                        Return
                End Select
            End If
            ' --------------------------------------------------------------------------------
            ' On ne permet pas d'imprimer ce document pour une facture de cotisation 
            ' si le tiers est déjà adhérent actif pour le même organisme.
            ' --------------------------------------------------------------------------------
            Dim listeAdh = AdhesionPrelAutoCollection.Load(cotis.Tiers)
            ' A Nothing or empty list means there is no existing adhesion, so writing continues.
            If listeAdh IsNot Nothing AndAlso listeAdh.Count > 0 Then
                For Each adh In listeAdh
                    ' Only an adhesion that is both active and for the cotisation's CodeOrganisme
                    ' blocks printing. Inactive adhesions and those for other organismes are
                    ' ignored.
                    If adh.EstActif And adh.CodeOrganisme = cotis.CodeOrganisme Then
                        e.Cancel = True
                        Exit Sub
                    End If
                Next
            End If
            ' --------------------------------------------------------------------------------

            With e.Document
                ' Both fields get the same deadline, and ToShortDateString follows the current
                ' culture's date pattern.
                .FormFieldSetValue("DtLimite1", fact.DateLimitePaiement.ToShortDateString)
                .FormFieldSetValue("DtLimite2", fact.DateLimitePaiement.ToShortDateString)
            End With
        End Sub
#End Region

#Region " OnDocumentResetWrittenData "
        ''' <summary>
        ''' Only form fields were written, so reset has nothing to clear and just marks the event
        ''' handled.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub
#End Region

    End Class
End Namespace
