' Builds a Word recap of a bovine levy call for each Cotisation by filling named form fields in a
' template picked from the year and template number. The base class calls OnLoadingDocuments to
' choose the template file and then OnDocumentBeginWriteData for each cotisation, which sends 2009
' work to Write2009 and 2010 work to Write2010. For 2009, Write2009 also decides whether a
' cotisation belongs to this instance's template and cancels it if not. Both writers load the
' previous year's CalculUbe data, and return False after a critical message when it is missing.
' The year and template number are fixed at construction and drive the description, the template
' path and the writing.
Imports GallaTor.Extensions
Imports Lordaren.Core.Editions
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Office.Interop
Imports GallaTor.UI.Core
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Statistiques

Namespace Editions.Documents.Quarelia

    ''' <summary>
    ''' Only the years 2009 and 2010 produce output. Every other year yields an error description,
    ''' no template choice and no written fields.
    ''' </summary>
    Friend NotInheritable Class Doc_Recap_Cotis_Bovine_Quarelia
        Inherits LordarenWordDocument(Of Cotisation)


#Region " Attributs "
        ''' <summary>
        ''' Never Nothing after construction because the constructor checks it. It is compared with
        ''' the integer literals 2009 and 2010 throughout.
        ''' </summary>
        Private ReadOnly _Annee As Annee
        ''' <summary>
        ''' Chooses among five 2009 templates. The 2010 path never reads it.
        ''' </summary>
        Private ReadOnly _NumModele As NumeroModeleDocument
#End Region

#Region " Constructeur "
        ''' <summary>
        ''' Initialise une nouvelle instance d'une Edition de type
        ''' </summary>
        ''' <param name="annee">Année de cotisation traitée</param>
        ''' <param name="nombreExemplaires">Nombre d'exemplaires devant être imprimés</param>
        Public Sub New(ByVal nombreExemplaires As Int32, ByVal annee As Annee)
            ' With Invalide, no 2009 branch matches: Description returns the error text, no
            ' template is set and Write2009 cancels every cotisation. A 2010 instance built this
            ' way works normally.
            Me.New(nombreExemplaires, annee, NumeroModeleDocument.Invalide)
        End Sub

        ''' <summary>
        ''' Initialise une nouvelle instance d'une Edition de type 
        ''' spécial 67/68 2009
        ''' </summary>
        ''' <param name="annee">Année de cotisation traitée</param>
        ''' <param name="numModele">
        ''' Numéro du modèle de document à utiliser.
        ''' </param>
        ''' <param name="nombreExemplaires">Nombre d'exemplaires devant être imprimés</param>
        Public Sub New(ByVal nombreExemplaires As Int32, ByVal annee As Annee, _
                       ByVal numModele As NumeroModeleDocument)
            ' The base constructor runs before the null check, so it also runs when annee is
            ' Nothing.
            MyBase.New(nombreExemplaires)

            ' A Nothing year would break every later comparison, so it is rejected here.
            If annee Is Nothing Then Throw New ArgumentNullException("annee")
            _Annee = annee

            ' The template number is stored without validation. An unlisted value only shows up
            ' later as the error description or as cancelled documents.
            _NumModele = numModele

        End Sub
#End Region

#Region " Propriétés "
        ''' <summary>
        ''' For 2009, each of the five templates maps to a label prefixed 67 or 68 with the
        ''' four-digit year. For example, year 2009 with FactureInterne gives "68 - Récapitulatif -
        ''' Appel Cotisation Bovine - Année 2009". For 2010 the template number is ignored.
        ''' </summary>
        Public Overrides ReadOnly Property Description() As String
            Get
                Select Case _Annee
                    Case 2009
                        If _NumModele = NumeroModeleDocument.RelevePreleveSansRemise Then
                            Return "67 - Récapitulatif - Appel Cotisation Bovine - Année {0} (Avec remise N98)".ToFormatInvariant(_Annee.Notation4Chiffres)
                        ElseIf _NumModele = NumeroModeleDocument.RelevePreleveAvecRemise Then
                            Return "67 - Récapitulatif - Appel Cotisation Bovine - Année {0} (Sans remise N98)".ToFormatInvariant(_Annee.Notation4Chiffres)
                        ElseIf _NumModele = NumeroModeleDocument.FactureInterne Then
                            Return "68 - Récapitulatif - Appel Cotisation Bovine - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
                        ElseIf _NumModele = NumeroModeleDocument.ListeLiberee Then
                            Return "68 - Récapitulatif - Appel Cotisation Bovine - Année {0} (C.V.O Seule)".ToFormatInvariant(_Annee.Notation4Chiffres)
                        ElseIf _NumModele = NumeroModeleDocument.Modele5 Then
                            Return "67 - Récapitulatif - Appel Cotisation Bovine - Année {0} (C.V.O Seule)".ToFormatInvariant(_Annee.Notation4Chiffres)
                        Else
                            Return "!! ERROR !!"
                        End If
                    Case 2010
                        Return "Récapitulatif - Appel Cotisation Bovine - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
                    Case Else
                        Return "!! ERROR !!"
                End Select
            End Get
        End Property
