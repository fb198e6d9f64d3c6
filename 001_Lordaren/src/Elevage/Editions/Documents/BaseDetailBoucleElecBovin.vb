' Fills a Word document listing a herd's electronic bovine ear tags for a period. Tags loaded with
' code "4" are reported as N10 and grouped into runs of consecutive national numbers; those loaded
' with code "8" are reported as R2 Elec and laid out two per table row. Optional invoiced counts
' are compared with the loaded counts: the user can abort on a mismatch, and a reduction note is
' printed when more tags exist than were invoiced. NettoyageTableaux shrinks both tables back to
' one empty data row. Both the write and the reset call it, so repeated writes start from the same
' layout.
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Editions
Imports Lordaren.Belterex.Data
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.InterServices.Objets
Imports Lordaren.Core.Editions
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Office.Interop
Imports GallaTor.Objets.References

Namespace Elevage.Editions.Documents
    Public MustInherit Class BaseDetailBoucleElecBovin(Of TEntity As GallaTor.Objets.Core.BaseEntity)
        Inherits LordarenWordDocument(Of TEntity)

#Region " Constructeurs "

        Protected Sub New(ByVal nombreExemplaires As Integer)

            MyBase.New(nombreExemplaires)

        End Sub

#End Region ' Constructeurs

#Region " Méthodes "

