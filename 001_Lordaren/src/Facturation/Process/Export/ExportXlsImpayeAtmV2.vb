' Builds one Excel workbook per department that lists the unpaid invoices of a
' BordereauTransDetteAtm. Each workbook is a copy of a template, and its "Fichier Type" sheet is
' filled row by row through NetOffice automation. CreateFiles first calls MakeListeFactures, which
' groups the bordereau's invoices into _Facts by department and then by tiers number. It then
' calls CreateFile once per department and stops at the first department that fails. _Facts is
' rebuilt on each CreateFiles call and is the only state the grouping step and the file-writing
' step share.
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums

Namespace Facturation.Process.Export
    Public NotInheritable Class ExportXlsImpayeAtmV2
        Inherits LordarenExcelWorkbook

        ''' <summary>
        ''' Template file name, looked up under ModeleDirectory &amp; "\ATM\" by CreateFile.
        ''' </summary>
        Private Const _NOM_MODELE As String = "ANNEXE 1 - AN1CVO_Envlistimp_v1.xls"

        Private ReadOnly _CheminFichier As IO.DirectoryInfo
        Private ReadOnly _Bord As BordereauTransDetteAtm

        ''' <summary>
        ''' Department, then tiers number as a string, then that tiers' invoices. The inner
        ''' SortedDictionary orders keys by string comparison, so tiers "10" is written before tiers
        ''' "9".
        ''' </summary>
        Private _Facts As Generic.Dictionary(Of Departement, Generic.SortedDictionary(Of String, FactureCollection))

        Public Sub New(cheminFichier As IO.DirectoryInfo, bord As BordereauTransDetteAtm)
            MyBase.New()

            ' Both arguments are required, so CreateFile can use them without further null checks.
            If cheminFichier Is Nothing Then Throw New ArgumentNullException("cheminFichier")
            If bord Is Nothing Then Throw New ArgumentNullException("bord")

            _CheminFichier = cheminFichier
            _Bord = bord
        End Sub

        ''' <summary>
        ''' Returns True only when a file was written for every department found in the bordereau.
        ''' </summary>
        Public Function CreateFiles() As Boolean
            If MakeListeFactures Then
                For Each chept As KeyValuePair(Of Departement, Generic.SortedDictionary(Of String, FactureCollection)) In _Facts
                    ' Leaves the loop at the first failed department. Files already written for
                    ' earlier departments stay on disk. The failing CreateFile usually shows its
                    ' own message before this general one.
                    If Not CreateFile(chept.Key, chept.Value) Then GoTo ECHEC
                Next
                UserMessage.MessageInformation("Création des fichiers ATM d'impayé", "Les fichiers d'impayé ATM ont été généré avec succès.")
                Return True
            End If

ECHEC:
            UserMessage.MessageCritical("Création des fichiers ATM d'impayé", "Le processus de création des fichiers d'export ATM a échoué suite à une erreur.")
            Return False
        End Function

        Private Function MakeListeFactures() As Boolean
            ' A new dictionary on each call keeps invoices from a previous CreateFiles run from
            ' being counted twice.
            _Facts = New Generic.Dictionary(Of Departement, Generic.SortedDictionary(Of String, FactureCollection))

            For Each fact As Facture In _Bord.Factures
                ' The department is derived from the invoice's tiers number, so all invoices of
                ' one tiers fall under the same department.
                Dim dept As Departement = fact.NumeroTiers.ToDepartement()
                If Not _Facts.ContainsKey(dept) Then
                    _Facts.Add(dept, New Generic.SortedDictionary(Of String, FactureCollection))
                End If
                ' Creates the tiers bucket on its first invoice; later invoices of the same tiers
                ' are appended to it.
                If Not _Facts(dept).ContainsKey(fact.NumeroTiers.ToString) Then
                    _Facts(dept).Add(fact.NumeroTiers.ToString, FactureCollection.NewInstance)
                End If
                _Facts(dept)(fact.NumeroTiers.ToString).Add(fact)
            Next fact

            Return True
        End Function


        Private Function CreateFile(ByVal dept As Departement, ByVal chepts As Generic.SortedDictionary(Of String, FactureCollection)) As Boolean
            ' The output directory is created when needed, so callers may pass a folder that does
            ' not exist yet.
            If Not _CheminFichier.Exists Then _CheminFichier.Create()

            Dim modele As New IO.FileInfo(ModeleDirectory & "\ATM\" & _NOM_MODELE)
            If Not modele.Exists Then
                UserMessage.MessageCritical("Erreur de chargement du modèle", "Le fichier Excel de modèle n'a pu être chargé correctement.")
                Return False
            End If
            ' The version is the number of recorded envois plus one; with 2 envois the name ends
            ' "Version 3". Passing True to CopyTo overwrites an existing file with the same name.
            Dim fichier As IO.FileInfo = modele.CopyTo(_CheminFichier.ToString & "\Liste CVO ATM Ruminants {0} - Département {1} - Version {2}.xls".ToFormatInvariant(_Bord.Campagne.Notation4Chiffres, dept.ToNumberString, (_Bord.Envois.Count + 1).ToNumberString), True)
            If Not fichier.Exists Then
                UserMessage.MessageCritical("Erreur de chargement de la copie du modèle", "Le fichier Excel copié à partir du modèle n'a pu être chargé correctement.")
                Return False
            End If

            ' OK stays True unless a step jumps to FIN. Those jumps skip the writing and the Save
            ' call.
            Dim OK As Boolean = True
            Using excel As Application = New Application()
                Dim classeur As Workbook = Nothing
                Dim feuille As Worksheet = Nothing

                ' Hidden window and no alerts, so Excel never stops on a dialog while this runs
                ' unattended.
                excel.Visible = False
                excel.DisplayAlerts = False

                Try
                    classeur = excel.Workbooks.Open(fichier.FullName)
                Catch ex As System.Runtime.InteropServices.COMException
                    UserMessage.MessageCritical("Erreur de chargement !", "Excel n'a pas pu ouvrir le classeur <{0}>.", fichier.FullName)
                    OK = False
                    GoTo FIN
                End Try

                Try
                    feuille = classeur.Worksheets("Fichier Type")
                Catch ex As System.Runtime.InteropServices.COMException
                    UserMessage.MessageCritical("Erreur de chargement !", "La feuille de calcul 'Fichier Type' ne peut être chargée.")
                    OK = False
                    GoTo FIN
                End Try

                ' Row 1 holds the template's headers. num_ligne is incremented before each write,
                ' so the first invoice lands on row 2.
                Dim num_ligne As Integer = 1
                For Each fcoll As FactureCollection In chepts.Values
                    For Each fact As Facture In fcoll
                        ' Cancelled invoices are skipped entirely and take no row.
                        If Not fact.Annule Then
                            num_ligne += 1

                            Dim debit As New Montant
                            Dim credit As New Montant
                            ' An invoice with something left to pay puts its totals in the debit
                            ' columns 15–17; otherwise they go to the credit columns 12–14. The
                            ' other side stays an empty Montant. For example, an invoice with
                            ' RestePayer of 0 fills only the credit columns.
                            If fact.RestePayer > 0 Then
                                debit.Add(fact.Total)
                            Else
                                credit.Add(fact.Total)
                            End If
                            ' The invoice's Tiers must be a Cheptel, otherwise CType throws
                            ' InvalidCastException. Holder details are loaded separately from the
                            ' tiers' holder number.
                            Dim chept As Cheptel = CType(fact.Tiers, Cheptel)
                            Dim detent As Detenteur = Detenteur.Load("FR", fact.NumeroTiers.NumeroDetenteur)
                            Dim espece As String = String.Empty
                            ' Maps the cotisation species to the sheet's code: "BO" becomes "B"
                            ' and "OC" becomes "Z". Any other species aborts this department's
                            ' file before it is saved.
                            Select Case CType(fact.ComplementCotisation.TypeCotisation.Espece, BaseRefDivers).ValRef
                                Case "BO"
                                    espece = "B"
                                Case "OC"
                                    espece = "Z"
                                Case Else
                                    UserMessage.MessageCritical("Espèce non prévue dans le traitement", "L'espèce '{0}' n'est pas prévue dans ce traitement.", CType(fact.ComplementCotisation.TypeCotisation.Espece, BaseRefDivers).ValRef)
                                    OK = False
                                    GoTo FIN
                            End Select

                            ' The leading apostrophe makes Excel store the value as text, keeping
                            ' leading zeros. Column 1 takes the first two characters of the
                            ' cheptel number, so that number must be at least two characters long.
                            feuille.Cells(num_ligne, 1).Value2 = "'" & chept.NumeroCheptel.ToString.Substring(0, 2)
                            feuille.Cells(num_ligne, 2).Value2 = "'" & chept.NumeroCheptel.Numero
                            feuille.Cells(num_ligne, 3).Value2 = (detent.Civilite & " " & detent.Nom).Trim
                            feuille.Cells(num_ligne, 4).Value2 = detent.Nom
                            feuille.Cells(num_ligne, 5).Value2 = detent.Adresse1
                            feuille.Cells(num_ligne, 6).Value2 = detent.Adresse2
                            feuille.Cells(num_ligne, 7).Value2 = "'" & detent.CodePostal
                            feuille.Cells(num_ligne, 8).Value2 = detent.Commune
                            feuille.Cells(num_ligne, 9).Value2 = fact.Total.HT
                            ' Every amount column gets the same euro format with a space as the
                            ' thousands separator.
                            feuille.Cells(num_ligne, 9).NumberFormat = "# ##0.00 €"
                            feuille.Cells(num_ligne, 10).Value2 = fact.Total.Tva
                            feuille.Cells(num_ligne, 10).NumberFormat = "# ##0.00 €"
                            feuille.Cells(num_ligne, 11).Value2 = fact.Total.Ttc
                            feuille.Cells(num_ligne, 11).NumberFormat = "# ##0.00 €"
                            feuille.Cells(num_ligne, 12).Value2 = credit.HT
                            feuille.Cells(num_ligne, 12).NumberFormat = "# ##0.00 €"
                            feuille.Cells(num_ligne, 13).Value2 = credit.Tva
                            feuille.Cells(num_ligne, 13).NumberFormat = "# ##0.00 €"
                            feuille.Cells(num_ligne, 14).Value2 = credit.Ttc
                            feuille.Cells(num_ligne, 14).NumberFormat = "# ##0.00 €"
                            feuille.Cells(num_ligne, 15).Value2 = debit.HT
                            feuille.Cells(num_ligne, 15).NumberFormat = "# ##0.00 €"
                            feuille.Cells(num_ligne, 16).Value2 = debit.Tva
                            feuille.Cells(num_ligne, 16).NumberFormat = "# ##0.00 €"
                            feuille.Cells(num_ligne, 17).Value2 = debit.Ttc
                            feuille.Cells(num_ligne, 17).NumberFormat = "# ##0.00 €"

                            Dim cessation_activite As String = String.Empty
                            Dim especes_actives As New Generic.HashSet(Of String)
                            ' A production period whose end date equals Date.MinValue counts as
                            ' still open; its species is recorded as active.
                            For Each per As PeriodeProduction In chept.PeriodesProduction
                                If per.DateFinProduction = Date.MinValue AndAlso Not especes_actives.Contains(per.Espece) Then especes_actives.Add(per.Espece)
                            Next
                            ' Bovine invoices are flagged when there is no open "B" period or no
                            ' bovine is present. Species "Z" is flagged only when neither "O" nor
                            ' "C" is open.
                            If espece = "B" And (Not especes_actives.Contains("B") Or chept.NombreBovinsPresents = 0) Then cessation_activite = "Ce cheptel n'est actuellement plus actif pour l'espèce bovine."
                            If espece = "Z" And Not especes_actives.Contains("O") And Not especes_actives.Contains("C") Then cessation_activite = "Ce cheptel n'est actuellement plus actif au niveau des petits ruminants."
                            feuille.Cells(num_ligne, 18).Value2 = cessation_activite
                            feuille.Cells(num_ligne, 19).Value2 = fact.DateValeur
                            ' Format for the invoice's value date.
                            feuille.Cells(num_ligne, 19).NumberFormat = "dd/mm/yyyy"
                            feuille.Cells(num_ligne, 20).Value2 = espece

                            Dim tels As String = String.Empty
                            ' Both phones are joined with ", ", a single phone is used alone, and
                            ' with none the cell stays empty.
                            If Not String.IsNullOrEmpty(detent.Telephone1) And Not String.IsNullOrEmpty(detent.Telephone2) Then tels = (detent.Telephone1Formatted & ", " & detent.Telephone2Formatted)
                            If Not String.IsNullOrEmpty(detent.Telephone1) And String.IsNullOrEmpty(detent.Telephone2) Then tels = detent.Telephone1Formatted
                            If String.IsNullOrEmpty(detent.Telephone1) And Not String.IsNullOrEmpty(detent.Telephone2) Then tels = detent.Telephone2Formatted
                            feuille.Cells(num_ligne, 21).Value2 = tels
                        End If
                    Next fact
                Next fcoll

                ' Borders cover the header row through the last written row across all 21 columns.
                ' With no row written, num_ligne is still 1 and only the header row gets borders.
                Dim g As Range = feuille.Range(feuille.Cells(1, 1), feuille.Cells(num_ligne, 21))
                g.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                g.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                g.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                g.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                g.Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = XlLineStyle.xlContinuous
                g.Borders(XlBordersIndex.xlInsideVertical).LineStyle = XlLineStyle.xlContinuous

                feuille.Select()
                ' Autofits every column of the active sheet, which is why the sheet is selected
                ' first.
                excel.Columns.AutoFit()

                ' Save is reached only on the normal path; every GoTo FIN jumps past it.
                classeur.Save()

FIN:
                ' Cleanup runs on both paths. The workbook is closed without saving again, and
                ' leaving Using disposes the Excel Application.
                If feuille IsNot Nothing Then
                    feuille = Nothing
                End If
                If classeur IsNot Nothing Then
                    classeur.Close(False)
                    classeur = Nothing
                End If
            End Using

            Return OK
        End Function

    End Class
End Namespace