#End Region

#Region " Evènements "
        ''' <summary>
        ''' The base handler runs first and the argument is checked afterwards. Every path is built
        ''' under ModeleDirectory. When the year or template matches no branch, e.ModeleFileName
        ''' keeps whatever value it already had.
        ''' </summary>
        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            If _Annee = 2009 Then
                If _NumModele = NumeroModeleDocument.RelevePreleveSansRemise Then
                    'Propose directement le modèle pour le prélèvement N°2
                    e.ModeleFileName = String.Concat(ModeleDirectory, "\Cotisation\2009\COTIS_DALROLOR_67_Récap Cotis 2009.doc")
                ElseIf _NumModele = NumeroModeleDocument.RelevePreleveAvecRemise Then
                    e.ModeleFileName = String.Concat(ModeleDirectory, "\Cotisation\2009\COTIS_DALROLOR_67_Récap Cotis 2009 sans remise N98.doc")
                ElseIf _NumModele = NumeroModeleDocument.FactureInterne Then
                    e.ModeleFileName = String.Concat(ModeleDirectory, "\Cotisation\2009\COTIS_DALROLOR_68_Récap Cotis 2009.doc")
                ElseIf _NumModele = NumeroModeleDocument.ListeLiberee Then
                    e.ModeleFileName = String.Concat(ModeleDirectory, "\Cotisation\2009\COTIS_DALROLOR_68_Récap Cotis 2009 - CVO Seule.doc")
                ElseIf _NumModele = NumeroModeleDocument.Modele5 Then
                    e.ModeleFileName = String.Concat(ModeleDirectory, "\Cotisation\2009\COTIS_DALROLOR_67_Récap Cotis 2009 - CVO Seule.doc")
                End If
            ElseIf _Annee = 2010 Then
                ' A single 2010 template serves every template number.
                e.ModeleFileName = String.Concat(ModeleDirectory, "\Cotisation\2010\COTIS_DALROLOR_Récap Cotis 2010.doc")
            End If
        End Sub

        ''' <summary>
        ''' Picks the writer for the year and stores its result in e.Handled. For years other than
        ''' 2009 and 2010, Handled is left as the base set it and nothing is written here.
        ''' </summary>
        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' In archiving mode the document is both cancelled and marked handled, so no field is
            ' filled.
            If e.ModeEdition = ModeEditionDocument.Archivage Then
                e.Cancel = True
                e.Handled = True
            Else
                If _Annee = 2009 Then
                    ' Write2009 returns True both when it writes and when it cancels an ineligible
                    ' cotisation. It returns False only when the UBE data cannot be loaded.
                    e.Handled = Write2009(e)
                ElseIf _Annee = 2010 Then
                    e.Handled = Write2010(e)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Each cotisation fits exactly one 2009 template, decided by department and flags. If this
        ''' instance's template is not that one, the method cancels the document and reports it
        ''' handled, so running one instance per template number puts each cotisation into at most
        ''' one output. Eligible cotisations jump to the writing block, which fills the sections
        ''' that apply to the current template.
        ''' </summary>
        Private Function Write2009(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) As Boolean
            Dim co As Cotisation = e.DataEntity
            Dim fa As Facture = co.Facture
            Dim tc As TypeCotisation = co.TypeCotisation

            'Récupère les données d'UBE de la cotisation
            Dim cu As CalculUbe = CalculUbe.Load(New IdentifiantCheptel(co.NumeroTiers), co.Annee - 1)

            ' The UBE data loaded just above is for co.Annee - 1, so a 2009 cotisation reads 2008
            ' figures. It may be Nothing, which is checked only after the other fields have been
            ' written.
            Dim numeroCheptel As String = fa.Tiers.FormattedNumeroTiers
            ' Reused as a scratch buffer, first for the bovine-book text and then for the rebate
            ' text.
            Dim numeroT As String = String.Empty
            ' The department comes from the tiers number. It selects both the eligibility table
            ' and the contact sentence.
            Dim dep As Departement = co.NumeroTiers.ToDepartement

            'Echaffaudage pour le 2009
            Select Case dep
                ' In DalteRio, a cotisation with the bovine flat rate goes to Modele5. Without it,
                ' a cotisation with an N98 refund goes to RelevePreleveSansRemise, and the rest go
                ' to RelevePreleveAvecRemise.
                Case Departement.DalteRio
                    If co.AvecForfaitBovins Then
                        If _NumModele = NumeroModeleDocument.Modele5 Then GoTo EcrireDocGrosFormulaire
                    Else
                        If co.AvecRemboursementN98 Then
                            If _NumModele = NumeroModeleDocument.RelevePreleveSansRemise Then GoTo EcrireDocGrosFormulaire
                        Else
                            If _NumModele = NumeroModeleDocument.RelevePreleveAvecRemise Then GoTo EcrireDocGrosFormulaire
                        End If
                    End If

                ' In every other department, the flat-rate case and the case without a bovine
                ' count both go to ListeLiberee. Only non-flat-rate cotisations with a bovine
                ' count go to FactureInterne.
                Case Else
                    'Si la personne bénéficie du forfait, c'est le modèle 68 CVO seule
                    If co.AvecForfaitBovins Then
                        If _NumModele = NumeroModeleDocument.ListeLiberee Then GoTo EcrireDocGrosFormulaire
                    Else
                        If co.AvecNombreBovins Then
                            If _NumModele = NumeroModeleDocument.FactureInterne Then GoTo EcrireDocGrosFormulaire
                        Else
                            If _NumModele = NumeroModeleDocument.ListeLiberee Then GoTo EcrireDocGrosFormulaire
                        End If
                    End If

            End Select

            'Si ce n'est pas le bon modèle on passe sa route
            e.Cancel = True
            ' A mismatch is not an error: Cancel skips this document and True marks it handled.
            Return True

