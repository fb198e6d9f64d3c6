' Produces the Word letter that calls for a G.D.S cotisation for one year, filling a year-specific
' template from a `Cotisation` and its `Facture`. The constructor fixes the year and model number.
' `OnLoadingDocuments` then picks the template file from them, and `OnDocumentBeginWriteData`
' dispatches to the writer for 2007, 2008, 2009 or 2010. 2007, 2009 and 2010 fill Word form
' fields, while 2008 writes into bookmarks. Draft (`Brouillard`) editions are cancelled before any
' writer runs. For other years no template path is set here and no data is written by this class.
Imports GallaTor.Extensions
Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References

Imports Lordaren.Core
Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets

Namespace Editions.Documents.DalteRio

    ''' <summary>
    ''' Word edition for one cotisation per document, with year and model number fixed at
    ''' construction and read by every override below.
    ''' </summary>
    Friend NotInheritable Class Doc_Lettre_Cotis_GDS
        Inherits LordarenWordDocument(Of Cotisation)

        ''' <summary>
        ''' Compared directly with integer literals (2007 to 2010) to choose template, description
        ''' and writer; the constructor guarantees it is not Nothing.
        ''' </summary>
        Private ReadOnly _Annee As Annee
        ''' <summary>
        ''' Only read when the year is 2009, where it picks the template, the description suffix and
        ''' which members get a letter.
        ''' </summary>
        Private ReadOnly _NumModele As NumeroModeleDocument

        ''' <summary>
        ''' The number of copies goes to the base class; the model number is stored without
        ''' validation.
        ''' </summary>
        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee, ByVal numModele As NumeroModeleDocument)

            MyBase.New(nombreExemplaires)

            ' The base constructor has already run when this check throws on a missing year.
            If annee Is Nothing Then Throw New ArgumentNullException("annee")

            _Annee = annee
            _NumModele = numModele

        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                ' Only 2009 has two variants, so only 2009 gets a description distinguishing them.
                If _Annee = 2009 Then
                    If _NumModele = NumeroModeleDocument.Modele1 Then
                        Return "Lettre - Appel Cotisation G.D.S - Année {0} (Si non abonné Internet)".ToFormatInvariant(_Annee.Notation4Chiffres)
                    ElseIf _NumModele = NumeroModeleDocument.Modele2 Then
                        Return "Lettre - Appel Cotisation G.D.S - Année {0} (Si abonné Internet)".ToFormatInvariant(_Annee.Notation4Chiffres)
                    Else
                        ' Returned for 2009 when the model number is neither Modele1 nor Modele2.
                        Return "!! ERROR !!"
                    End If
                Else
                    ' Every year other than 2009 gets the plain title, including years with no
                    ' template or writer.
                    Return "Lettre - Appel Cotisation G.D.S - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
                End If
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)

            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' The base runs first so the template path assigned below replaces whatever it set;
            ' for years outside 2007 to 2010 the base value stays.
            MyBase.OnLoadingDocuments(e)

            If _Annee = 2007 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2007\" & "COTIS_GDS_Courrier 2007.doc"
            ElseIf _Annee = 2008 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2008\" & "COTIS_GDS_Courrier 2008.doc"
            ElseIf _Annee = 2009 Then
                ' In 2009 the Internet-subscriber variant uses its own template; a model number
                ' other than 1 or 2 leaves the path untouched.
                If _NumModele = NumeroModeleDocument.Modele1 Then
                    e.ModeleFileName = ModeleDirectory & "\Cotisation\2009\" & "COTIS_GDS_Courrier 2009.doc"
                ElseIf _NumModele = NumeroModeleDocument.Modele2 Then
                    e.ModeleFileName = ModeleDirectory & "\Cotisation\2009\" & "COTIS_GDS_Courrier 2009 INT.doc"
                End If
            ElseIf _Annee = 2010 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2010\" & "COTIS_GDS_Courrier 2010.doc"
            End If

        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            If e Is Nothing Then Throw New ArgumentNullException("e")

            MyBase.OnDocumentBeginWriteData(e)

            ' A draft edition is cancelled and marked handled before any year writer is called, so
            ' no field is filled in that mode.
            If e.ModeEdition = ModeEditionDocument.Brouillard Then
                e.Cancel = True
                e.Handled = True
                Exit Sub
            End If

            ' `Handled` is set only when a writer exists for the year; other years leave the event
            ' as the base left it.
            If _Annee = 2007 Then
                Write2007(e)
                e.Handled = True
            ElseIf _Annee = 2008 Then
                Write2008(e)
                e.Handled = True
            ElseIf _Annee = 2009 Then
                Write2009(e)
                e.Handled = True
            ElseIf _Annee = 2010 Then
                Write2010(e)
                e.Handled = True
            End If

        End Sub

        ''' <summary>
        ''' Fills the 2007 template's form fields from fixed unit prices and the invoice data.
        ''' </summary>
        Private Shared Sub Write2007(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            Dim cotis As Cotisation = e.DataEntity

            Dim fact = cotis.Facture
            Dim numeroCheptel = fact.Tiers.FormattedNumeroTiers
            ' Invoice reference is the order number passed through `ToNumberFixedString(4)`, then
            ' "-GDS" and the invoice year code; it is written twice, on the letter and on the
            ' second block.
            Dim numFact As String = fact.NumeroOrdre.ToNumberFixedString(4) & "-GDS" & fact.CodeAnnee

            With e.Document

                ' Cotisation G.D.S
                If cotis.AvecPartFdsea Then
                    ' With the F.D.S.E.A. part, the unit amount shown is 1,30 € (1,15 € plus 0,15
                    ' €) and the extra line is printed; these figures are literal text, not
                    ' computed.
                    .FormFieldSetValue("MontantCotFDSEA", "- Cotisation F.D.S.E.A.  par animal :   0,15 €")
                    .FormFieldSetValue("MontantUnit", "1,30 €")
                Else
                    ' Clearing the field removes the F.D.S.E.A. line when that part is absent.
                    .FormFieldSetValue("MontantCotFDSEA", "")
                    .FormFieldSetValue("MontantUnit", "1,15 €")
                End If

                '-------------------------------------------------------------------------------------------------------------------------------------------
                If e.ModeEdition = ModeEditionDocument.Modele2 Then
                    ' In Modele2 edition mode the date recorded in the edit history is printed
                    ' instead of today's date; the same rule is repeated in every writer.
                    .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
                Else
                    .FormFieldSetValue("DtEdition", Date.Now.ToShortDateString)
                End If
                '-------------------------------------------------------------------------------------------------------------------------------------------

                ' Année
                .FormFieldSetValue("Annee", fact.Annee.Notation4Chiffres)
                ' Année
                .FormFieldSetValue("Annee1", fact.Annee.Notation4Chiffres)
                ' Année
                .FormFieldSetValue("Annee2", fact.Annee.Notation4Chiffres)

                ' Date censée
                .FormFieldSetValue("DtClotureLivre", ((fact.Annee - 1).DonneJour(12, 31)).ToShortDateString)

                ' N° Cheptel
                .FormFieldSetValue("NumCheptel1", numeroCheptel)


                ' N° Facture
                .FormFieldSetValue("NumFact", numFact)

                ' Secteur
                If Not String.IsNullOrEmpty(fact.SecteurCL) Then
                    ' The sector label gets its prefix only when a sector exists; otherwise the
                    ' field is blanked.
                    .FormFieldSetValue("Secteur", "Sect. : " & fact.SecteurCL)
                Else
                    .FormFieldSetValue("Secteur", "")
                End If

                ' Nom éleveur
                .FormFieldSetValue("NomEleveur", fact.Destinataire1)

                ' Adresse
                .FormFieldSetValue("Adresse", fact.AdresseSeuleFormatted.ToPrintString)
                ' Code postal + Ville
                .FormFieldSetValue("CPVille", fact.CodePostalCommune)

                ' Nb. bovins
                .FormFieldSetValue("NbBovins", cotis.NombreBovins.ToNumberString(0))
                ' Montant
                .FormFieldSetValue("Montant", fact.Net.Ttc.ToCurrencyString(2))

                ' Date limite
                .FormFieldSetValue("DtLimite", fact.DateLimitePaiement.ToShortDateString)

                ' N° Cheptel
                .FormFieldSetValue("NumCheptel", numeroCheptel)

                ' N° Cheptel
                .FormFieldSetValue("NumCheptel2", numeroCheptel)
                ' Nom éleveur
                .FormFieldSetValue("NomEleveur2", fact.Destinataire1)
                ' N° Facture
                .FormFieldSetValue("NumFact2", numFact)
                ' Montant
                .FormFieldSetValue("Montant2", fact.Net.Ttc.ToCurrencyString(2))

            End With

        End Sub

        ''' <summary>
        ''' Fills the 2008 template through bookmarks and computes the unit amount from the optional
        ''' parts instead of printing fixed text.
        ''' </summary>
        Private Shared Sub Write2008(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            Dim cotis As Cotisation = e.DataEntity

            Dim fact = cotis.Facture
            Dim numeroCheptel = fact.Tiers.FormattedNumeroTiers
            Dim numFact As String = "{0}-GDS{1}".ToFormatInvariant(fact.NumeroOrdre.ToNumberFixedString(4), fact.CodeAnnee)

            ' Starts from the base rate and adds the optional parts. Examples: F.D.S.E.A. only
            ' gives 1.30, solidarity fund only gives 1.65, both give 1.80, neither stays at 1.15
            ' with no extra lines.
            Dim tarifUnit As Decimal = 1.15D
            Dim montantCotVariables As String = ""

            With e.Document

                ' Cotisation G.D.S
                If Not cotis.AvecPartCaisseSolidarite And cotis.AvecPartFdsea Then
                    ' The four flag combinations are mutually exclusive branches; the case with
                    ' neither part falls through with no change.
                    tarifUnit += 0.15D
                    montantCotVariables &= ("- Cotisation F.D.S.E.A." & vbTab & ":" & vbTab & "0,15 €").ToFormatInvariant()
                ElseIf cotis.AvecPartCaisseSolidarite And Not cotis.AvecPartFdsea Then
                    tarifUnit += 0.5D
                    montantCotVariables &= ("- Caisse solidarité sanitaire" & vbTab & ":" & vbTab & "0,50 €").ToFormatInvariant()
                ElseIf cotis.AvecPartCaisseSolidarite And cotis.AvecPartFdsea Then
                    ' Both parts add 0.65, the sum of the two single increments, and both
                    ' description lines are printed.
                    tarifUnit += 0.65D
                    montantCotVariables &= ("- Cotisation F.D.S.E.A." & vbTab & ":" & vbTab & "0,15 €").ToFormatInvariant()
                    ' The line break keeps the two description lines in the one form field.
                    montantCotVariables &= Environment.NewLine
                    montantCotVariables &= ("- Caisse solidarité sanitaire" & vbTab & ":" & vbTab & "0,50 €").ToFormatInvariant()
                End If

                ' The trailing space means the value written is not empty; with neither part it is
                ' a single space.
                .FormFieldSetValue("MontantCotVariable", montantCotVariables & " ")

                '-------------------------------------------------------------------------------------------------------------------------------------------
                If e.ModeEdition = ModeEditionDocument.Modele2 Then
                    ' Same date rule as the other years, written into a bookmark because this
                    ' template uses bookmarks.
                    .BookmarkSetTexte("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
                Else
                    .BookmarkSetTexte("DtEdition", Date.Now.ToShortDateString)
                End If
                '-------------------------------------------------------------------------------------------------------------------------------------------

                ' Année
                .BookmarkSetTexte("Annee", fact.Annee.Notation4Chiffres)
                ' Année
                .BookmarkSetTexte("Annee1", fact.Annee.Notation4Chiffres)
                ' Année
                .BookmarkSetTexte("Annee2", fact.Annee.Notation4Chiffres)

                ' Date censée
                .BookmarkSetTexte("DtClotureLivre", ((fact.Annee - 1).DonneJour(12, 31)).ToShortDateString)

                ' N° Cheptel
                .BookmarkSetTexte("NumCheptel1", numeroCheptel)


                ' N° Facture
                .BookmarkSetTexte("NumFact", numFact)

                ' Nom éleveur
                .BookmarkSetTexte("NomEleveur", fact.Destinataire1)

                ' Adresse
                .BookmarkSetTexte("Adresse", fact.AdresseSeuleFormatted.ToPrintString)
                ' Code postal + Ville
                .BookmarkSetTexte("CPVille", fact.CodePostalCommune)

                ' Nb. bovins
                .BookmarkSetTexte("NbBovins", cotis.NombreBovins.ToNumberString(0))

                ' Montant unit
                .BookmarkSetTexte("MontantUnit", tarifUnit.ToCurrencyString(2))
                ' Montant
                .BookmarkSetTexte("Montant", fact.Net.Ttc.ToCurrencyString(2))

                ' Date limite
                .BookmarkSetTexte("DtLimite", fact.DateLimitePaiement.ToShortDateString)

                ' N° Cheptel
                .BookmarkSetTexte("NumCheptel", numeroCheptel)

                ' N° Cheptel
                .BookmarkSetTexte("NumCheptel2", numeroCheptel)
                ' Nom éleveur
                .BookmarkSetTexte("NomEleveur2", fact.Destinataire1)
                ' N° Facture
                .BookmarkSetTexte("NumFact2", numFact)
                ' Montant
                .BookmarkSetTexte("Montant2", fact.Net.Ttc.ToCurrencyString(2))

            End With

        End Sub

        ''' <summary>
        ''' An instance method, unlike the other writers, because it reads `_NumModele` to decide
        ''' whether this member gets this variant of the letter.
        ''' </summary>
        Private Sub Write2009(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            Dim cotis As Cotisation = e.DataEntity

            Dim fact = cotis.Facture
            Dim numeroCheptel = fact.Tiers.FormattedNumeroTiers

            ' `AndAlso` binds tighter than `OrElse`, so this reads as (paper member and Modele1)
            ' or (electronic member and Modele2); any other pairing cancels the write.
            If Not cotis.AdherantNotificationElectronique AndAlso _NumModele = NumeroModeleDocument.Modele1 OrElse _
               cotis.AdherantNotificationElectronique AndAlso _NumModele = NumeroModeleDocument.Modele2 Then

                ' The count starts at two pages, for the letter, before any cattle-book pages are
                ' added.
                Dim nbPages As Integer = 1
                nbPages += 1

                ' Only members without electronic notification get the cattle-book pages counted
                ' into the total.
                If Not cotis.AdherantNotificationElectronique Then
                    ' Pagination Cahier bovins avec feuillets mobiles : 2 pages par fiche
                    '  + 1 page par tranche de 2 fiches ou fraction de deux fiches
                    '    --> Nb fiches div 2 pour la division entière
                    ' S'il reste une fiche supplémentaire (nb page total impaire), on rajoute une page
                    If cotis.NombrePagesLivreBovins Mod 2 > 0 Then
                        ' An odd count is rounded up: 5 gives Truncate(2.5) + 1 = 3, so the total
                        ' is 2 + 3 = 5.
                        nbPages += CInt(Math.Truncate(cotis.NombrePagesLivreBovins / 2) + 1)
                    Else
                        ' An even count is halved exactly: 4 gives 2, so the total is 4.
                        nbPages += CInt(Fix(cotis.NombrePagesLivreBovins / 2))
                    End If
                End If

                ' The page total is printed as "P: n" next to the herd number and category,
                ' presumably for sorting the mailing.
                With e.Document
                    ' N° Cheptel
                    .FormFieldSetValue("Cheptel1", numeroCheptel)
                    ' Catégorie (sigma)
                    .FormFieldSetValue("Categorie", cotis.Categorie)
                    ' N° Cheptel
                    .FormFieldSetValue("Cheptel2", numeroCheptel)
                    ' Nb Pages
                    .FormFieldSetValue("NbPages", "P: {0}".ToFormatInvariant(nbPages))
                    ' Nom éleveur
                    .FormFieldSetValue("NomEleveur", fact.Destinataire1)
                    ' Adresse
                    .FormFieldSetValue("Adresse", fact.AdresseSeuleFormatted.ToPrintString)
                    ' Code postal + Ville
                    .FormFieldSetValue("CPVille", fact.CodePostalCommune)

                    '-------------------------------------------------------------------------------------------------------------------------------------------
                    If e.ModeEdition = ModeEditionDocument.Modele2 Then
                        .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
                    Else
                        .FormFieldSetValue("DtEdition", Date.Now.ToShortDateString)
                    End If
                    '-------------------------------------------------------------------------------------------------------------------------------------------
                End With

            Else
                ' Only `Cancel` is set here; `OnDocumentBeginWriteData` still marks the event
                ' handled after this returns.
                e.Cancel = True
            End If

        End Sub

        ''' <summary>
        ''' Fills only the herd number, recipient, address and date for 2010; no amounts or page
        ''' counts are written.
        ''' </summary>
        Private Shared Sub Write2010(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            Dim fact = e.DataEntity.Facture
            Dim numeroCheptel = fact.Tiers.FormattedNumeroTiers

            With e.Document
                ' N° Cheptel
                .FormFieldSetValue("Cheptel1", numeroCheptel)
                ' N° Cheptel
                .FormFieldSetValue("Cheptel2", numeroCheptel)
                ' Nom éleveur
                .FormFieldSetValue("NomEleveur", fact.Destinataire1)
                ' Adresse
                .FormFieldSetValue("Adresse", fact.AdresseSeuleFormatted.ToPrintString)
                ' Code postal + Ville
                .FormFieldSetValue("CPVille", fact.CodePostalCommune)

                '-------------------------------------------------------------------------------------------------------------------------------------------
                If e.ModeEdition = ModeEditionDocument.Modele2 Then
                    ' The date again comes from the edit history in Modele2 mode and from the
                    ' current date otherwise.
                    .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
                Else
                    .FormFieldSetValue("DtEdition", Date.Now.ToShortDateString)
                End If
                '-------------------------------------------------------------------------------------------------------------------------------------------

            End With

        End Sub

        ''' <summary>
        ''' Marks the reset as handled after the base reset runs, for every year.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            MyBase.OnDocumentResetWrittenData(e)

            e.Handled = True

        End Sub

    End Class

End Namespace
