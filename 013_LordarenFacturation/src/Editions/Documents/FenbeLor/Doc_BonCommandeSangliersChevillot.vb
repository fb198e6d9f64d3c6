' Fills a Word order-form template for wild boar marking supplies from an order (Commande). The
' template is the same whatever the year. The year given to the constructor only appears in
' Description, as its four-digit notation. Loading picks the fixed template, and writing always
' goes through Write2014. Write2014 needs the order's herd to have an active entity of kind "P",
' and fills three marking fields and the wild-boar article codes.
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports GallaTor.Objets.References

Namespace Editions.Documents.FenbeLor
    Friend NotInheritable Class Doc_BonCommandeSangliersChevillot
        Inherits Lordaren.Core.Editions.LordarenWordDocument(Of Commande)
        Private ReadOnly _Annee As Annee

        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee)
            MyBase.New(nombreExemplaires)
            ' The null check comes after MyBase.New because Visual Basic requires the base
            ' constructor call first. The year is never null after construction.
            If annee Is Nothing Then Throw New System.ArgumentNullException("annee")
            Me._Annee = annee
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Sangliers - Bon de commande fabricant - Chevillot - Année {0}".ToFormatInvariant(Me._Annee.Notation4Chiffres)
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New System.ArgumentNullException("e")
            MyBase.OnLoadingDocuments(e)
            ' A single template path is used, found under the same Porcins folder as the pig
            ' forms, whatever the year.
            e.ModeleFileName = MyBase.ModeleDirectory & "\Porcins\RALLADOR - Bon de commande Sangliers - Chevillot.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Commande, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            Write2014(e)
            e.Handled = True
        End Sub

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

            ' Only the first active entity is used. The null check catches a list whose first item
            ' is Nothing.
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

            ' This template has three marking fields, not the four of the pig form.
            o.FormFieldSetValue("IndMarquage", s)
            o.FormFieldSetValue("IndMarquage2", s)
            o.FormFieldSetValue("IndMarquage3", s)

            ' The set holds the codes this template has fields for, and it both blanks those
            ' fields and filters the articles. A code missing from the set is neither cleared nor
            ' written.
            Dim hs As New HashSet(Of String)
            hs.Add("SAN_BOUC_A")
            hs.Add("SAN_BOUC_B")
            hs.Add("PINCE_TAGG")
            hs.Add("MART_6X")
            hs.Add("BOUCLE_ROU")
            hs.Add("SPRAY")
            hs.Add("CRAYON")
            For Each s2 As String In hs
                o.FormFieldSetValue(s2, "")
            Next

            ' Articles with other codes are skipped. A repeated code overwrites the earlier
            ' quantity. Invariant N0 formatting turns 1500 into "1,500".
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
        ''' The reset is marked handled without clearing any field written above.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Commande, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub

    End Class
End Namespace