' Reached only through the GoTo statements in the eligibility checks above.
EcrireDocGrosFormulaire:
            With e.Document
                .FormFieldSetValue("Cheptel", numeroCheptel)

                ' The bovine-book explanation is written only for the two 67 levy-statement
                ' templates.
                If _NumModele = NumeroModeleDocument.RelevePreleveSansRemise Or _
                   _NumModele = NumeroModeleDocument.RelevePreleveAvecRemise Then

                    If Not co.AdherantNotificationElectronique Then
                        'Cas du cheptel standard n'ayant aucune notif electronique
                        numeroT = "En raison d’un retard lié à la mise en place de cet appel de cotisation, nous avons " & _
                                  "préféré éditer le livre des bovins dès le {0} et vous le faire parvenir avec " & _
                                  "l’appel de cotisation du G.D.S."
                        ' The edition date comes from ToShortDateString, so it follows the current
                        ' culture's short date pattern even though the sentence is formatted
                        ' invariantly.
                        .FormFieldSetValue("InfoLivreHorsInt", numeroT.ToFormatInvariant(co.DateEditionLivreBovin.ToShortDateString))

                        .FormFieldSetValue("InfoLivreHorsInt2", "Le nombre de bovins pris en compte" & _
                                                                " est donc le même que sur le livre des bovins, soit :")

                    Else
                        'Cas du cheptel passé en notif électronique l'année passée
                        .FormFieldSetValue("InfoLivreHorsInt", "En tant qu'abonné à la notification par internet, vous n'avez " & _
                                                               "pas reçu le livre des bovins 2008, néanmoins, vous pouvez le " & _
                                                               "demander sur le coupon à retourner avec l'appel de cotisation.")
                        .FormFieldSetValue("InfoLivreHorsInt2", "Le chiffre pris en compte est de :")
                    End If

                End If

                'Pas pour les modèles CVO seule
                If Not _NumModele = NumeroModeleDocument.ListeLiberee And Not _NumModele = NumeroModeleDocument.Modele5 Then
                    ' The two CVO-only templates (ListeLiberee and Modele5) skip the bovine count
                    ' and the whole movement block. They receive only the herd number and the UBE
                    ' figures.
                    .FormFieldSetValue("NbBovins", co.NombreBovins.ToNumberString(0))
                End If

                ' Same template test as above. It guards the paper/electronic movement counts, the
                ' rates, the rebate text and the contact text.
                If Not _NumModele = NumeroModeleDocument.ListeLiberee And Not _NumModele = NumeroModeleDocument.Modele5 Then
                    .FormFieldSetValue("NbPapier", co.NombreMouvementPapier.ToNumberString)
                    .FormFieldSetValue("NbElectronique", co.NombreMouvementElectronique.ToNumberString)
                    ' When no purchases are ignored, the field is set to an empty string rather
                    ' than left untouched.
                    If co.NombreMouvementIgnore > 0 Then
                        .FormFieldSetValue("InfoNbIgnore", ("+ {0} achats d’animaux étrangers " & _
                                                            "ignorés dans le calcul du taux.").ToFormatInvariant(co.NombreMouvementIgnore))
                    Else
                        .FormFieldSetValue("InfoNbIgnore", "")
                    End If

                    ' These are display labels. The decisions below use the numeric
                    ' TauxMouvementElectronique.
                    .FormFieldSetValue("TxPapier", co.LibelleTauxMouvementPapier)
                    .FormFieldSetValue("TxElec", co.LibelleTauxMouvementElectronique)

                    'Selon le cas ...
                    'Pas de mouvement électronique
                    If co.TauxMouvementElectronique = 0 Then
                        ' The rebate amount is NombreBovins * 0.2. For example, 150 bovines gives
                        ' 30, shown with the C2 currency format.
                        If co.AdherantNotificationElectronique Then
                            ' ... mais il voulait les faire avant l'appel de cotisation
                            numeroT = ("Avec {0} de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation qui " & _
                                       "aurait représenté {1:C2} HT cette année.").ToFormat(co.LibelleTauxMouvementElectronique, co.NombreBovins * 0.2D)
                        Else
                            'Pas de mouvement électronique => pas de remise
                            numeroT = ("N'étant pas inscrit à un service de déclaration par voie " & _
                                       "électronique, vous ne bénéficiez pas de la remise de cotisation. Cette remise " & _
                                       "aurait représenté {0:C2} HT cette année.").ToFormat(co.NombreBovins * 0.2D)
                        End If

                    ElseIf co.TauxMouvementElectronique > 0 And _
                           co.TauxMouvementElectronique < tc.TauxMinRemiseNotifElectronique / 100 Then
                        ' Reached when the electronic rate is above 0 but below the type's
                        ' minimum, which is stored as a percentage and divided by 100. For
                        ' example, a minimum of 50 becomes 0.5, so a rate of 0.3 lands here. The
                        ' AvecRemiseNotifElectronique flag then decides whether the rebate is
                        ' granted anyway.
                        If co.AvecRemiseNotifElectronique Then
                            'Avec remise
                            numeroT = ("Malgré seulement {0} de notifications saisies par internet," & _
                                       " vous bénéficiez exceptionnellement de la réduction de cotisation qui représente {1:C2} HT cette année.").ToFormat(co.LibelleTauxMouvementElectronique, co.NombreBovins * 0.2D)
                        Else
                            'Sans remise
                            numeroT = ("Avec {0} de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation qui" & _
                                       " aurait représenté {1:C2} HT cette année.").ToFormat(co.LibelleTauxMouvementElectronique, co.NombreBovins * 0.2D)
                        End If

                    ElseIf co.TauxMouvementElectronique >= tc.TauxMinRemiseNotifElectronique / 100 Then
                        'Remise
                        numeroT = ("Avec {0} de notifications saisies par internet," & _
                                   " vous bénéficiez de la réduction de cotisation qui représente {1:C2} HT cette année.").ToFormat(co.LibelleTauxMouvementElectronique, co.NombreBovins * 0.2D)
                    End If

                    ' Written for every eligible non-CVO template, including the Facture and
                    ' RelevePreleve variants.
                    .FormFieldSetValue("InfoRemise", numeroT)

                    ' The contact text exists only for DalteRio and Haut-Rhin. For other
                    ' departments with no online movements the field is left untouched.
                    If co.NombreMouvementElectronique = 0 Then
                        If dep = Departement.DalteRio Then
                            .FormFieldSetValue("InfoContactNotifElec", "Si la réalisation de vos déclarations de mouvements par voie électronique vous intéresse, vous pouvez nous contacter au 01.02.03.04.05 pour plus de renseignements.")
                        ElseIf dep = Departement.Haut_Rhin Then
                            .FormFieldSetValue("InfoContactNotifElec", "Si la réalisation de vos déclarations de mouvements par voie électronique vous intéresse, vous pouvez nous contacter au 01.02.03.04.06 pour plus de renseignements.")
                        End If
                    Else
                        ' Any electronic movement clears the contact sentence in every department.
                        .FormFieldSetValue("InfoContactNotifElec", "")
                    End If
                End If



                ' The N98 refund figures apply only to RelevePreleveSansRemise, which eligibility
                ' limits to DalteRio cotisations with an N98 refund and no flat rate. The
                ' franchise is shown with a leading minus and no decimals, for example 5 becomes
                ' "- 5".
                If _NumModele = NumeroModeleDocument.RelevePreleveSansRemise Then
                    .FormFieldSetValue("NbTotalN98", co.NombreTotalN98.ToNumberString(0))
                    .FormFieldSetValue("Franchise", "- {0:N0}".ToFormat(tc.FranchiseRemboursementN98))
                    .FormFieldSetValue("NbRemiseN98", co.NombreRemboursementN98.ToNumberString(0))
                End If

                ' Without UBE data, the fields already set stay in the document, a critical
                ' message names the herd, and False is returned. OnDocumentBeginWriteData stores
                ' that False in e.Handled.
                If cu Is Nothing Then
                    UserMessage.MessageCritical("Erreur chargement C.V.O", _
                            "Aucune donnée C.V.O détaillée n'a pu être chargée " & _
                            "pour le cheptel {0}.", numeroCheptel)
                    Return False
                Else
                    ' The day counts are written unformatted. The averages below divide them by
                    ' 365.25 to give animals present on average over a year.
                    .FormFieldSetValue("NbJVache", cu.NombreJoursVache.ToNumberString)
                    .FormFieldSetValue("NbJGenisse", cu.NombreJoursGenisse.ToNumberString)
                    .FormFieldSetValue("NbJMale", cu.NombreJoursMale.ToNumberString)

                    ' For example, 730.5 cow-days / 365.25 gives 2.00 average cows.
                    .FormFieldSetValue("MoyVache", (cu.NombreJoursVache / 365.25).ToNumberString(2))
                    .FormFieldSetValue("MoyGenisse", (cu.NombreJoursGenisse / 365.25).ToNumberString(2))
                    .FormFieldSetValue("MoyMale", (cu.NombreJoursMale / 365.25).ToNumberString(2))

                    .FormFieldSetValue("UbeVache", cu.UbeVache.ToNumberString(2))
                    .FormFieldSetValue("UbeAutre", cu.UbeAutresBovins.ToNumberString(2))
                    ' The same total goes into two template fields, UbeTotal and UbeTotal2.
                    .FormFieldSetValue("UbeTotal", (cu.UbeVache + cu.UbeAutresBovins).ToNumberString(2))
                    .FormFieldSetValue("UbeTotal2", (cu.UbeVache + cu.UbeAutresBovins).ToNumberString(2))

                End If
            End With

            ' Reached only after a successful write of an eligible cotisation.
            Return True
        End Function

        ''' <summary>
        ''' Shared because it reads no instance state. There is no eligibility filter, so every
        ''' cotisation is written with the full movement and UBE sections. The bovine count uses two
        ''' decimals here, unlike the integer display in 2009, and there is no bovine-book or N98
        ''' section.
        ''' </summary>
        Private Shared Function Write2010(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) As Boolean
            Dim co As Cotisation = e.DataEntity
            Dim fa As Facture = co.Facture
            Dim tc As TypeCotisation = co.TypeCotisation

            'Récupère les données d'UBE de la cotisation
            Dim cu As CalculUbe = CalculUbe.Load(New IdentifiantCheptel(co.NumeroTiers), co.Annee - 1)


            Dim numeroCheptel As String = fa.Tiers.FormattedNumeroTiers
            Dim numeroT As String = String.Empty
            Dim dep As Departement = co.NumeroTiers.ToDepartement

            With e.Document

                .FormFieldSetValue("Cheptel", numeroCheptel)
                ' The N2 format gives, for example, 12 bovines as 12 with two decimal places, with
                ' separators from the formatting culture.
                .FormFieldSetValue("NbBovins", "{0:N2}".ToFormat(co.NombreBovins))

                .FormFieldSetValue("NbPapier", co.NombreMouvementPapier.ToNumberString)
                .FormFieldSetValue("NbElectronique", co.NombreMouvementElectronique.ToNumberString)
                ' Same rule as in 2009: when no foreign purchases are ignored, the field is set to
                ' an empty string.
                If co.NombreMouvementIgnore > 0 Then
                    .FormFieldSetValue("InfoNbIgnore", ("+ {0} achats d’animaux étrangers ignorés" & _
                                                        " dans le calcul du taux.").ToFormatInvariant(co.NombreMouvementIgnore))
                Else
                    .FormFieldSetValue("InfoNbIgnore", "")
                End If

                .FormFieldSetValue("TxPapier", co.LibelleTauxMouvementPapier)
                .FormFieldSetValue("TxElec", co.LibelleTauxMouvementElectronique)

                'Selon le cas ...
                If co.TauxMouvementElectronique = 0 Then
                    ' When no rebate applies, the 2010 texts quote the fixed 0,20 € per bovine
                    ' instead of computing a total. Computed amounts appear only where the rebate
                    ' is granted.
                    If co.AdherantNotificationElectronique Then
                        'Pas de mouvement électronique mais il voulait les faire avant l'appel de cotisation
                        numeroT = ("Avec {0} de notifications saisies par internet," & _
                                   " vous ne bénéficiez pas de la réduction de cotisation de 0,20" & _
                                   " € HT par bovin.").ToFormat(co.LibelleTauxMouvementElectronique)
                    Else
                        'Pas de mouvement électronique => pas de remise
                        numeroT = "N'étant pas inscrit à un service de déclaration par voie électronique, vous ne bénéficiez pas de la remise de cotisation. Cette remise représente 0,20 € HT par bovin cette année."
                    End If
                ElseIf co.TauxMouvementElectronique > 0 And _
                co.TauxMouvementElectronique < tc.TauxMinRemiseNotifElectronique / 100 Then
                    ' Below-threshold case, using the same percentage-to-fraction comparison as
                    ' 2009. The flag can still grant the rebate, which is then computed as
                    ' NombreBovins * 0.2.
                    If co.AvecRemiseNotifElectronique Then
                        'Avec remise
                        numeroT = ("Malgré seulement {0} de notifications" & _
                                   " saisies par internet, vous bénéficiez exceptionnellement " & _
                                   "de la réduction de cotisation qui représente {1:C2} HT cette année.").ToFormat(co.LibelleTauxMouvementElectronique, co.NombreBovins * 0.2D)
                    Else
                        numeroT = ("Avec {0} de notifications saisies par" & _
                                   " internet, vous ne bénéficiez pas de la réduction de cotisation de 0,20 € HT par bovin cette année.").ToFormat(co.LibelleTauxMouvementElectronique)
                    End If
                ElseIf co.TauxMouvementElectronique >= tc.TauxMinRemiseNotifElectronique / 100 Then
                    ' At or above the threshold the rebate always applies. For example, a rate of
                    ' 0.5 against a minimum of 50 qualifies.
                    numeroT = ("Avec {0} de notifications saisies par" & _
                               " internet, vous bénéficiez de la réduction de cotisation qui représente {1:C2} HT cette année.").ToFormat(co.LibelleTauxMouvementElectronique, co.NombreBovins * 0.2D)
                End If

                ' The rebate sentence chosen above is written to InfoRemise.
                .FormFieldSetValue("InfoRemise", numeroT)

                ' Same contact-sentence rule as 2009: only the two listed departments get text
                ' when there are no electronic movements, and any electronic movement clears the
                ' field.
                If co.NombreMouvementElectronique = 0 Then
                    If dep = Departement.DalteRio Then
                        .FormFieldSetValue("InfoContactNotifElec", "Si la réalisation de vos déclarations de mouvements par voie électronique vous intéresse, vous pouvez nous contacter au 01.02.03.04.05 pour plus de renseignements.")
                    ElseIf dep = Departement.Haut_Rhin Then
                        .FormFieldSetValue("InfoContactNotifElec", "Si la réalisation de vos déclarations de mouvements par voie électronique vous intéresse, vous pouvez nous contacter au 01.02.03.04.06 pour plus de renseignements.")
                    End If
                Else
                    .FormFieldSetValue("InfoContactNotifElec", "")
                End If

                ' Missing UBE data leaves the fields written so far in place and returns False.
                If cu Is Nothing Then
                    UserMessage.MessageCritical("Erreur chargement C.V.O", _
                            "Aucune donnée C.V.O détaillée n'a pu être chargée " & _
                            "pour le cheptel {0}.", numeroCheptel)
                    Return False
                Else
                    .FormFieldSetValue("NbJVache", cu.NombreJoursVache.ToNumberString)
                    .FormFieldSetValue("NbJGenisse", cu.NombreJoursGenisse.ToNumberString)
                    .FormFieldSetValue("NbJMale", cu.NombreJoursMale.ToNumberString)

                    ' Averages are day counts divided by 365.25, rounded to two decimals.
                    .FormFieldSetValue("MoyVache", (cu.NombreJoursVache / 365.25).ToNumberString(2))
                    .FormFieldSetValue("MoyGenisse", (cu.NombreJoursGenisse / 365.25).ToNumberString(2))
                    .FormFieldSetValue("MoyMale", (cu.NombreJoursMale / 365.25).ToNumberString(2))

                    .FormFieldSetValue("UbeVache", cu.UbeVache.ToNumberString(2))
                    .FormFieldSetValue("UbeAutre", cu.UbeAutresBovins.ToNumberString(2))
                    ' The total of cow UBE and other-bovine UBE feeds two template fields.
                    .FormFieldSetValue("UbeTotal", (cu.UbeVache + cu.UbeAutresBovins).ToNumberString(2))
                    .FormFieldSetValue("UbeTotal2", (cu.UbeVache + cu.UbeAutresBovins).ToNumberString(2))

                End If

            End With

            Return True
        End Function

        ''' <summary>
        ''' Calls the base handler and then only marks the reset as handled. No form field is
        ''' cleared here.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub

#End Region

    End Class

End Namespace
