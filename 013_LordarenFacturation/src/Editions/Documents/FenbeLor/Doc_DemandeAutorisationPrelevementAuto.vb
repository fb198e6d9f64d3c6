' Both classes fill a Word template with a direct-debit document for a holder. The year given at
' construction picks one of two forms: a national debit request, or a SEPA mandate once the year
' passes the threshold tested against 2013. That same year test decides Description, the template
' loaded in OnLoadingDocuments and the writer called in OnDocumentBeginWriteData, so the title,
' template and form fields always match. The first class reads a Tiers directly. The second reads
' the Tiers of an adhesion, or its TiersActuel when the switch flag is set. Every writer cancels
' the document for a tiers that is not typed Cheptel.
Imports GallaTor.Objets.References
Imports Lordaren.Core.Editions

Namespace Editions.Documents.FenbeLor


    ''' <summary>
    ''' Document de demande et d'autorisation de prélèvement automatique, pour tiers quelconque
    ''' </summary>
    Friend Class Doc_DemandeAutorisationPrelevementAuto_Tiers
        Inherits LordarenWordDocument(Of InterServices.Objets.Tiers)


        ' Variables locales
        Private ReadOnly _Annee As Annee

        ''' <summary>
        ''' The base constructor runs first, and only then is the year checked. A null year throws
        ''' ArgumentNullException, because every later step reads _Annee without a null test.
        ''' </summary>
        Public Sub New(nombreExemplaires As Integer, annee As Annee)
            MyBase.New(nombreExemplaires)

            ' Contrôle anat
            If annee Is Nothing Then
                Throw New ArgumentNullException("annee")
            End If

            _Annee = annee
        End Sub


        Public Overrides ReadOnly Property Description As String
            Get
                ' This test is repeated in OnLoadingDocuments and OnDocumentBeginWriteData.
                ' Changing the threshold in only one place would give a document whose title does
                ' not match its template or its fields.
                If _Annee <= 2013 Then
                    Return "Demande et autorisation de prélèvement automatique (TELBEVAN Elevage) pour la banque"
                Else
                    Return "Mandat de prélèvement SEPA (TELBEVAN Elevage)"
                End If
            End Get
        End Property


        Protected Overrides Sub OnLoadingDocuments(e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If

            ' The base handler runs before the template name is set, so the file name chosen here
            ' is the one that is finally used.
            MyBase.OnLoadingDocuments(e)

            ' The two templates carry different form fields. The national one takes only
            ' NumDetenteur and Cheptel3, while the SEPA one takes the holder numbers, the Bellemex
            ' code and the full address.
            Dim ModeleFileName As String

            ' Nom du document
            ModeleFileName = If(_Annee <= 2013,
                                Me.ModeleDirectory & "\Facturation\CARAE - Demande et autorisation de prélèvement automatique.doc",
                                Me.ModeleDirectory & "\Facturation\CARAE - Mandat de prélèvement SEPA.doc")

            ' Chargement du document
            e.ModeleFileName = ModeleFileName
        End Sub

        ''' <summary>
        ''' The base handler runs first, then exactly one writer is called. Handled is set even when
        ''' that writer has set Cancel.
        ''' </summary>
        Protected Overrides Sub OnDocumentBeginWriteData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of InterServices.Objets.Tiers, GallaTor.Office.Interop.WordDocument))
            MyBase.OnDocumentBeginWriteData(e)

            ' Ecriture normale du document
            If _Annee <= 2013 Then
                Write_PrelNational(e)
            Else
                Write_PrelSepa(e)
            End If

            ' On marque l'evènement comme traité
            e.Handled = True
        End Sub

        ''' <summary>
        ''' This writer fills only the two fields of the national template. The holder number is
        ''' printed with the prefix "FR ", so a NumeroDetenteur of 123 prints as "FR 123".
        ''' </summary>
        Private Shared Sub Write_PrelNational(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of InterServices.Objets.Tiers, GallaTor.Office.Interop.WordDocument))
            Dim DataEntity = e.DataEntity
            Dim LibelleCheptel As String = DataEntity.FormattedNumeroTiers

            ' A tiers that is not typed Cheptel writes no field and cancels the document instead.
            If DataEntity.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then

                With e.Document
                    .FormFieldSetValue("NumDetenteur", "FR " & DataEntity.NumeroTiers.NumeroDetenteur)     ' Numéro de détenteur
                    .FormFieldSetValue("Cheptel3", LibelleCheptel)                                         ' Numéro de décenteur
                End With
            Else
                e.Cancel = True
            End If
        End Sub

        ''' <summary>
        ''' The SEPA template takes the holder labels and the Bellemex code, plus each address part
        ''' read straight from the tiers. No Cheptel mailing address is looked up here.
        ''' </summary>
        Private Shared Sub Write_PrelSepa(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of InterServices.Objets.Tiers, GallaTor.Office.Interop.WordDocument))
            Dim DataEntity = e.DataEntity
            Dim LibelleCheptel As String = DataEntity.FormattedNumeroTiers

            If DataEntity.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then

                With e.Document
                    ' Each address part goes to its own form field. An empty part is passed as it
                    ' is, and what it prints depends on FormFieldSetValue.
                    .FormFieldSetValue("Cheptel", LibelleCheptel)   'Numéro de décenteur
                    .FormFieldSetValue("NumDetenteur", "FR " & DataEntity.NumeroTiers.NumeroDetenteur) 'Numéro de détenteur
                    .FormFieldSetValue("NumOctave", DataEntity.CodeBellemex) 'Code Bellemex
                    .FormFieldSetValue("Destinataire1", DataEntity.Destinataire1)
                    .FormFieldSetValue("Destinataire2", DataEntity.Destinataire2)
                    .FormFieldSetValue("ComplementAdresse", DataEntity.ComplementAdresse)
                    .FormFieldSetValue("AdresseVoie", DataEntity.AdresseVoie)
                    .FormFieldSetValue("DistributionSpeciale", DataEntity.DistributionSpeciale)
                    .FormFieldSetValue("CodePostalCommune", DataEntity.CodePostalCommune)
                    .FormFieldSetValue("Pays", DataEntity.Pays)
                End With
            Else
                e.Cancel = True
            End If

        End Sub

        ''' <summary>
        ''' The reset writes nothing back into the template. After the base call it only marks the
        ''' event as handled.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of InterServices.Objets.Tiers, GallaTor.Office.Interop.WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub

    End Class

    ''' <summary>
    ''' Document de demande et d'autorisation de prélèvement automatique. Pour une demande d'adhésion au prélèvement.
    ''' </summary>
    Friend NotInheritable Class Doc_DemandeAutorisationPrelevementAuto_AdhPrelAuto
        Inherits LordarenWordDocument(Of Objets.AdhesionPrelAuto)


        ' Variables locales
        Private ReadOnly _Annee As Annee, _BasculerTiersActuel As Boolean

        ''' <summary>
        ''' When basculerTiersActuel is True, the writers use the adhesion tiers' TiersActuel
        ''' instead of the tiers itself. The same year rules as in the first class apply.
        ''' </summary>
        Public Sub New(nombreExemplaires As Integer, annee As Annee, basculerTiersActuel As Boolean)
            MyBase.New(nombreExemplaires)

            ' Contrôle anat
            If annee Is Nothing Then
                Throw New ArgumentNullException("annee")
            End If

            _Annee = annee
            _BasculerTiersActuel = basculerTiersActuel
        End Sub


        Public Overrides ReadOnly Property Description As String
            Get
                If _Annee <= 2013 Then
                    Return "Demande et autorisation de prélèvement automatique (TELBEVAN Elevage) pour la banque"
                Else
                    Return "Mandat de prélèvement SEPA (TELBEVAN Elevage)"
                End If
            End Get
        End Property


        Protected Overrides Sub OnLoadingDocuments(e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnLoadingDocuments(e)

            Dim ModeleFileName As String

            ' Nom du document
            ModeleFileName = If(_Annee <= 2013,
                 Me.ModeleDirectory & "\Facturation\CARAE - Demande et autorisation de prélèvement automatique.doc",
                 Me.ModeleDirectory & "\Facturation\CARAE - Mandat de prélèvement SEPA.doc")

            ' Chargement du document
            e.ModeleFileName = ModeleFileName
        End Sub


        Protected Overrides Sub OnDocumentBeginWriteData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.AdhesionPrelAuto, GallaTor.Office.Interop.WordDocument))
            MyBase.OnDocumentBeginWriteData(e)

            ' Ecriture normale du document
            If _Annee <= 2013 Then
                Write_PrelNational(e)
            Else
                Write_PrelSepa(e)
            End If

            ' On marque l'evènement comme traité
            e.Handled = True
        End Sub

        ''' <summary>
        ''' These writers are instance methods rather than Shared because they read
        ''' _BasculerTiersActuel.
        ''' </summary>
        Private Sub Write_PrelNational(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.AdhesionPrelAuto, GallaTor.Office.Interop.WordDocument))
            ' The Cheptel test and every field use the tiers chosen here. With the flag set, the
            ' adhesion's own tiers may be of another type and the document still prints, as long
            ' as TiersActuel is a Cheptel.
            Dim DataEntity = If(_BasculerTiersActuel, e.DataEntity.Tiers.TiersActuel, e.DataEntity.Tiers)
            Dim LibelleCheptel As String = DataEntity.FormattedNumeroTiers

            If DataEntity.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then

                With e.Document
                    .FormFieldSetValue("NumDetenteur", "FR " & DataEntity.NumeroTiers.NumeroDetenteur) ' Numéro de détenteur
                    .FormFieldSetValue("Cheptel3", LibelleCheptel)                                         ' Numéro de décenteur
                End With

            Else
                e.Cancel = True
            End If
        End Sub

        Private Sub Write_PrelSepa(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.AdhesionPrelAuto, GallaTor.Office.Interop.WordDocument))
            ' This picks the same tiers as Write_PrelNational, so both forms follow one choice for
            ' a given instance.
            Dim DataEntity = If(_BasculerTiersActuel, e.DataEntity.Tiers.TiersActuel, e.DataEntity.Tiers)
            Dim LibelleCheptel As String = DataEntity.FormattedNumeroTiers

            If DataEntity.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then

                With e.Document
                    .FormFieldSetValue("Cheptel", LibelleCheptel)   'Numéro de décenteur
                    .FormFieldSetValue("NumDetenteur", "FR " & DataEntity.NumeroTiers.NumeroDetenteur) 'Numéro de détenteur
                    .FormFieldSetValue("NumOctave", DataEntity.CodeBellemex) 'Code Bellemex
                    .FormFieldSetValue("Destinataire1", DataEntity.Destinataire1)
                    .FormFieldSetValue("Destinataire2", DataEntity.Destinataire2)
                    .FormFieldSetValue("ComplementAdresse", DataEntity.ComplementAdresse)
                    .FormFieldSetValue("AdresseVoie", DataEntity.AdresseVoie)
                    .FormFieldSetValue("DistributionSpeciale", DataEntity.DistributionSpeciale)
                    .FormFieldSetValue("CodePostalCommune", DataEntity.CodePostalCommune)
                    .FormFieldSetValue("Pays", DataEntity.Pays)
                End With
            Else
                ' Cancelling leaves the SEPA fields unwritten for a tiers that is not a Cheptel.
                e.Cancel = True
            End If
        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.AdhesionPrelAuto, GallaTor.Office.Interop.WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub

    End Class

End Namespace
