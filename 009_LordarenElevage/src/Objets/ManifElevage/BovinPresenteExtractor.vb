Option Explicit On
Option Strict On
Option Infer Off

Imports System.Data
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Core
Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Objets.Belterex

Namespace Objets.ManifElevage
    ''' <summary>
    ''' Classe permettant l'extraction d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.
    ''' </summary>
    Public NotInheritable Class BovinPresenteExtractor

#Region " Constructeurs "

        Private Sub New()
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Extraction d'un bovin d'après son numéro.
        ''' </summary>
        ''' <param name="evt">Evénement.</param>
        ''' <param name="numBov">Numéro de bovin.</param>
        ''' <returns>Retourn un instance de la classe <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Public Shared Function ExtraireBovin(ByVal evt As Evenement, ByVal numBov As Belterex.IdentifiantBovin) As BovinPresente

            ' Invalid input returns Nothing here instead of throwing, unlike the public Charge
            ' methods.
            If (evt Is Nothing) Then Return Nothing

            If (numBov Is Nothing OrElse Not numBov.IsValid) Then Return Nothing

            Dim bov As New BovinPresente(evt) With {.NumeroBovin = numBov}
            ' Order matters. Identity sets Sexe and RaceSujet, which DetermineCategorie reads.
            ' DetermineCategorie then sets TypePerformanceLaitiere, which decides which milk
            ' performance is loaded.
            ChargeIdentite(bov)
            ChargeDetenteur(bov)
            DetermineCategorie(bov)
            ' Alerts and milk clean-up run only after every field of the record has been filled.
            bov.EvaluateAlertes()
            bov.NettoyerPerfLaitieres()

            Return bov

        End Function

        ''' <summary>
        ''' Assure le rechargement des informations d'identité pour le bovin passé en argument.
        ''' </summary>
        ''' <param name="bov">BovinPresente.</param>
        Public Shared Sub ChargeIdentite(ByRef bov As BovinPresente)

            If (bov Is Nothing) Then Throw New ArgumentNullException("bov")

            If (bov.NumeroBovin Is Nothing OrElse Not bov.NumeroBovin.IsValid) Then Return

            Dim arsBovin As BaseBovin = Bovin.Load(bov.NumeroBovin)
            ' The herd-book is searched first; the Vosgienne data is tried only when no Bovin is
            ' found.
            If (arsBovin Is Nothing) Then arsBovin = BovinVosgienne.Load(bov.NumeroBovin)

            ChargeIdentite(bov, arsBovin)

        End Sub

        ''' <summary>
        ''' Assure le rechargement des informations d'identité pour le bovin passé en argument à l'aide de l'objet BELTEREX passé en argument.
        ''' </summary>
        ''' <param name="bov">BovinPresente.</param>
        ''' <param name="arsBovin">BaseBovin.</param>
        Private Shared Sub ChargeIdentite(ByRef bov As BovinPresente, ByVal arsBovin As BaseBovin)

            If (bov Is Nothing) Then Return

            ' If no animal is found, identity and pedigree are both cleared, so no values from an
            ' earlier load are kept.
            If (arsBovin Is Nothing) Then
                ClearIdentite(bov)
                ClearGenealogie(bov)
                Return
            End If

            bov.DateNaissance = arsBovin.DateNaissance
            bov.Sexe = arsBovin.Sexe
            bov.NomBovin = arsBovin.Nom
            bov.NumeroTravail = arsBovin.NumTravail

            If (arsBovin.Genealogie Is Nothing) Then
                ClearGenealogie(bov)
                Return
            End If
            Dim arsGen As BaseGenealogie = arsBovin.Genealogie

            bov.RaceSujet = arsGen.RaceSujet
            bov.NumeroMere = arsGen.MereGenetique
            bov.NomMere = arsGen.NomMereGenetique
            bov.NumeroPere = arsGen.PereGenetique
            bov.NomPere = arsGen.NomPereGenetique
            bov.NomGrandPereMaternel = arsGen.NomGrandPereMaternel

            ' Chargement des infos de race
            Dim arsGen7 As Genealogie = TryCast(arsGen, Genealogie)
            ' The two genealogy types store the parents' races differently. For Genealogie the
            ' father comes from RacePere; otherwise both races come from CodeRaceInitial1 and
            ' CodeRaceInitial2.
            If (arsGen7 IsNot Nothing) Then
                bov.RacePere = arsGen7.RacePere
                bov.RaceMere = arsGen7.CodeRaceInitial1
            Else
                bov.RaceMere = arsGen.CodeRaceInitial1
                bov.RacePere = arsGen.CodeRaceInitial2
            End If

            ' Pour compatibilité ascendante avec le mode de remplissage de la table SusGenD 
            ' qui contient certaines fois la race de la mère et du père du sujet 
            ' dans les champs CodeRaceInitial1 et CodeRaceInitial2, même si le sujet ou 
            ' ses parents ne sont pas des bovins laitiers.
            If (bov.RacePere Is Nothing AndAlso bov.NumeroPere IsNot Nothing AndAlso bov.NumeroBovin.IsValid) Then
                ' When the father's race is still missing, it is taken from the father's own
                ' genealogy record, looked up with the same two-source fallback.
                Dim genPere As BaseGenealogie = Genealogie.Load(bov.NumeroPere)
                If (genPere Is Nothing) Then genPere = GenealogieVosgienne.Load(bov.NumeroPere)
                If (genPere IsNot Nothing) Then bov.RacePere = genPere.RaceSujet
            End If

            If (bov.RaceMere Is Nothing AndAlso bov.NumeroMere IsNot Nothing AndAlso bov.NumeroBovin.IsValid) Then
                ' The same fallback is used for the mother's race.
                Dim genMere As BaseGenealogie = Genealogie.Load(bov.NumeroMere)
                If (genMere Is Nothing) Then genMere = GenealogieVosgienne.Load(bov.NumeroMere)
                If (genMere IsNot Nothing) Then bov.RaceMere = genMere.RaceSujet
            End If

        End Sub

        ''' <summary>
        ''' Assure la réinitialisation des informations d'identité pour le bovin passé en argument.
        ''' </summary>
        ''' <param name="bov">BovinPresente.</param>
        Private Shared Sub ClearIdentite(ByRef bov As BovinPresente)

            If (bov Is Nothing) Then Return

            bov.DateNaissance = Nothing
            bov.Sexe = Nothing
            bov.NomBovin = String.Empty
            bov.NumeroTravail = String.Empty

        End Sub

        ''' <summary>
        ''' Assure la réinitialisation des informations généalogiques pour le bovin passé en argument.
        ''' </summary>
        ''' <param name="bov">BovinPresente.</param>
        Private Shared Sub ClearGenealogie(ByRef bov As BovinPresente)

            If (bov Is Nothing) Then Return

            bov.RaceSujet = Nothing
            bov.NumeroMere = Nothing
            bov.NomMere = String.Empty
            bov.NumeroPere = Nothing
            bov.NomPere = String.Empty
            bov.NomGrandPereMaternel = String.Empty
            bov.RaceMere = Nothing
            bov.RacePere = Nothing

        End Sub

        ''' <summary>
        ''' Assure le rechargement des informations de détenteur pour le bovin passé en argument.
        ''' </summary>
        ''' <param name="bov">BovinPresente.</param>
        Public Shared Sub ChargeDetenteur(ByRef bov As BovinPresente)

            If (bov Is Nothing OrElse (bov.NumeroBovin Is Nothing OrElse Not bov.NumeroBovin.IsValid)) Then Return

            ' Chargement du détenteur
            Dim mvt As BaseMouvement = bov.GetDernierMouvement()
            ' The keeper is filled only while the last movement has no exit date. An animal that
            ' has left has no current keeper.
            If (mvt IsNot Nothing AndAlso mvt.DateSortie = Nothing) Then
                bov.NumeroTiersDetenteur = mvt.NumeroCheptel
                Dim adr As IAdresse = mvt.CoordonneesCheptel
                If (adr IsNot Nothing) Then
                    bov.NomCheptelDetenteur = adr.Destinataire1
                    bov.Adr1CheptelDetenteur = adr.AdresseVoie
                    bov.Adr2CheptelDetenteur = adr.DistributionSpeciale
                    bov.CodePostalCheptelDetenteur = adr.CodePostal
                    bov.VilleCheptelDetenteur = adr.Commune
                Else
                    bov.NomCheptelDetenteur = String.Empty
                    bov.Adr1CheptelDetenteur = String.Empty
                    bov.Adr2CheptelDetenteur = String.Empty
                    bov.CodePostalCheptelDetenteur = String.Empty
                    bov.VilleCheptelDetenteur = String.Empty
                End If
            Else
                bov.NumeroTiersDetenteur = Nothing
                bov.NomCheptelDetenteur = String.Empty
                bov.Adr1CheptelDetenteur = String.Empty
                bov.Adr2CheptelDetenteur = String.Empty
                bov.CodePostalCheptelDetenteur = String.Empty
                bov.VilleCheptelDetenteur = String.Empty
            End If

        End Sub

        ''' <summary>
        ''' Assure la déduction de la catégorie pour le bovin spécifié.
        ''' </summary>
        ''' <param name="bov">BovinPresente.</param>
        Public Shared Sub DetermineCategorie(ByRef bov As BovinPresente)

            If (bov Is Nothing) Then Throw New ArgumentNullException("bov")
            If (bov.NumeroBovin Is Nothing OrElse Not bov.NumeroBovin.IsValid) Then Return

            ' Détermination de la catégorie
            Dim lactEnCours As Belterex.BaseLactation = bov.GetLactationEnCours()

            ' This step must come first, because the category depends on DateDernierVelage, which
            ' is set here.
            ChargeInfoComplementaires(bov)
            DetermineCategorie(bov, lactEnCours)
            ChargePerformancesLaitieres(bov)

        End Sub

        ''' <summary>
        ''' Assure la déduction de la catégorie pour le bovin spécifié.
        ''' </summary>
        ''' <param name="bov">BovinPresente.</param>
        ''' <param name="lactEnCours">Objet contenant les informations de la lactation en cours.</param>
        Private Shared Sub DetermineCategorie(ByRef bov As BovinPresente, ByVal lactEnCours As Belterex.BaseLactation)

            If (bov Is Nothing OrElse bov.NumeroBovin Is Nothing OrElse Not bov.NumeroBovin.IsValid) Then Return

            Dim typeProd As TypeProduction = Nothing
            ' Without a race, typeProd keeps its default value.
            If (Not bov.RaceSujet Is Nothing) Then typeProd = bov.RaceSujet.TypeProductionEde67

            Select Case bov.Sexe

                Case Sexe.Femelle

                    Select Case typeProd

                        Case TypeProduction.Laitier

                            If (bov.DateDernierVelage = Nothing) Then

                                ' A dairy heifer with no calving yet is judged on her dam. The
                                ' dam's best lactation is preferred over the dam's best test.
                                bov.CodeCategorie = "GL"
                                Dim meilleureLactExpMere As Belterex.BaseLactation = bov.GetMeilleureLactationMere()
                                Dim meilleurControleMere As Belterex.ObservationLaitiere = bov.GetMeilleurControleMere()

                                If (meilleurControleMere Is Nothing And meilleureLactExpMere Is Nothing) Then
                                    bov.TypePerformanceLaitiere = "XX"
                                ElseIf (Not meilleureLactExpMere Is Nothing) Then
                                    bov.TypePerformanceLaitiere = "MLM"
                                Else
                                    bov.TypePerformanceLaitiere = "MCM"
                                End If

                            Else

                                Dim manifDate As Date = bov.Evenement.DateManifestation
                                Dim catLactante As String = "VL"
                                Dim numLact As Int16 = 0
                                Dim dureeLact As Integer = 0
                                Dim aTariInLact As Boolean = False
                                If (Not lactEnCours Is Nothing) Then

                                    ' Déclare un objet <Belterex.ObservationLaitiereCollection> pour 
                                    ' savoir si la vache a été taritée au cours de la lactation 
                                    Dim listeO As IEnumerable(Of Belterex.ObservationLaitiere) = _
                                        Belterex.ObservationLaitiereCollection.Load(bov.NumeroBovin, lactEnCours.NumLactation)

                                    If (listeO IsNot Nothing) Then

                                        ' Si un contrôle a été passé après la date de la manifestation d'élevage courante 
                                        ' alors ce contrôle ne doit pas être pris en compte pour la déduction de la catégorie.
                                        listeO = listeO.Where(Function(o As Belterex.ObservationLaitiere) o.DateControle < manifDate)

                                        For Each o As Belterex.ObservationLaitiere In listeO
                                            ' One dry-off ("T") among the kept tests is enough to
                                            ' make the cow "VT". Later tests do not reset it.
                                            If (o.CodeEtat = "T") Then
                                                aTariInLact = True
                                                catLactante = "VT"
                                            End If
                                        Next

                                    End If

                                    If (lactEnCours.DateVelage < bov.DateDernierVelage) Then
                                        ' Le dernier vêlage ne correspont pas à des données Belterex.
                                        numLact = CType(lactEnCours.NumLactation + 1, Int16)
                                        ' A last calving later than the start of the Belterex
                                        ' lactation means a new lactation has begun. A dry-off
                                        ' found in the old lactation no longer applies, so the
                                        ' category goes back to VL.
                                        catLactante = "VL"
                                    Else
                                        ' Le dernier vêlage correspont à des données Belterex donc 
                                        ' une lactation est renseignée dans Belterex.
                                        numLact = lactEnCours.NumLactation
                                    End If

                                    dureeLact = lactEnCours.Duree

                                End If

                                bov.CodeCategorie = catLactante

                                'Si lactation inexistante
                                If (lactEnCours Is Nothing) Then
                                    ' With no lactation record, the lactation number is 1 only
                                    ' when the first and last calvings are the same date;
                                    ' otherwise it is 0.
                                    bov.NumeroLactationEnCours = CShort(If(bov.DatePremierVelage = bov.DateDernierVelage, 1, 0))
                                    Dim meilleureLactExpMere As Belterex.BaseLactation = bov.GetMeilleureLactationMere()
                                    Dim meilleurControleMere As Belterex.ObservationLaitiere = bov.GetMeilleurControleMere()
                                    If (meilleurControleMere Is Nothing And meilleureLactExpMere Is Nothing) Then
                                        bov.TypePerformanceLaitiere = "XX"
                                    ElseIf (Not meilleureLactExpMere Is Nothing) Then
                                        bov.TypePerformanceLaitiere = "MLM"
                                    Else
                                        bov.TypePerformanceLaitiere = "MCM"
                                    End If

                                ElseIf (numLact = 1 And dureeLact < 305 And Not aTariInLact) Then
                                    'si lactation en cours
                                    bov.NumeroLactationEnCours = 1
                                    bov.TypePerformanceLaitiere = "MC"

                                Else

                                    bov.NumeroLactationEnCours = numLact
                                    bov.TypePerformanceLaitiere = "ML"

                                End If

                            End If

                        Case TypeProduction.Viande, TypeProduction.Mixte

                            ' Suckler or mixed-breed females carry no milk performance. They are
                            ' "GA" before a first calving and "VA" after it.
                            bov.CodeCategorie = If(bov.DateDernierVelage = Nothing, "GA", "VA")
                            bov.TypePerformanceLaitiere = "XX"

                        Case TypeProduction.NonDefini

                            bov.CodeCategorie = "IN"
                            bov.TypePerformanceLaitiere = "XX"

                        Case Else

                            bov.CodeCategorie = "IN"
                            bov.TypePerformanceLaitiere = "XX"

                    End Select

                Case Sexe.Mâle

                    ' For males and other sexes, TypePerformanceLaitiere is not set here, so it
                    ' keeps any value it already had.
                    bov.CodeCategorie = "MA"

                Case Sexe.NonDefini

                    bov.CodeCategorie = "IN"

                Case Else

                    bov.CodeCategorie = "IN"

            End Select

        End Sub

        ''' <summary>
        ''' Assure le rechargement des performances laitières pour le bovin passé en argument.
        ''' </summary>
        ''' <param name="bov">BovinPresente.</param>
        Public Shared Sub ChargePerformancesLaitieres(ByRef bov As BovinPresente)

            If (bov Is Nothing) Then Throw New ArgumentNullException("bov")
            If (bov.NumeroBovin Is Nothing OrElse Not bov.NumeroBovin.IsValid) Then Return

            ' Chargement des PL
            Dim meilleureLactSujet As Belterex.BaseLactation = bov.GetMeilleureLactation()
            Dim meilleurControleSujet As Belterex.ObservationLaitiere = bov.GetMeilleurControle()
            Dim meilleureLactExpMere As Belterex.BaseLactation = bov.GetMeilleureLactationMere()
            Dim meilleurControleMere As Belterex.ObservationLaitiere = bov.GetMeilleurControleMere()
            Dim lactEnCours As Belterex.BaseLactation = bov.GetLactationEnCours()
            ' NumeroLactationEnCours is recomputed here and replaces the value set during
            ' categorisation. The flag adds one to the lactation number, for example lactation 2
            ' becomes 3.
            If (lactEnCours Is Nothing) Then
                ' Pas de lactation en cours à la date de manifestation
                If (bov.LactEnCoursModifieeParDernierVelage) Then
                    bov.NumeroLactationEnCours = 1
                Else
                    ' Without a lactation, the number is 1 only when there is exactly one dated
                    ' calving. If both dates are empty, it is 0.
                    bov.NumeroLactationEnCours = CShort(If(bov.DateDernierVelage = bov.DatePremierVelage And bov.DatePremierVelage <> Nothing, 1, 0))
                End If
            Else
                ' Lactation valide
                If (bov.LactEnCoursModifieeParDernierVelage) Then
                    bov.NumeroLactationEnCours = CShort(lactEnCours.NumLactation + 1)
                Else
                    bov.NumeroLactationEnCours = lactEnCours.NumLactation
                End If
            End If
            Select Case bov.TypePerformanceLaitiere
                Case "MC"
                    If (Not meilleurControleSujet Is Nothing) Then
                        LoadPerformanceLaitiere(bov, meilleurControleSujet)
                    Else
                        ClearPerformanceLaitiere(bov)
                    End If
                Case "ML"
                    If (Not meilleureLactSujet Is Nothing) Then
                        LoadPerformanceLaitiere(bov, meilleureLactSujet)
                    Else
                        ClearPerformanceLaitiere(bov)
                    End If
                Case "MLM"
                    If (Not meilleureLactExpMere Is Nothing) Then
                        LoadPerformanceLaitiere(bov, meilleureLactExpMere)
                    Else
                        ClearPerformanceLaitiere(bov)
                    End If
                Case "MCM"
                    If (Not meilleurControleMere Is Nothing) Then
                        LoadPerformanceLaitiere(bov, meilleurControleMere)
                    Else
                        ClearPerformanceLaitiere(bov)
                    End If
                ' "XX" and any unknown type reset the lactation number to 0 and clear the
                ' performance.
                Case Else
                    bov.NumeroLactationEnCours = 0
                    ClearPerformanceLaitiere(bov)
            End Select

        End Sub

        ''' <summary>
        ''' Assure la réinitialisation des performances laitières pour le bovin passé en argument.
        ''' </summary>
        ''' <param name="bov">BovinPresente.</param>
        Public Shared Sub ClearPerformanceLaitiere(ByRef bov As BovinPresente)

            If (bov Is Nothing OrElse (bov.NumeroBovin Is Nothing OrElse Not bov.NumeroBovin.IsValid)) Then Return

            ' Clearing is skipped when the animal number is invalid, so the earlier values then
            ' remain.
            bov.PerfLaitNumeroLactation = 0
            bov.PerfLaitDureeLactation = 0
            bov.PerfLaitProduction305Jours = 0
            bov.PerfLaitTB305Jours = 0D
            bov.PerfLaitTA305Jours = 0D
            bov.PerfLaitDateControle = Nothing
            bov.PerfLaitProdMeilleurControle = 0D

        End Sub

        ''' <summary>
        ''' Assure le rechargement des performances laitières pour le bovin passé en argument sur la base de l'observation laitière spécifiée.
        ''' </summary>
        ''' <param name="bov">BovinPresente.</param>
        ''' <param name="obs">ObservationLaitiere.</param>
        Private Shared Sub LoadPerformanceLaitiere(ByRef bov As BovinPresente, ByVal obs As Belterex.ObservationLaitiere)

            If (bov Is Nothing OrElse (bov.NumeroBovin Is Nothing OrElse Not bov.NumeroBovin.IsValid)) Then Return
            If (obs Is Nothing) Then Throw New ArgumentNullException("obs", _
                "L'observation laitière passée à la procédure <LoadPerformanceLaitiere(ByRef bov As BovinPresente, " & _
                "obs As Ede.Objets.Belterex.ObservationLaitiere)> ne peut être nulle.")

            ' A single test is always reported as lactation 1, with no 305-day figures.
            bov.PerfLaitNumeroLactation = 1
            bov.PerfLaitDureeLactation = 0
            bov.PerfLaitProduction305Jours = 0
            bov.PerfLaitTB305Jours = 0D
            bov.PerfLaitTA305Jours = 0D
            bov.PerfLaitDateControle = obs.DateControle
            ' Milk is divided by ten, for example 325 becomes 32.5.
            bov.PerfLaitProdMeilleurControle = CType(obs.Lait / 10.0, Decimal)

        End Sub

        ''' <summary>
        ''' Assure le rechargement des performances laitières pour le bovin passé en argument sur la base de la lactation spécifiée.
        ''' </summary>
        ''' <param name="bov">BovinPresente.</param>
        ''' <param name="lact">BaseLactation.</param>
        Private Shared Sub LoadPerformanceLaitiere(ByRef bov As BovinPresente, ByVal lact As Belterex.BaseLactation)

            If (bov Is Nothing OrElse (bov.NumeroBovin Is Nothing OrElse Not bov.NumeroBovin.IsValid)) Then Return
            If (lact Is Nothing) Then Throw New ArgumentNullException("lact", _
                "La lactation passée à la procédure <LoadPerformanceLaitiere(ByRef bov As BovinPresente, " & _
                "lact As Ede.Objets.Belterex.BaseLactation)> ne peut être nulle.")

            bov.PerfLaitNumeroLactation = lact.NumLactation
            ' Duration is capped at 305 days, for example 340 is reported as 305.
            bov.PerfLaitDureeLactation = If(lact.Duree <= 305, lact.Duree, 305S)
            bov.PerfLaitProduction305Jours = lact.Ref305Lait
            ' Fat and protein are divided by ten, for example 412 becomes 41.2.
            bov.PerfLaitTB305Jours = CType(lact.Ref305TB / 10.0, Decimal)
            bov.PerfLaitTA305Jours = CType(lact.Ref305TA / 10.0, Decimal)
            bov.PerfLaitDateControle = Nothing
            bov.PerfLaitProdMeilleurControle = 0D

        End Sub

        ''' <summary>
        ''' Assure le chargement des informations complémentaires pour le bovin passé en argument.
        ''' </summary>
        ''' <param name="bov">BovinPresente.</param>
        Public Shared Sub ChargeInfoComplementaires(ByRef bov As BovinPresente)

            If (bov Is Nothing) Then Throw New ArgumentNullException("bov")
            If (bov.NumeroBovin Is Nothing OrElse Not bov.NumeroBovin.IsValid) Then Return

            Dim arsBovin As BaseBovin = Bovin.Load(bov.NumeroBovin)
            If (arsBovin Is Nothing) Then arsBovin = BovinVosgienne.Load(bov.NumeroBovin)

            ChargeInfoComplementaires(bov, arsBovin)

        End Sub

        ''' <summary>
        ''' Assure le chargement des informations complémentaires pour le bovin passé en argument en se basant sur l'objet BELTEREX passé en argument.
        ''' </summary>
        ''' <param name="bov">BovinPresente.</param>
        ''' <param name="arsBovin">BaseBovin.</param>
        Private Shared Sub ChargeInfoComplementaires(ByRef bov As BovinPresente, ByVal arsBovin As BaseBovin)

            If (bov Is Nothing) Then Return

            ' bov.Evenement must be set before this call. ExtraireBovin guarantees it through the
            ' BovinPresente constructor; other callers must do the same.
            Dim refDate As Date = bov.Evenement.DateManifestation

            If (Not arsBovin Is Nothing) Then
                ' The date of the last insemination is loaded only for a Bovin. A BovinVosgienne
                ' always gets Nothing.
                bov.DateDerniereIA = If(TypeOf arsBovin Is Bovin, Bovin.LoadDateDerniereIA(arsBovin.Numero, refDate), Nothing)
            Else
                ClearInfoComplementaire(bov)
            End If

            Dim finGEv As FinGestationDernierMois = FinGestationDernierMois.Load(bov.NumeroBovin)
            ' The end-of-gestation record is used only when the show date is still in the future.
            ' Otherwise the last recorded calving relative to refDate is used.
            If (finGEv IsNot Nothing And refDate > Date.Now) Then
                bov.DateDernierVelage = finGEv.DateFinGestation
            Else
                Dim finG As BaseFinGestation = FinGestation.LoadDerniere(bov.NumeroBovin, refDate)
                If (finG Is Nothing) Then finG = FinGestationVosgienne.LoadDerniere(bov.NumeroBovin, refDate)
                bov.DateDernierVelage = If(Not finG Is Nothing, finG.DateFinGestation, Nothing)
            End If

            bov.DatePremierVelage = If(Not arsBovin Is Nothing, arsBovin.DatePremierVelage, Nothing)
            ' Keeps the calving dates consistent. With no last calving there is no first calving.
            ' A missing first calving takes the last one, so a single calving gives two equal
            ' dates. A first calving after the show is dropped.
            If bov.DateDernierVelage = Nothing Then
                bov.DatePremierVelage = Nothing
            ElseIf bov.DatePremierVelage = Nothing Then
                bov.DatePremierVelage = bov.DateDernierVelage
            End If
            If bov.DatePremierVelage <> Nothing AndAlso bov.DatePremierVelage > refDate Then bov.DatePremierVelage = Nothing

        End Sub

        ''' <summary>
        ''' Assure la suppression des informations complémentaires pour le bovin passé en argument.
        ''' </summary>
        ''' <param name="bov">BovinPresente.</param>
        Private Shared Sub ClearInfoComplementaire(ByRef bov As BovinPresente)

            If (bov Is Nothing) Then Return

            bov.DateDerniereIA = Nothing
            bov.DatePremierVelage = Nothing
            bov.DateDernierVelage = Nothing

        End Sub

#End Region

    End Class
End Namespace
