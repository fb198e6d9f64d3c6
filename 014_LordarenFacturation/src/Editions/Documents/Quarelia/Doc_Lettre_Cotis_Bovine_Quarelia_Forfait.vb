' Produces the cattle levy letter for flat-rate contributions, filling a Word template with one
' Cotisation record at a time. The year, and for 2009 the model number, choose three things: the
' description text, the template file loaded in OnLoadingDocuments, and which writer
' OnDocumentBeginWriteData calls. Write2009 and Write2010 read the contribution, its invoice and
' the holder's mailing address, then set named form fields. For 2010 the letter also numbers
' optional paragraphs and places them in the complement fields so that filled slots come first.
Imports GallaTor.Extensions
Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References

Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets

Namespace Editions.Documents.Quarelia

    ''' <summary>
    ''' Sealed Word document bound to Objets.Cotisation; year and model are fixed at construction,
    ''' so one instance serves a single year and model.
    ''' </summary>
    Friend NotInheritable Class Doc_Lettre_Cotis_Bovine_Quarelia_Forfait
        Inherits LordarenWordDocument(Of Objets.Cotisation)

#Region " Attributes "
        ''' <summary>
        ''' Required year; every branch in the class compares it with 2009 or 2010.
        ''' </summary>
        Private ReadOnly _Annee As Annee
        ''' <summary>
        ''' Optional model number; only the 2009 branches read it, to pick between the 01 and 02
        ''' letters.
        ''' </summary>
        Private ReadOnly _NumModele As NumeroModeleDocument
#End Region

#Region " Constructors "
        ''' <summary>
        ''' Leaves the model number at its default, which is enough for 2010 letters.
        ''' </summary>
        Public Sub New(ByVal nombreExemplaires As Integer,
                       ByVal annee As Annee)

            Me.New(nombreExemplaires,
                   annee,
                   Nothing)
        End Sub
        Public Sub New(ByVal nombreExemplaires As Integer,
                       ByVal annee As Annee,
                       ByVal numModele As NumeroModeleDocument)

            MyBase.New(nombreExemplaires)

            ' The check runs after the base constructor, so a missing year fails only once the
            ' base has been built.
            If annee Is Nothing Then Throw New ArgumentNullException("annee")

            Me._Annee = annee
            Me._NumModele = numModele
        End Sub
#End Region

#Region " Properties "
        Public Overrides ReadOnly Property Description As String
            Get
                ' Any year other than 2009 or 2010, or a 2009 model other than 01 or 02, yields
                ' the literal error marker rather than throwing.
                If Me._Annee = 2009 Then
                    If Me._NumModele = NumeroModeleDocument.Num01 Then
                        Return "67 - Lettre - Appel Cotisation Bovine Forfaitaire - Année {0}".ToFormatInvariant(Me._Annee.Notation4Chiffres)

                    ElseIf Me._NumModele = NumeroModeleDocument.Num02 Then
                        Return "68 - Lettre - Appel Cotisation Bovine Forfaitaire - Année {0}".ToFormatInvariant(Me._Annee.Notation4Chiffres)

                    Else
                        Return "!! ERROR !!"
                    End If

                ElseIf Me._Annee = 2010 Then
                    Return "Lettre - Appel Cotisation Bovine Forfaitaire - Année {0}".ToFormatInvariant(Me._Annee.Notation4Chiffres)

                Else : Return "!! ERROR !!"

                End If

            End Get
        End Property
#End Region