#Region " Méthodes de chargement et d'écriture des données "

        ''' <summary>
        ''' Passing -1 for both invoiced counts disables the mismatch prompts and the reduction
        ''' notes.
        ''' </summary>
        Protected Function WriteDocument(ByVal e As DocumentWriteDataEventArgs(Of TEntity, WordDocument), ByVal adr As IAdresse, ByVal chep As IdentifiantCheptel, ByVal per As Periode) As Boolean
            Return WriteDocument(e, adr, chep, per, -1, -1)
        End Function

        Protected Function WriteDocument(ByVal e As DocumentWriteDataEventArgs(Of TEntity, WordDocument), ByVal adr As IAdresse, ByVal chep As IdentifiantCheptel, ByVal per As Periode, ByVal factN10 As Integer, ByVal factR2 As Integer) As Boolean

            Dim col As BoucleBovinCollection = BoucleBovinCollection.LoadElec(chep, per.PremierJour, per.DernierJour, "4", "%")
            Dim coln8 As BoucleBovinCollection = BoucleBovinCollection.LoadElec(chep, per.PremierJour, per.DernierJour, "8", "%")

            ' A negative invoiced count skips this check; answering No returns False before
            ' anything is written to the document.
            If factN10 >= 0 And col.Count <> factN10 Then
                If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "{0} - Incohérence de nombre de boucle N10".ToFormatInvariant(chep.IdentifiantTiersFormatted), "Le nombre de boucles N10 refacturées ne correspond pas au nombre de boucles N10 à imprimer dans le détail." & Environment.NewLine & "Etes-vous sûr de vouloir continuer ?") = UserMessageResponse.No Then Return False
            End If
            If factR2 >= 0 And coln8.Count <> factR2 Then
                If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "{0} - Incohérence de nombre de boucle R2 Elec.".ToFormatInvariant(chep.IdentifiantTiersFormatted), "Le nombre de boucles R2 Elec. refacturées ne correspond pas au nombre de boucles R2 Elec. à imprimer dans le détail." & Environment.NewLine & "Etes-vous sûr de vouloir continuer ?") = UserMessageResponse.No Then Return False
            End If

            Dim cole As New List(Of SerieN10)
            Dim se As SerieN10 = Nothing
            Dim bChgt As Boolean = False
            ' Sorted tags are cut into series whenever the number is not the previous one plus
            ' one, or the type or order date differs. For example, 100, 101, 102 and 105 with the
            ' same type and date give the series 100–102 with 3 tags and 105–105 with 1 tag.
            For Each bov In From b In col Order By b.Bovin.NumeroNational

                ' Runs at most twice. The first pass either keeps the current series (Exit Do) or
                ' closes it. The second pass opens a fresh series from this tag, and that series
                ' cannot break, so the loop exits.
                Do
                    If se Is Nothing Then
                        se = New SerieN10() With {.Debut = bov.Bovin, .Fin = bov.Bovin, .TypeElectronique = bov.TypeElectronique, .DateCommande = bov.DateCommande, .Nombre = 0}
                    End If
                    ' An equal number, as in a series just opened from this tag, does not break
                    ' the run; values are converted to Long before adding 1.
                    If se.Fin.NumeroNational <> bov.Bovin.NumeroNational AndAlso CType(se.Fin.NumeroNational, Long) + CType(1, Long) <> CType(bov.Bovin.NumeroNational, Long) Then
                        bChgt = True
                    End If
                    If se.TypeElectronique <> bov.TypeElectronique Then
                        bChgt = True
                    End If
                    If se.DateCommande <> bov.DateCommande Then
                        bChgt = True
                    End If
                    If bChgt Then
                        Call cole.Add(se)
                        bChgt = False
                        se = Nothing
                    Else
                        Exit Do
                    End If
                Loop

                ' For a new series, Fin is already this tag and Nombre goes from 0 to 1; otherwise
                ' the series is extended by one.
                se.Fin = bov.Bovin
                se.Nombre += 1

            Next
            ' Adds the last open series to the list; with no N10 tags, cole stays empty and the
            ' table keeps only its cleared row.
            If se Is Nothing = False Then Call cole.Add(se)

            Dim aRem10 As String = String.Empty
            ' The note appears only when more tags are printed than were invoiced, not when fewer
            ' are.
            If factN10 >= 0 And col.Count > factN10 Then
                aRem10 = "NB : Le nombre pris en compte pour la facturation a été réduit à {0:N0}.".ToFormatInvariant(factN10)
            End If

            Dim colR2Elec As New List(Of BoucleR2Elec)
            For Each bov In From b In coln8 Order By b.DateCommande, b.Bovin.NumeroNational
                Dim br2 As New BoucleR2Elec() With {.Numero = bov.Bovin, .TypeElectronique = bov.TypeElectronique, .DateCommande = bov.DateCommande}
                Call colR2Elec.Add(br2)
            Next
            ' Two R2 tags share a row: 5 tags give Ceiling(2.5) = 3 rows.
            Dim nbTabr2 As Integer = Math.Ceiling(colR2Elec.Count / 2)

            Dim aRemR2 As String = String.Empty
            If factR2 >= 0 And coln8.Count > factR2 Then
                aRemR2 = "NB : Le nombre pris en compte pour la facturation a été réduit à {0:N0}.".ToFormatInvariant(factR2)
            End If

            With e.Document
                .FormFieldSetValue("DtDeb", per.PremierJour.ToShortDateString())
                .FormFieldSetValue("DtFin", per.DernierJour.ToShortDateString())
                .FormFieldSetValue("Cheptel", chep.IdentifiantTiersFormatted)
                .FormFieldSetValue("NomEleveur", adr.Destinataire1)
                .FormFieldSetValue("Adresse", adr.AdresseSeuleFormatted.ToPrintString())
                .FormFieldSetValue("CPVille", adr.CodePostalCommune)
                .FormFieldSetValue("NbPairesN10", col.Count.ToNumberString())
                .FormFieldSetValue("ReducN10", aRem10)
                .FormFieldSetValue("NbR2Elec", coln8.Count.ToNumberString())
                .FormFieldSetValue("ReducR2", aRemR2)

                ' Resetting first means the row additions below start from a single data row at
                ' index 2, whatever an earlier write left behind.
                Call NettoyageTableaux(e.Document)
                ' Adds Count - 1 rows under row 2, so the series fill rows 2 through Count + 1.
                If cole.Count > 1 Then Call .TableauAjouterLignesDessous("TabN10", 2, cole.Count - 1)
                If nbTabr2 > 1 Then Call .TableauAjouterLignesDessous("TabR2Elec", 2, nbTabr2 - 1)

                Dim n As Integer = 0
                For Each ser In cole
                    Call .TableauSetValeurCellule("TabN10", 2 + n, 1, ser.Debut.IdentifiantBovinFormatted)
                    Call .TableauSetValeurCellule("TabN10", 2 + n, 2, ser.Fin.IdentifiantBovinFormatted)
                    Call .TableauSetValeurCellule("TabN10", 2 + n, 3, ser.TypeElectronique)
                    Call .TableauSetValeurCellule("TabN10", 2 + n, 4, ser.Nombre.ToNumberString())
                    Call .TableauSetValeurCellule("TabN10", 2 + n, 5, ser.DateCommande.ToShortDateString())
                    n += 1
                Next

                Dim nt2 As Integer = 0
                Dim nr2 As Integer = 0
                ' Alternates between columns 1–3 and columns 5–7 of the same row and moves down
                ' after the right-hand block; the third tag lands in row 3, column 1.
                For Each br2 In colR2Elec
                    Call .TableauSetValeurCellule("TabR2Elec", 2 + nt2, 1 + nr2, br2.Numero.IdentifiantBovinFormatted)
                    Call .TableauSetValeurCellule("TabR2Elec", 2 + nt2, 2 + nr2, br2.TypeElectronique)
                    Call .TableauSetValeurCellule("TabR2Elec", 2 + nt2, 3 + nr2, br2.DateCommande.ToShortDateString())
                    If nr2 = 0 Then
                        nr2 = 4
                    Else
                        nr2 = 0
                        nt2 += 1
                    End If
                Next

            End With

            Return True

        End Function

        ''' <summary>
        ''' Restores both tables to their one-empty-row state and marks the reset as handled.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of TEntity, WordDocument))

            If e Is Nothing Then Throw New ArgumentNullException("e")

            MyBase.OnDocumentResetWrittenData(e)

            Call NettoyageTableaux(e.Document)

            e.Handled = True

        End Sub

        ''' <summary>
        ''' Deletes from the last row down to row 3 so the remaining indices stay valid. Row 1 is
        ''' kept, and row 2 is kept but emptied.
        ''' </summary>
        Private Shared Sub NettoyageTableaux(doc As WordDocument)
            With doc
                Dim n As Integer = .TableauNombreLignes("TabN10")
                Do While n >= 3
                    Call .TableauSupprimeLigne("TabN10", n)
                    n -= 1
                Loop
                Call .TableauEffaceContenuLigne("TabN10", 2)
                Dim np As Integer = .TableauNombreLignes("TabR2Elec")
                Do While np >= 3
                    Call .TableauSupprimeLigne("TabR2Elec", np)
                    np -= 1
                Loop
                Call .TableauEffaceContenuLigne("TabR2Elec", 2)
            End With

        End Sub

#End Region ' Méthodes de chargement et d'écriture des données

#End Region ' Méthodes

    End Class
End Namespace
