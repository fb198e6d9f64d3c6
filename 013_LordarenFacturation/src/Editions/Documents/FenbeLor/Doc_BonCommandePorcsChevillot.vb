' Fills a Word order-form template for pig marking supplies from an order (Commande) for one year.
' The year given to the constructor is checked for null and then decides two things: which
' template OnLoadingDocuments loads, and which routine OnDocumentBeginWriteData runs to fill that
' template. Year 2013 has its own template and field list. Every other year uses the generic
' template and the larger field list in Write2014. Both routines take the owner's address and
' marking indicator from the order's herd (Cheptel) and write one quantity per known article code.
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports GallaTor.Objets.References

Namespace Editions.Documents.FenbeLor
    Friend NotInheritable Class Doc_BonCommandePorcsChevillot
        Inherits Lordaren.Core.Editions.LordarenWordDocument(Of Commande)
        Private ReadOnly _Annee As Annee

        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee)
            MyBase.New(nombreExemplaires)
            ' The null check comes after MyBase.New because Visual Basic requires the base
            ' constructor call to be the first statement.
            If annee Is Nothing Then Throw New System.ArgumentNullException("annee")
            Me._Annee = annee
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Porcs - Bon de commande fabricant - Chevillot - Année {0}".ToFormatInvariant(Me._Annee)
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New System.ArgumentNullException("e")
            MyBase.OnLoadingDocuments(e)
            ' Only 2013 maps to the dated template. Any other year, earlier or later, gets the
            ' undated template whose fields Write2014 fills.
            If (Me._Annee = 2013) Then
                e.ModeleFileName = MyBase.ModeleDirectory & "\Porcins\RALLADOR - Bon de commande Porcins - Chevillot - 2013.doc"
            Else
                e.ModeleFileName = MyBase.ModeleDirectory & "\Porcins\RALLADOR - Bon de commande Porcins - Chevillot.doc"
            End If
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Commande, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            If (Me._Annee = 2013) Then
                Write2013(e)
                ' Handled is set after the form fields have been filled, on both branches.
                e.Handled = True
            Else
                Write2014(e)
                e.Handled = True
            End If
        End Sub

        Private Shared Sub Write2013(ByVal e As DocumentWriteDataEventArgs(Of Commande, WordDocument))
            Dim c As Commande = e.DataEntity
            Dim o As WordDocument = e.Document

            ' A historical re-edition prints the date stored with that edition, so a reprint keeps
            ' its original date. Any other mode prints today's date in the current culture's short
            ' format.
            If e.ModeEdition = ModeEditionDocument.Historique Then
                o.FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
            Else
                o.FormFieldSetValue("DtEdition", Date.Now.ToShortDateString)
            End If

            ' The order's third party must be a Cheptel with at least one active entity of kind
            ' "P". If not, InvalidOperationException is thrown, naming the order number or the
            ' herd number.
            Dim leCheptel As Cheptel = TryCast(c.Tiers, Cheptel)
            If leCheptel Is Nothing Then
                Throw New InvalidOperationException("Aucun cheptel n'a été trouvé pour la commande {0}.".ToFormatInvariant(c.LibelleNumeroCommande))
            ElseIf leCheptel.GetEntitesActives("P").Count = 0 Then
                Throw New InvalidOperationException("Aucun site porcin actif n'a été trouvé pour le cheptel {0}.".ToFormatInvariant(leCheptel.FormattedNumeroTiers))
            End If

            ' Only the first active entity is used. The null check below catches a list whose
            ' first item is Nothing, which the Count test above does not.
            Dim et As EntiteTracabilite = leCheptel.GetEntitesActives("P")(0)
            If et Is Nothing Then
                Throw New InvalidOperationException("Aucun site porcin actif n'a été trouvé pour le cheptel {0}.".ToFormatInvariant(leCheptel.FormattedNumeroTiers))
            End If
            ' The marking indicator joins country and number with a space. For example, "FR" and
            ' "12345" give "FR 12345".
            Dim s As String = et.PaysEntite & " " & et.NumEntite

            o.FormFieldSetValue("NumCommande", c.LibelleNumeroCommandeComplet)
            o.FormFieldSetValue("Cheptel", leCheptel.FormattedNumeroTiers)

            Dim ad As IAdresse = leCheptel.AdresseCourrier
            o.FormFieldSetValue("NomEleveur", ad.Destinataire1)
            o.FormFieldSetValue("Adresse", ad.AdresseSeuleFormatted.ToPrintString)
            o.FormFieldSetValue("CPVille", ad.CodePostalCommune)

            ' The same indicator is copied into four separate form fields of the template.
            o.FormFieldSetValue("IndMarquage", s)
            o.FormFieldSetValue("IndMarquage2", s)
            o.FormFieldSetValue("IndMarquage3", s)
            o.FormFieldSetValue("IndMarquage4", s)

            ' Every article field is blanked first. Codes that are not on the order then print
            ' empty instead of keeping whatever the template holds.
            o.FormFieldSetValue("BOUCLE_100", "")
            o.FormFieldSetValue("BOUCLC_100", "")
            o.FormFieldSetValue("PINCE_TAGG", "")
            o.FormFieldSetValue("MART_TATOU", "")
            o.FormFieldSetValue("BOITE_ENCR", "")
            o.FormFieldSetValue("ENCRE_50CL", "")
            o.FormFieldSetValue("ENCRE_1L", "")

            ' Only articles whose reference code matches one of the seven fields are written;
            ' other articles are ignored. If two articles share a code, the later one overwrites
            ' the earlier. Quantities use invariant N0 formatting, so 1500 prints as "1,500".
            For Each a As CdeArticle In c.Articles
                Dim ta As TarifArticle = a.TarifArticle
                If ta.CodeReference = "BOUCLE_100" _
                    Or ta.CodeReference = "BOUCLC_100" _
                        Or ta.CodeReference = "PINCE_TAGG" _
                            Or ta.CodeReference = "MART_TATOU" _
                                Or ta.CodeReference = "BOITE_ENCR" _
                                    Or ta.CodeReference = "ENCRE_50CL" _
                                        Or ta.CodeReference = "ENCRE_1L" _
                                            Then
                    e.Document.FormFieldSetValue(ta.CodeReference, "{0:N0}".ToFormatInvariant(a.NombreElement))
                End If
                ta = Nothing
            Next

            o = Nothing
        End Sub

        ''' <summary>
        ''' Follows the same steps as Write2013, but also fills a phone field and handles four more
        ''' article codes. Here one HashSet drives both the blanking and the filter, so the two
        ''' lists cannot drift apart.
        ''' </summary>
        Private Shared Sub Write2014(ByVal e As DocumentWriteDataEventArgs(Of Commande, WordDocument))
            Dim c As Commande = e.DataEntity
            Dim o As WordDocument = e.Document

            If e.ModeEdition = ModeEditionDocument.Historique Then
                o.FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
            Else
                o.FormFieldSetValue("DtEdition", Date.Now.ToShortDateString)
            End If

            Dim leCheptel As Cheptel = TryCast(c.Tiers, Cheptel)
            If leCheptel Is Nothing Then
                Throw New InvalidOperationException("Aucun cheptel n'a été trouvé pour la commande {0}.".ToFormatInvariant(c.LibelleNumeroCommande))
            ElseIf leCheptel.GetEntitesActives("P").Count = 0 Then
                Throw New InvalidOperationException("Aucun site porcin actif n'a été trouvé pour le cheptel {0}.".ToFormatInvariant(leCheptel.FormattedNumeroTiers))
            End If

            Dim et As EntiteTracabilite = leCheptel.GetEntitesActives("P")(0)
            If et Is Nothing Then
                Throw New InvalidOperationException("Aucun site porcin actif n'a été trouvé pour le cheptel {0}.".ToFormatInvariant(leCheptel.FormattedNumeroTiers))
            End If
            Dim s As String = et.PaysEntite & " " & et.NumEntite

            o.FormFieldSetValue("NumCommande", c.LibelleNumeroCommandeComplet)
            o.FormFieldSetValue("Cheptel", leCheptel.FormattedNumeroTiers)

            Dim ad As IAdresse = leCheptel.AdresseCourrier
            o.FormFieldSetValue("NomEleveur", ad.Destinataire1)
            o.FormFieldSetValue("Adresse", ad.AdresseSeuleFormatted.ToPrintString)
            o.FormFieldSetValue("CPVille", ad.CodePostalCommune)
            o.FormFieldSetValue("Telephones", ad.TelephonesFormatted)

            o.FormFieldSetValue("IndMarquage", s)
            o.FormFieldSetValue("IndMarquage2", s)
            o.FormFieldSetValue("IndMarquage3", s)
            o.FormFieldSetValue("IndMarquage4", s)

            Dim hs As New HashSet(Of String)
            hs.Add("BOUCLE_100")
            hs.Add("BOUCLC_100")
            hs.Add("PINCE_TAGG")
            hs.Add("MART_TATOU")
            hs.Add("BOITE_ENCR")
            hs.Add("ENCRE_50CL")
            hs.Add("ENCRE_1L")
            hs.Add("MART_6X")
            hs.Add("BOUCLE_ROU")
            hs.Add("SPRAY")
            hs.Add("CRAYON")
            ' The enumeration order of the HashSet does not matter, because each field is set on
            ' its own.
            For Each s2 As String In hs
                o.FormFieldSetValue(s2, "")
            Next


            For Each a As CdeArticle In c.Articles
                Dim ta As TarifArticle = a.TarifArticle
                If hs.Contains(ta.CodeReference) Then
                    e.Document.FormFieldSetValue(ta.CodeReference, "{0:N0}".ToFormatInvariant(a.NombreElement))
                End If
                ta = Nothing
            Next

            o = Nothing
        End Sub

        ''' <summary>
        ''' The reset is marked handled right after the base call, without clearing any field this
        ''' class wrote.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Commande, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub

    End Class
End Namespace