#Region " Methods "
        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)

            MyBase.OnLoadingDocuments(e)

            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' For 2009 with neither model, and for other years, ModeleFileName is left as the base
            ' set it.
            If Me._Annee = 2009 Then
                If Me._NumModele = NumeroModeleDocument.Num01 Then
                    e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2009\COTIS_DALROLOR_FORFAIT_67_Courrier 2009.doc"

                ElseIf Me._NumModele = NumeroModeleDocument.Num02 Then
                    e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2009\COTIS_DALROLOR_FORFAIT_68_Courrier 2009.doc"

                End If

            ElseIf Me._Annee = 2010 Then
                e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2010\COTIS_DALROLOR_FORFAIT_Courrier 2010.doc"

            End If

            Return

        End Sub
        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Objets.Cotisation, WordDocument))

            MyBase.OnDocumentBeginWriteData(e)

            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' In layout mode the record is cancelled and marked handled, so no field is filled;
            ' years other than 2009 and 2010 return without marking it handled.
            If e.ModeEdition = ModeEditionDocument.MiseEnPage Then
                e.Cancel = True
                e.Handled = True

            ElseIf Me._Annee = 2009 Then
                Me.Write2009(e)
                e.Handled = True

            ElseIf Me._Annee = 2010 Then
                Write2010(e)
                e.Handled = True

            Else
                Return

            End If

        End Sub
        Private Sub Write2009(ByVal e As DocumentWriteDataEventArgs(Of Objets.Cotisation, WordDocument))

            Dim appelcotis As Objets.Cotisation = e.DataEntity
            Dim facture As Objets.Facture = appelcotis.Facture
            ' When the holder has no separate mailing address, the holder itself is cast to
            ' IAdresse; DirectCast throws if it does not implement that interface.
            Dim adresseCour As IAdresse = If(appelcotis.Tiers.AdresseCourrier, DirectCast(appelcotis.Tiers, IAdresse))

            Dim cheptel As String = facture.Tiers.FormattedNumeroTiers

            ' A record is written only when the model matches the department: model 01 for Dept67
            ' holders, model 02 for all others. Every other pairing cancels the record before any
            ' field is set.
            If appelcotis.NumeroTiers.ToDepartement() = Departement.Dept67 Then
                If Me._NumModele = NumeroModeleDocument.Num01 Then

                Else
                    e.Cancel = True
                    Return

                End If

            ElseIf Me._NumModele = NumeroModeleDocument.Num02 Then

            Else
                e.Cancel = True
                Return

            End If

            With e.Document
                If e.ModeEdition = ModeEditionDocument.Duplicata Then
                    ' A duplicate reprints the date of the original edition from the history; a
                    ' new edition uses today's date. Both use the current culture's short date
                    ' format.
                    .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString())
                Else
                    .FormFieldSetValue("DtEdition", DateTime.Now.ToShortDateString())
                End If

                .FormFieldSetValue("Cheptel", cheptel)

                .FormFieldSetValue("NomEleveur", adresseCour.Destinataire1)

                .FormFieldSetValue("Adresse", adresseCour.AdresseSeuleFormatted.ToPrintString())
                .FormFieldSetValue("CPVille", adresseCour.CodePostalCommune)
                .FormFieldSetValue("DtLimite", facture.DateLimitePaiement.ToShortDateString())

            End With

            Return
        End Sub
        Private Shared Sub Write2010(ByVal e As DocumentWriteDataEventArgs(Of Objets.Cotisation, WordDocument))

            Dim appelcotis As Objets.Cotisation = e.DataEntity
            Dim facture As Objets.Facture = appelcotis.Facture
            ' Same address fallback as Write2009, with the same cast risk.
            Dim adresseCour As IAdresse = If(appelcotis.Tiers.AdresseCourrier, DirectCast(appelcotis.Tiers, IAdresse))

            Dim cheptel As String = facture.Tiers.FormattedNumeroTiers

            ' The department comes from the contribution's holder number, while the cheptel number
            ' comes from the invoice's holder.
            Dim deptEleveur As Departement = appelcotis.NumeroTiers.ToDepartement()

            With e.Document

                If e.ModeEdition = ModeEditionDocument.Duplicata Then
                    .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString())
                Else
                    .FormFieldSetValue("DtEdition", DateTime.Now.ToShortDateString())
                End If

                .FormFieldSetValue("Cheptel", cheptel)

                .FormFieldSetValue("NomEleveur", adresseCour.Destinataire1)
                .FormFieldSetValue("Adresse", adresseCour.AdresseSeuleFormatted.ToPrintString())
                .FormFieldSetValue("CPVille", adresseCour.CodePostalCommune)

                ' Optional paragraphs are numbered from 4, and the counter grows by one for each
                ' paragraph added before the next. Example: a Dept67 holder without electronic
                ' notification gets the livestock book as paragraph 4, so the direct-debit
                ' paragraph becomes 5; otherwise that paragraph is 4.
                Dim compteurParagraphe As Integer = 4
                Dim libelleAppelCotis As String = String.Empty

                ' Type F quotes the payment deadline, and type P quotes the debit date of the
                ' billing request. Any other type leaves the text empty, which clears the field.
                If appelcotis.TypeFacture = "F" Then
                    libelleAppelCotis = ("L’appel de cotisation bovine 2010, à régler avant le {0}, " _
                                      + "sur lequel les modifications suivantes ont été apportées par rapport à l’an dernier :") _
                                         .ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString())

                ElseIf appelcotis.TypeFacture = "P" Then
                    libelleAppelCotis = ("L'avis de prélèvement de votre cotisation bovine 2010, dont la somme sera prélevée sur votre compte le {0} " _
                                      + "et sur lequel les modifications suivantes ont été apportées par rapport à l’an dernier :") _
                                         .ToFormatInvariant(facture.DemandeFacturation.DateReglement.ToShortDateString())
                End If

                .FormFieldSetValue("LibelleAppelCotis", libelleAppelCotis)

                Dim paraComplement1 As String = String.Empty
                ' Only Dept67 holders can get the livestock-book paragraph and the INT marker.
                ' Electronic subscribers get the marker but not the paragraph.
                If deptEleveur = Departement.Dept67 Then
                    If appelcotis.AdherantNotificationElectronique Then

                        .FormFieldSetValue("EstInternet", " - INT")
                        paraComplement1 = String.Empty

                    Else
                        .FormFieldSetValue("EstInternet", String.Empty)

                        paraComplement1 = ("{0}." & vbTab & "Votre livre des bovins pour 2009.").ToFormatInvariant(compteurParagraphe)
                        compteurParagraphe += 1
                    End If
                Else
                    .FormFieldSetValue("EstInternet", String.Empty)
                End If

                ' Stays True unless an active direct-debit adhesion with the same organisme code
                ' as the contribution is found. When the invoice is already a direct debit,
                ' neither text is built.
                Dim autorisationPrel As Boolean = True
                Dim libCompPrel As String = String.Empty
                Dim libCompNoPrel As String = String.Empty

                If Not facture.EstPrelevement Then
                    Dim listePrel As AdhesionPrelAutoCollection = AdhesionPrelAutoCollection.Load(appelcotis.Tiers)
                    If listePrel IsNot Nothing AndAlso listePrel.Count > 0 Then
                        For Each prel As Objets.AdhesionPrelAuto In listePrel

                            If prel.EstActif And prel.CodeOrganisme = appelcotis.CodeOrganisme Then
                                autorisationPrel = False
                                Exit For
                            End If
                        Next
                    End If

                    If autorisationPrel Then
                        ' The direct-debit offer appears only when the invoice's TTC net is at
                        ' least 100. For example, 99.99 gives no extra paragraph and 100.00 gives
                        ' one. The format puts the date in {0} and the paragraph number in {1}.
                        If facture.Net.Ttc >= 100D Then

                            libCompPrel = ("{1}." & vbTab & "Une autorisation de prélèvement, à retourner à la place de votre règlement " _
                                        + "avant le {0}, si vous souhaitez bénéficier de ce mode de paiement et " _
                                        + "de ses avantages (remise de 3 % sur votre cotisation).").ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString(), compteurParagraphe)
                            libCompNoPrel = String.Empty

                        Else
                            libCompPrel = String.Empty
                            libCompNoPrel = String.Empty

                        End If

                    Else
                        ' This text is split across two fields, A and B. The second part quotes a
                        ' date 15 days before the payment deadline.
                        libCompPrel = ("{0}." & vbTab & "A l'automne 2009, vous avez choisi de ne pas demander l'extension du prélèvement " _
                                    + "automatique à l'Identification Bovine. Vous pouvez néanmoins revenir sur votre choix " _
                                    + "et bénéficier du prélèvement automatique").ToFormatInvariant(compteurParagraphe)
                        libCompNoPrel = ("et de la remise de 3 % sur cette cotisation. Si tel est le cas, " _
                                        + "merci de nous contacter au 01.23.45.67.89 avant le {0}.") _
                                            .ToFormatInvariant((facture.DateLimitePaiement.AddDays(-15)).ToShortDateString())
                    End If
                End If

                ' The four cases shift the filled texts into the first slots. A lone direct-debit
                ' text moves into Complement1 together with its B part. A lone livestock-book
                ' paragraph uses Complement1A only, and the unused slots are cleared.
                If Not String.IsNullOrEmpty(paraComplement1) And Not String.IsNullOrEmpty(libCompPrel) Then
                    .FormFieldSetValue("Complement1A", paraComplement1)
                    .FormFieldSetValue("Complement1B", String.Empty)
                    .FormFieldSetValue("Complement2A", libCompPrel)
                    .FormFieldSetValue("Complement2B", libCompNoPrel)

                ElseIf String.IsNullOrEmpty(paraComplement1) And Not String.IsNullOrEmpty(libCompPrel) Then
                    .FormFieldSetValue("Complement1A", libCompPrel)
                    .FormFieldSetValue("Complement1B", libCompNoPrel)
                    .FormFieldSetValue("Complement2A", String.Empty)
                    .FormFieldSetValue("Complement2B", String.Empty)

                ElseIf Not String.IsNullOrEmpty(paraComplement1) And String.IsNullOrEmpty(libCompPrel) Then
                    .FormFieldSetValue("Complement1A", paraComplement1)
                    .FormFieldSetValue("Complement1B", String.Empty)
                    .FormFieldSetValue("Complement2A", String.Empty)
                    .FormFieldSetValue("Complement2B", String.Empty)

                ElseIf String.IsNullOrEmpty(paraComplement1) And String.IsNullOrEmpty(libCompPrel) Then
                    .FormFieldSetValue("Complement1A", String.Empty)
                    .FormFieldSetValue("Complement1B", String.Empty)
                    .FormFieldSetValue("Complement2A", String.Empty)
                    .FormFieldSetValue("Complement2B", String.Empty)
                End If

            End With

            Return
        End Sub
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Objets.Cotisation, WordDocument))

            MyBase.OnDocumentResetWrittenData(e)

            ' Marks every reset as handled once the base reset has run, whatever the mode or year.
            e.Handled = True

        End Sub
#End Region

    End Class

End Namespace
