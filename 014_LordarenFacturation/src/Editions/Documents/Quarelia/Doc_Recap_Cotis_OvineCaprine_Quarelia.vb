' Fills the Word recap of the 2009 sheep and goat contribution call for one Cotisation, using one
' of two templates picked by the model number given at construction. The year and model fixed in
' the constructor drive every step. Description names the edition, OnLoadingDocuments points at
' the matching template, and OnDocumentBeginWriteData hands the entity to Write2009. Write2009
' fills the form fields only when the holding's department matches the model, and otherwise
' cancels the document for that entity. Any year other than 2009 gets an error description, no
' template path and no write.
Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets

Namespace Editions.Documents.Quarelia

    Friend NotInheritable Class Doc_Recap_Cotis_OvineCaprine_Quarelia
        Inherits LordarenWordDocument(Of Cotisation)

        ''' <summary>
        ''' Year fixed at construction; only 2009 has a description, a template and a writer in this
        ''' class.
        ''' </summary>
        Private ReadOnly _Annee As Annee
        ''' <summary>
        ''' Chooses between the two 2009 templates and, in Write2009, which holdings are written:
        ''' DalteRio holdings go with SansCieDeforestation, all others with AvecCieDeforestation.
        ''' </summary>
        Private ReadOnly _NumModele As NumeroModeleDocument

        Public Sub New(nombreExemplaires As Integer, annee As Annee, numModele As NumeroModeleDocument)
            MyBase.New(nombreExemplaires)

            ' A missing year is rejected at once because every later step compares against it; the
            ' model number is stored unchecked.
            If annee Is Nothing Then
                Throw New ArgumentNullException(NameOf(annee))
            Else
                _Annee = annee
                _NumModele = numModele
            End If
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                ' Any year or model outside the two 2009 cases falls through to the error text
                ' below.
                If _Annee = 2009 Then
                    If _NumModele = NumeroModeleDocument.SansCieDeforestation Then
                        Return "67 - Récapitulatif - Appel Cotisation Ovine/Caprine - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
                    ElseIf _NumModele = NumeroModeleDocument.AvecCieDeforestation Then
                        Return "68 - Récapitulatif - Appel Cotisation Ovine/Caprine - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
                    End If
                End If

                Return "!! ERROR !!"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)

            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            ' For other years or models ModeleFileName keeps whatever value the base call left.
            If _Annee = 2009 Then
                If _NumModele = NumeroModeleDocument.SansCieDeforestation Then
                    e.ModeleFileName = ModeleDirectory & "\Cotisation\2009\COTIS_DALROLOR_67_Récap Cotis 2009 Ovins Caprins.doc"
                ElseIf _NumModele = NumeroModeleDocument.AvecCieDeforestation Then
                    e.ModeleFileName = ModeleDirectory & "\Cotisation\2009\COTIS_DALROLOR_68_Récap Cotis 2009 Ovins Caprins.doc"
                End If
            End If
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)

            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            ' In Editer_fichier mode nothing is written: the write is both cancelled and marked
            ' handled.
            If e.ModeEdition = ModeEditionDocument.Editer_fichier Then
                e.Cancel = True
                e.Handled = True
            Else
                If _Annee = 2009 Then
                    e.Handled = Write2009(e)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Always returns True, so the caller marks the write handled whether the fields were
        ''' filled or the entity was skipped through e.Cancel.
        ''' </summary>
        Private Function Write2009(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) As Boolean
            Dim cotis = e.DataEntity
            Dim numCheptel As String
            Dim str As String

            numCheptel = cotis.Facture.Tiers.FormattedNumeroTiers
            ' The If operator picks the model this holding needs: a DalteRio holding passes only
            ' with SansCieDeforestation, and any other department only with AvecCieDeforestation.
            ' A DalteRio holding under AvecCieDeforestation fails the test and is cancelled below.
            If If(cotis.NumeroTiers.ToDepartement = Departement.DalteRio,
                  _NumModele = NumeroModeleDocument.SansCieDeforestation,
                  _NumModele = NumeroModeleDocument.AvecCieDeforestation) Then
                With e.Document
                    .FormFieldSetValue("Cheptel", numCheptel)
                    .FormFieldSetValue("Annee1", cotis.Annee.Notation4Chiffres)
                    .FormFieldSetValue("Annee2", cotis.Annee.Notation4Chiffres)
                    ' Annee3 carries the previous year, so a 2009 cotisation prints 2008 there.
                    .FormFieldSetValue("Annee3", (cotis.Annee - 1).Notation4Chiffres)

                    ' The paragraph takes one of three forms: a flat fee with no census on record,
                    ' a flat fee because the last census has neither breeders nor fattened
                    ' animals, or the UBE detail that follows.
                    If cotis.AvecForfaitCie Then
                        If cotis.AnneeRecensementOC Is Nothing Then
                            str = "A ce jour, aucun recensement ne nous a été transmis pour votre cheptel. Votre C.V.O Equarissage est par conséquent basée sur un forfait de 3,00 € HT."
                        Else
                            str = "A ce jour, le dernier recensement que vous nous avez transmis correspond à l'année {0}. Cependant, ce recensement ne comportant ni reproducteurs, ni animaux engraissés, vous êtes redevable d'un forfait de 3,00 € HT.".ToFormat(cotis.AnneeRecensementOC.Notation4Chiffres)
                        End If
                    Else
                        str = "A ce jour, le dernier recensement que vous nous avez transmis correspond à l'année {0}. Le calcul du nombre d'UBE à partir de ce recensement est détaillé ci-dessous.".ToFormat(cotis.AnneeRecensementOC.Notation4Chiffres)
                    End If

                    .FormFieldSetValue("InfoDernierRec", str)

                    ' Head counts print with no decimals and UBE values with two, sheep first and
                    ' then goats.
                    .FormFieldSetValue("REOVLA", cotis.OvinsLaitReproducteurs.ToNumberString(0))
                    .FormFieldSetValue("REOVVI", cotis.OvinsViandeReproducteurs.ToNumberString(0))
                    .FormFieldSetValue("ENGOVI", cotis.OvinsEngraissesAnneePassee.ToNumberString(0))
                    .FormFieldSetValue("REOV", cotis.TotalOvinsReproducteurs.ToNumberString(0))
                    .FormFieldSetValue("UbeRepOv", cotis.UbeOvinsReproducteurs.ToNumberString(2))
                    .FormFieldSetValue("UbeEngOv", cotis.UbeOvinsEngraissement.ToNumberString(2))
                    .FormFieldSetValue("UbeOvi", cotis.UbeTotalOvins.ToNumberString(2))
                    .FormFieldSetValue("RECALA", cotis.CaprinsLaitReproducteurs.ToNumberString(0))
                    .FormFieldSetValue("RECAVI", cotis.CaprinsViandeReproducteurs.ToNumberString(0))
                    .FormFieldSetValue("ENGCAP", cotis.CaprinsEngraissesAnneePassee.ToNumberString(0))
                    .FormFieldSetValue("RECA", cotis.TotalCaprinsReproducteurs.ToNumberString(0))
                    .FormFieldSetValue("UbeRepCa", cotis.UbeCaprinsReproducteurs.ToNumberString(2))
                    .FormFieldSetValue("UbeEngCa", cotis.UbeCaprinsEngraissement.ToNumberString(2))
                    .FormFieldSetValue("UbeCap", cotis.UbeTotalCaprins.ToNumberString(2))
                End With

                Return True
            End If

            ' Department and model do not match, so this entity is skipped by cancelling, while
            ' the True result still marks the event handled.
            e.Cancel = True
            Return True
        End Function

        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)

            ' Reset only reports the event as handled; no form field is cleared here.
            e.Handled = True
        End Sub

    End Class

End Namespace
