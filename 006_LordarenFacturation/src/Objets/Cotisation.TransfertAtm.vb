' Transfers a cotisation's CVO debt to an "ATMRU" cotisation, either by building a new one or by
' taking over an existing one, and also holds UBE coefficients, collection change handling,
' loading and rappel delays for Cotisation. Both transfer methods follow the same order: check the
' parent, prepare the ATM cotisation and its invoice, store the link in CdComplCotisTrfAtm on the
' parent row, clear the parent's CVO flags, align creation dates with the parent's bordereau, then
' rework the parent invoice and save both invoices. Most writes go straight to the tables through
' InterServicesDataWorker, so in-memory objects are reloaded after those writes and before they
' are recalculated or saved. Each step returns False as soon as one fails, and later steps do not
' run.
#Region "Imports"

Imports System.ComponentModel
Imports System.Data.Common
Imports System.Xml.Serialization
Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Objets.References
Imports GallaTor.Objets
Imports GallaTor.SqlServer
Imports Lordaren.Core.Objets
Imports Lordaren.InterServices.Objets
Imports Lordaren.InterServices.Data
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient

#End Region

Namespace Objets

#Region "Cotisation"

    Partial Public Class Cotisation
        Inherits BaseLordarenUpdatableDataEntity

#Region "Champs privés"

#Region "Constantes valeurs UBE"

#End Region

#Region "Sous données"

#End Region

#End Region

#Region "CreateCotisationPourTransfertAtm"

        ''' <summary>
        ''' Builds a new cotisation of the parent type's ATM-equivalent type, copies the identity,
        ''' herd and CVO data from Me, saves it, links it to the parent and bills it through
        ''' MettreFacturation. It then deletes certain payments from the parent invoice, regenerates
        ''' that invoice if any were deleted, and recalculates and saves both invoices. Only the two
        ''' guard checks show a message to the user; every other failure just returns False.
        ''' </summary>
        Public Function CreateCotisationPourTransfertAtm() As Boolean Implements IElementTransfertDetteAtm.CreateCotisationPourTransfertAtm

            ' A parent with a transfer already linked is refused, because the link update below
            ' would replace the existing CdComplCotisTrfAtm value with the new cotisation's id.
            If Me.HasDetteCvoTransfereAtm Then
                UserMessage.MessageCritical("Erreur Transfert ATM", "La création d'une cotisation ATM associée à la cotisation n°{0} pour le transfert ATM ne peut se faire car cette cotisation a déjà un transfert associé.", Me.IdComplementCotisation)
                'valeur de retour
                Return False
            End If

            ' Runs before anything is written, so a parent type with no ATM-equivalent code leaves
            ' the database unchanged.
            Dim typeCot As TypeCotisation = TypeCotisation.GetTypeCotisation(Me.TypeCotisation.CodeTypeCotisationTransfertAtm)
            If typeCot Is Nothing Then
                UserMessage.MessageCritical("Erreur Transfert ATM", "La création d'une cotisation ATM associée à la cotisation n°{0} pour le transfert ATM ne peut se faire car le type de cotisation parent n'a pas d'équivalent transféré à l'ATM.", Me.IdComplementCotisation)
                'valeur de retour
                Return False
            End If


#Region "Création Cotisation et Facture"

            ' The new cotisation takes the ATM type. The assignments below copy values that
            ' describe the holder and the herd, and reset counts, remises, parts, abonnements and
            ' boucles to 0 or False.
            Dim newCot As New Cotisation(typeCot)
            newCot.DateValeur = Me.DateValeur
            newCot.NumeroTiers = Me.NumeroTiers

            'création de la cotisation
            newCot.CodeAnnee = Me.CodeAnnee


            ' The organisme is fixed to "ATMRU", and the parent's own organisme goes into
            ' CodeOrganismePrestation. UpdateCotisationPourTransfertAtm writes the same pair
            ' directly in SQL.
            newCot.Organisme = Organisme.GetOrganisme("ATMRU")
            newCot.CodeOrganismePrestation = Me.CodeOrganisme
            newCot.TypeFacture = "F"

            newCot.Commentaire = Me.Commentaire


            ' spécifique
            newCot.Categorie = Me.Categorie
            ' Notification and sector data are copied as they are, so the ATM cotisation describes
            ' the same holder as the parent.
            newCot.AdherantNotificationElectronique = Me.AdherantNotificationElectronique
            newCot.SecteurCL = Me.SecteurCL
            newCot.DateEditionLivreBovin = Me.DateEditionLivreBovin
            newCot.NombreBovins = Me.NombreBovins
            newCot.NombrePagesLivreBovins = Me.NombrePagesLivreBovins
            ' Movement counts start at 0, so the new cotisation does not bill the parent's
            ' movements a second time.
            newCot.NombreMouvementPapier = 0
            newCot.NombreMouvementElectronique = 0
            newCot.NombreMouvementIgnore = 0
            newCot.AvecRemise = False
            newCot.QuantiteRemise = 0
            newCot.AvecRemiseNotifElectronique = False

            ' All contribution parts are switched off. The new cotisation carries only what the
            ' CVO filling below adds to it.
            newCot.AvecPartAsda = False
            newCot.AvecPartGds = False
            newCot.AvecPartFdsea = False
            newCot.AvecPartEde = False
            newCot.AvecPartCaisseSolidarite = False
            newCot.AvecRemboursementN98 = False
            newCot.NombreTotalN98 = 0

            ' UBE quantities and the ovin/caprin counts are copied from the parent, which gives
            ' MettreFacturation the herd figures it bills from.
            newCot.UbeVache = Me.UbeVache
            newCot.UbeAutreBovins = Me.UbeAutreBovins

            newCot.AvecForfaitBovins = False
            newCot.AvecNombreBovins = False
            newCot.AvecForfaitOC = False
            newCot.AnneeRecensementOC = Me.AnneeRecensementOC
            newCot.OvinsLaitReproducteurs = Me.OvinsLaitReproducteurs
            newCot.OvinsViandeReproducteurs = Me.OvinsViandeReproducteurs
            newCot.CaprinsLaitReproducteurs = Me.CaprinsLaitReproducteurs
            newCot.CaprinsViandeReproducteurs = Me.CaprinsViandeReproducteurs
            newCot.OvinsEngraissesAnneePassee = Me.OvinsEngraissesAnneePassee
            newCot.CaprinsEngraissesAnneePassee = Me.CaprinsEngraissesAnneePassee
            newCot.ModeNombreBovins = Me.ModeNombreBovins
            newCot.AvecAbonnementNotifElectronique = False

            newCot.EstAbonneEstElevageBovin = False
            newCot.EstAbonneEstElevageOvin = False
            newCot.EstAbonneSiteNeutreBovin = False
            newCot.EstAbonneSiteNeutreOvin = False
            newCot.EstAbonneFtp = False
            newCot.AvecAbonnementCpb = False
            newCot.AvecDocumentCirculationOC = False
            newCot.AvecForfaitElevageBovin = False
            newCot.AvecForfaitElevageBovinGds = False
            newCot.AvecForfaitElevageVolaille = False
            ' The volaille CVO flag is read from Me in memory here, before the parent's row has
            ' that flag cleared by the SQL update below, so the flag moves to the ATM cotisation.
            newCot.AvecCvoVolaille = Me.AvecCvoVolaille
            newCot.AvecPartCaisseSolidarite2 = False
            newCot.AvecFactBouclesN10 = False
            newCot.NombreBouclesN10Hdx = 0
            newCot.NombreBouclesN10Fdx = 0
            newCot.AvecFactBouclesR2Elec = False
            newCot.NombreBouclesR2Hdx = 0
            newCot.NombreBouclesR2Fdx = 0
            ' The new cotisation holds no transfer link of its own. The link is stored only on the
            ' parent row.
            newCot.CodeCotisationTransfertAtm = 0
            newCot.AvecCieEquarrissage = Me.AvecCieEquarrissage
            newCot.AvecForfaitCie = Me.AvecForfaitCie
            newCot.EspeceRegroupement = Me.EspeceRegroupement

            ' The link update uses newCot.IdComplementCotisation, so the new cotisation must be
            ' saved before it.
            If Not newCot.SaveToDatabase Then Return False

            ' This single worker instance runs every direct SQL statement that follows.
            Dim db As InterServicesDataWorker = InterServicesDataWorker.NewInstance

            'lien avec la cotisation ATm - ajout de la creation
            If Not db.ExecuteNonQuery(CommandType.Text,
                                      "UPDATE dbo.FAC_COMPL_COTISATION SET CdComplCotisTrfAtm=@CdComplCotisTrfAtm WHERE IdComplCotisation=@IdComplCotisation;",
                                      New SqlParameter("@CdComplCotisTrfAtm", newCot.IdComplementCotisation),
                                      New SqlParameter("@IdComplCotisation", Me.IdComplementCotisation)).Success Then Return False

            'suppression des dettes Cvo dans la cotisation parent + supression des CVO
            If Not db.ExecuteNonQuery(CommandType.Text,
                                     "UPDATE dbo.FAC_COMPL_COTISATION SET " &
                                     "AvecCvoBovins=0, " &
                                     "AvecForfaitCvoBovins=0, " &
                                     "AvecCvoOvinsCaprins=0, " &
                                     "AvecForfaitCvoOC=0, " &
                                     "AvecNewForfaitCvoOC=0, " &
                                     "AvecCvoOvins=0, " &
                                     "AvecCvoCaprins=0, " &
                                     "AvecCvoVolaille=0 " &
                                     "WHERE IdComplCotisation=@IdComplCotisation;",
                                     New SqlParameter("@IdComplCotisation", Me.IdComplementCotisation)).Success Then Return False

#Region "Remplissage via CVO de la nouvelle cotisation"

            'sauvegarde et cotisation liée à la cotisation parent car
            ' il y a des donner dans les base qui va générer de l'aléatoire dans les comparaisons
            Dim factNewCot As Facture = newCot.Facture

            ' The parent invoice is captured here, and the payment loop below works on this
            ' object.
            Dim factOri As Facture = Me.Facture

#Region "Date Creation Cotisations"

            ' With a bordereau, the new cotisation row and its invoice row both take the
            ' bordereau's creation date. Without one, they keep the dates they got when saved.
            Dim borderotTrans As BordereauTransDetteAtm = Me.BordereauTransDetteAtm
            If borderotTrans IsNot Nothing Then
                'les dates de créations doiveny être identiques avec celle du Bordereau
                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_COMPL_COTISATION SET DtCreation=@DtCreation WHERE IdComplCotisation=@IdComplCotisation;",
                                          New SqlParameter("@DtCreation", borderotTrans.DateCreation),
                                          New SqlParameter("@IdComplCotisation", newCot.IdComplementCotisation)).Success Then Return False
                ' The invoice row is updated directly in the table, so the factNewCot object in
                ' memory still holds its old creation date.
                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET DtCreation=@DtCreation WHERE IdFacture=@IdFacture;",
                                          New SqlParameter("@IdFacture", factNewCot.IdFacture),
                                          New SqlParameter("@DtCreation", borderotTrans.DateCreation)).Success Then Return False

                ' Reloading picks up the bordereau date. Without it, MettreFacturation would bill
                ' from the date the invoice had before the update.
                If Not factNewCot.Reload Then Return False

            End If

#End Region

            ' A fresh ParamCvo instance is passed to MettreFacturation as its CVO parameters.
            Dim cvo As ParamCvo = ParamCvo.NewInstance

            ' The invoice's creation date is passed as both dates. After a bordereau update, that
            ' is the bordereau date.
            If Not factNewCot.MettreFacturation(factNewCot.DateCreation, factNewCot.DateCreation, cvo) Then Return False
#End Region

#Region "Correction de la facturation de la cotisation parent"

            ' This flag becomes True once at least one payment of the parent invoice has been
            ' deleted. It decides whether the invoice is regenerated.
            Dim aChangeFacturation As Boolean = False

            ' A payment is deleted when its type is "Z" or "T", or when its type is "P" and it has
            ' a DateConstatIncidentPaiement. For example, a "P" payment whose date is still
            ' Date.MinValue is kept. The deletion runs in the database only, so the collection
            ' being looped over is not changed.
            For Each pa As Paiement In factOri.Paiements

                'suppression des paiements CVO et constatation incidents
                If pa.CodeTypePaiement = "Z" _
                    Or pa.CodeTypePaiement = "T" _
                    Or (pa.CodeTypePaiement = "P" _
                    And pa.DateConstatIncidentPaiement <> Date.MinValue) Then

                    'suppression des constaterions impayés dans la facture parent
                    'suppression des paiements cvo dans la facture parent
                    If Not db.ExecuteNonQuery(System.Data.CommandType.Text,
                                              "DELETE FROM dbo.FAC_PAIEMENT WHERE IdPaiement=@IdPaiement;",
                                              New SqlParameter("@IdPaiement", pa.IdPaiement)).Success Then Return False
                    ' The flag is set after each successful delete; a failed delete has already
                    ' returned False.
                    aChangeFacturation = True
                End If
            Next

            ' Resets IndicateurSynchroMuse to 0 on the parent invoice's title, sets the transfer
            ' link to -1 and regenerates the parent invoice with FactureAnnule cleared. If the
            ' invoice was cancelled, it then restores the cancellation and regenerates again.
            If aChangeFacturation Then
                ' pour remettre le code muse à 0 afin de bien forcer la resynchro
                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_MUSE_TITRE SET IndicateurSynchroMuse=0 WHERE IdMuseTitre=@IdMuseTitre;",
                                          New SqlParameter("@IdMuseTitre", factOri.CodeTitreMuse)).Success Then Return False
                'suppression du lien avec la cotisation ATM pour forcer la re-création de la nouvelle cotisation en _0 afin de ne pas générer une cotisation ATM en erreur de création
                Me.CodeCotisationTransfertAtm = -1
                ' All four cancellation values are kept before FactureAnnule is cleared, because
                ' the regeneration runs on an invoice that is not cancelled.
                Dim annuleOri As Boolean = Me.FactureAnnule
                Dim userAnnulOri As String = Me.FactureUserAnnulation
                Dim dateAnnulOri As Date = Me.FactureDateAnnulation
                Dim motifAnnulOri As String = Me.FactureMotifAnnulation
                ' Clearing the flag before InternalRegenererFacture means the regeneration always
                ' works on a live invoice.
                Me.FactureAnnule = False
                'régénération de la facture pour la nouvelle cotisation ATM
                If Not Me.InternalRegenererFacture(True, False) Then Return False
                'remise en état de la facturation
                If annuleOri Then
                    ' The date, user and reason are put back together with the flag, so the second
                    ' regeneration carries the original cancellation.
                    Me.FactureAnnule = annuleOri
                    Me.FactureDateAnnulation = dateAnnulOri
                    Me.FactureUserAnnulation = userAnnulOri
                    Me.FactureMotifAnnulation = motifAnnulOri
                    ' Called only when the invoice was cancelled, so its regenerated state matches
                    ' the restored cancellation.
                    If Not Me.RegenererFacture() Then Return False
                End If
            End If

            ' Reload, recalculate, then save: the payments were removed in SQL and the invoice may
            ' have been regenerated. Without the reload, the totals would come from the stale
            ' payment list.
            If Not factOri.Reload Then Return False

            'recalcul
            factOri.RecalculTotaux()
            'sauvegarde
            If Not factOri.SaveToDatabase Then Return False

#End Region

#Region "Correction du calcul de la facture de la nouvelle cotisation ATM"

            ' The new invoice changed through MettreFacturation, so it is reloaded before its
            ' totals are recalculated and saved.
            If Not factNewCot.Reload Then Return False

            'recalcul
            factNewCot.RecalculTotaux()
            'sauvegarde
            If Not factNewCot.SaveToDatabase Then Return False

#End Region

            ' Reached only when every step above succeeded.
            Return True

#End Region

        End Function

        ''' <summary>
        ''' Takes over an existing cotisation as the ATM cotisation instead of creating one. Its
        ''' cotisation and invoice rows are rewritten in SQL to "ATMRU", type "F", the ATM type, the
        ''' parent's organisme as prestation and the parent's value date, and the invoice gets the
        ''' next order number. MettreFacturation is not called, so the existing invoice lines are
        ''' kept.
        ''' </summary>
        Public Function UpdateCotisationPourTransfertAtm(cotAtm As Cotisation) As Boolean

            ' A missing cotisation throws an exception, while the checks below report to the user
            ' and return False.
            If cotAtm Is Nothing Then
                Throw New ArgumentNullException("cotAtm")
            End If

            ' Same guard as in creation: a parent that already has a transfer is refused before
            ' anything is written.
            If Me.HasDetteCvoTransfereAtm Then
                UserMessage.MessageCritical("Erreur Transfert ATM", "Le rattachement d'une cotisation ATM associée à la cotisation n°{0} pour le transfert ATM ne peut se faire car cette cotisation a déjà un transfert associé.", Me.IdComplementCotisation)
                'valeur de retour
                Return False

            End If
            ' Here the ATM type only supplies IdTypeCotisation and CodePrestation for the SQL
            ' updates. No object is built from it.
            Dim typeCot As TypeCotisation = TypeCotisation.GetTypeCotisation(Me.TypeCotisation.CodeTypeCotisationTransfertAtm)
            If typeCot Is Nothing Then
                UserMessage.MessageCritical("Erreur Transfert ATM", "La rattachement d'une cotisation ATM associée à la cotisation n°{0} pour le transfert ATM ne peut se faire car le type de cotisation parent n'a pas d'équivalent transféré à l'ATM.", Me.IdComplementCotisation)
                'valeur de retour
                Return False
            End If

            ' The new NumOrdre is the largest NumOrdre among "ATMRU" invoices of the cotisation's
            ' campaign year, plus 1. For example, a maximum of 41 gives 42, and DBNull (no invoice
            ' yet that year) gives 1. A Nothing organisme or year notation is sent as an empty
            ' string.
            Dim db As InterServicesDataWorker = InterServicesDataWorker.NewInstance

#Region "Création Cotisation et Facture"

            'retour de la facture de type F
            Dim factAtm As Facture = cotAtm.Facture

            'modification de la cotisation et facture de l'atm
            If Not db.ExecuteNonQuery(CommandType.Text,
                                      "UPDATE dbo.FAC_COMPL_COTISATION SET CdOrganisme='ATMRU', TypeFacture='F', CdOrganismePrest=@CdOrganismePrest, CdTypeCotisation=@CdTypeCotisation, DtValeur=@DtValeur WHERE IdComplCotisation=@IdComplCotisation;",
                                      New SqlParameter("@IdComplCotisation", cotAtm.IdComplementCotisation),
                                      New SqlParameter("@CdOrganismePrest", If(Me.CodeOrganisme, String.Empty)),
                                      New SqlParameter("@CdTypeCotisation", typeCot.IdTypeCotisation),
                                      New SqlParameter("@DtValeur", Me.DateValeur)).Success Then Return False

            'numFacture ATM
            Dim numFact As Object = db.ExecuteScalar(CommandType.Text,
                                                     "SELECT Max(NumOrdre) FROM dbo.FAC_FACTURE WHERE CdOrganisme='ATMRU' AND Annee=@Annee",
                                                     New SqlParameter("@Annee", If(cotAtm.Campagne.Notation2Chiffres, String.Empty)))

            'modification de la facture type P de l'ATM
            If Not db.ExecuteNonQuery(CommandType.Text,
                                      "UPDATE dbo.FAC_FACTURE SET CdOrganisme='ATMRU', TypeFacture='F', NumOrdre=@NumOrdre, DtValeur=@DtValeur, CdPrestation=@CdPrestation WHERE IdFacture=@IdFacture;",
                                      New SqlParameter("@IdFacture", factAtm.IdFacture),
                                      New SqlParameter("@NumOrdre", If(IsDBNull(numFact), 0, CInt(numFact)) + 1),
                                      New SqlParameter("@DtValeur", Me.DateValeur),
                                      New SqlParameter("@CdPrestation", typeCot.CodePrestation)).Success Then Return False

            'on recharge la cotisation ATM
            If Not cotAtm.Reload Then Return False
            'on recharge la facture ATM
            factAtm = cotAtm.Facture

#Region "Lien cotisation ATM avec cotisation parent"

            'lien avec la cotisation ATm - ajout de la creation
            If Not db.ExecuteNonQuery(CommandType.Text,
                                      "UPDATE dbo.FAC_COMPL_COTISATION SET CdComplCotisTrfAtm=@CdComplCotisTrfAtm WHERE IdComplCotisation=@IdComplCotisation;",
                                      New SqlParameter("@CdComplCotisTrfAtm", cotAtm.IdComplementCotisation),
                                      New SqlParameter("@IdComplCotisation", Me.IdComplementCotisation)).Success Then Return False
#End Region

            'suppression des dettes CVO dans cotisation parent
            If Not db.ExecuteNonQuery(CommandType.Text,
                                      "UPDATE dbo.FAC_COMPL_COTISATION SET AvecCvoBovins=0, AvecForfaitCvoBovins=0, AvecCvoOvinsCaprins=0, AvecForfaitCvoOC=0, AvecNewForfaitCvoOC=0, AvecCvoOvins=0, AvecCvoCaprins=0, AvecCvoVolaille=0 WHERE IdComplCotisation=@IdComplCotisation;",
                                      New SqlParameter("@IdComplCotisation", Me.IdComplementCotisation)).Success Then Return False

#Region "Remplissage via CVO de la nouvelle cotisation"

            'sauvegarde pour pas interférer dans la comparaison dans le cas de base
            Dim factOri As Facture = Me.Facture

#Region "Date Creation Cotisations"

            ' With a bordereau, the invoice also takes the bordereau date as DtMiseEnFact and
            ' DtLimitePaiement, not only as DtCreation.
            Dim borderotTrans As BordereauTransDetteAtm = Me.BordereauTransDetteAtm
            If borderotTrans IsNot Nothing Then
                'les dates de créations doivent être identiques avec celle du Bordereau
                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_COMPL_COTISATION SET DtCreation=@DtCreation WHERE IdComplCotisation=@IdComplCotisation;",
                                          New SqlParameter("@DtCreation", borderotTrans.DateCreation),
                                          New SqlParameter("@IdComplCotisation", cotAtm.IdComplementCotisation)).Success Then Return False
                ' All three invoice dates are set from the one @DtCreation parameter.
                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET DtCreation=@DtCreation, DtMiseEnFact=@DtCreation, DtLimitePaiement=@DtCreation WHERE IdFacture=@IdFacture;",
                                          New SqlParameter("@IdFacture", factAtm.IdFacture),
                                          New SqlParameter("@DtCreation", borderotTrans.DateCreation)).Success Then Return False

                ' The reload makes factAtm hold the rewritten dates before it is saved at the end.
                If Not factAtm.Reload Then Return False

            End If

#End Region

#End Region

#Region "Correction de la facturation dans la facture de la cotisation parent"

            ' Set when a payment is deleted, as in creation. It triggers the Muse reset and the
            ' regeneration below.
            Dim aChangeFacturation As Boolean = False

            ' Deletion rule: And binds tighter than Or, so a payment goes when its type is "Z", or
            ' when its type is "T" on a parent invoice of type "P". A "T" payment on an "F"
            ' invoice is kept, and so is a "P" payment with an incident date.
            For Each pa As Paiement In factOri.Paiements
                'suppression des paiements CVO et constatation incidents
                If pa.CodeTypePaiement = "Z" _
                    Or factOri.TypeFacture = "P" And pa.CodeTypePaiement = "T" Then
                    'suppression des constaterions impayés dans la facture parent
                    'suppression des paiements cvo dans la facture parent
                    If Not db.ExecuteNonQuery(System.Data.CommandType.Text, "DELETE FROM dbo.FAC_PAIEMENT WHERE IdPaiement=@IdPaiement;",
                                              New SqlParameter("@IdPaiement", pa.IdPaiement)).Success Then Return False
                    aChangeFacturation = True
                End If
            Next

            ' Same regeneration sequence as in creation: reset the Muse synchro indicator, set the
            ' link to -1, regenerate without cancellation, then restore the cancellation if there
            ' was one.
            If aChangeFacturation Then
                ' pour remettre le code muse à 0 afin de bien forcer la resynchro
                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_MUSE_TITRE SET IndicateurSynchroMuse=0 WHERE IdMuseTitre=@IdMuseTitre;",
                                          New SqlParameter("@IdMuseTitre", factOri.CodeTitreMuse)).Success Then Return False

                'suppression du lien avec la cotisation ATM pour forcer la re-création de la nouvelle cotisation en _0 afin de ne pas générer une cotisation ATM en erreur de création
                Me.CodeCotisationTransfertAtm = -1
                ' The four cancellation values are kept so the invoice can be cancelled again
                ' after the first regeneration.
                Dim annuleOri As Boolean = Me.FactureAnnule
                Dim userAnnulOri As String = Me.FactureUserAnnulation
                Dim dateAnnulOri As Date = Me.FactureDateAnnulation
                Dim motifAnnulOri As String = Me.FactureMotifAnnulation
                ' Regeneration runs with the invoice not cancelled.
                Me.FactureAnnule = False

                'régénération de la facture pour la nouvelle cotisation ATM
                If Not Me.InternalRegenererFacture(True, False) Then Return False
                'remise en état de la facturation
                If annuleOri Then
                    ' The original cancellation date, user and reason are put back together with
                    ' the flag.
                    Me.FactureAnnule = annuleOri
                    Me.FactureDateAnnulation = dateAnnulOri
                    Me.FactureUserAnnulation = userAnnulOri
                    Me.FactureMotifAnnulation = motifAnnulOri
                    ' Runs only when the parent invoice was cancelled before.
                    If Not Me.RegenererFacture() Then Return False
                End If
            End If

            ' The parent invoice is reloaded after the SQL deletions and any regeneration, then
            ' recalculated and saved.
            If Not factOri.Reload Then Return False

            'recalcul
            factOri.RecalculTotaux()
            'sauvegarde
            If Not factOri.SaveToDatabase Then Return False

#End Region

#Region "Correction du calcul de la facture"

            'sauvegarde
            If Not factAtm.SaveToDatabase Then Return False

            ' Here the ATM invoice is saved without RecalculTotaux, and it is reloaded beforehand
            ' only through cotAtm.Reload or the bordereau branch.
            Return True

#End Region

#End Region

        End Function

#End Region

#Region "InitUbe"

        ''' <summary>
        ''' Sets the six UBE coefficient fields from Campagne.AnneeNumber. Each year range has its
        ''' own set, and Case Else covers every year not listed, before 2009 as well as after 2025.
        ''' For example, 2014 gives caprin repro 1.6, 2020 gives ovin repro 0.51 and 2026 gives ovin
        ''' repro 0.72.
        ''' </summary>
        Private Sub InitUbe()

            ' Without a campaign there is no year to pick a set from, so the method throws instead
            ' of leaving the coefficients unset.
            If Me.Campagne Is Nothing Then
                Throw New InvalidOperationException(
                    "La campagne n'est pas initialisée. Détermination des valeurs d'UBE impossible.")
            End If

            ' The Select compares the year as a number, so a year missing from the lists silently
            ' takes the Case Else values.
            Select Case Me.Campagne.AnneeNumber

                ' For 2009 to 2013, caprin coefficients equal ovin coefficients.
                Case 2009, 2010, 2011, 2012, 2013
                    _ValeurUbeVache = 1 '----------------------------------- UbeVache    = 1.00

                    _ValeurUbeAutreBovin = 0.25D ' --------------------------- UbeAutreBovins  = 0.25

                    _ValeurUbeOvinRepro = 0.28D ' ---------------------------- OvinReproducteur   = 0.28
                    _ValeurUbeOvinEngrais = 0.03D ' -------------------------- OvinEngrais = 0.03

                    _ValeurUbeCaprinRepro = 0.28D ' -------------------------- CaprinReproducteur = 0.28
                    _ValeurUbeCaprinEngrais = 0.03D ' ------------------------ CaprinEngrais = 0.03

                ' For 2014 and 2015, only the caprin coefficients differ from the previous range.
                Case 2014, 2015
                    _ValeurUbeVache = 1 '----------------------------------- UbeVache    = 1.00

                    _ValeurUbeAutreBovin = 0.25D ' --------------------------- UbeAutreBovins  = 0.25

                    _ValeurUbeOvinRepro = 0.28D ' ---------------------------- OvinReproducteur   = 0.28
                    _ValeurUbeOvinEngrais = 0.03D ' -------------------------- OvinEngrais = 0.03

                    _ValeurUbeCaprinRepro = 1.6D ' -------------------------- CaprinReproducteur = 1.6
                    _ValeurUbeCaprinEngrais = 0.2D ' ------------------------ CaprinEngrais = 0.2

                ' From 2016, the vache and autre bovin coefficients rise to 1.17 and 0.3, and
                ' those values stay the same in every later range.
                Case 2016, 2017, 2018, 2019, 2020, 2021, 2022, 2023, 2024
                    _ValeurUbeVache = 1.17D '---------------------------------------------------------------------- UbeVache = 1.17
                    _ValeurUbeAutreBovin = 0.3D ' ----------------------------------------------------------------- UbeAutreBovins = 0.3

                    _ValeurUbeOvinRepro = 0.51D ' ----------------------------------------------------------------- OvinReproducteur = 0.51
                    _ValeurUbeOvinEngrais = 0.06D ' --------------------------------------------------------------- OvinEngrais = 0.06

                    _ValeurUbeCaprinRepro = 1.74D ' --------------------------------------------------------------- CaprinReproducteur = 1.74
                    _ValeurUbeCaprinEngrais = 0.2D ' ------------------------------------------------------------- CaprinEngrais = 0.2

                ' For 2025, only the ovin coefficients differ from 2016–2024.
                Case 2025

                    _ValeurUbeVache = 1.17D '--------------------------------------------------------------------- UbeVache = 1.17
                    _ValeurUbeAutreBovin = 0.3D ' ----------------------------------------------------------------- UbeAutreBovins = 0.3

                    _ValeurUbeOvinRepro = 0.57D ' ----------------------------------------------------------------- OvinReproducteur = 0.57
                    _ValeurUbeOvinEngrais = 0.07D ' --------------------------------------------------------------- OvinEngrais = 0.07

                    _ValeurUbeCaprinRepro = 1.74D ' --------------------------------------------------------------- CaprinReproducteur = 1.74
                    _ValeurUbeCaprinEngrais = 0.2D ' ------------------------------------------------------------- CaprinEngrais = 0.2

                ' The Case Else set raises only the ovin coefficients again.
                Case Else
                    _ValeurUbeVache = 1.17D '---------------------------------------------------------------------- UbeVache = 1.17
                    _ValeurUbeAutreBovin = 0.3D ' ----------------------------------------------------------------- UbeAutreBovins = 0.3

                    _ValeurUbeOvinRepro = 0.72D ' ----------------------------------------------------------------- OvinReproducteur = 0.72
                    _ValeurUbeOvinEngrais = 0.09D ' --------------------------------------------------------------- OvinEngrais = 0.09

                    _ValeurUbeCaprinRepro = 1.74D ' --------------------------------------------------------------- CaprinReproducteur = 1.74
                    _ValeurUbeCaprinEngrais = 0.2D ' ------------------------------------------------------------- CaprinEngrais = 0.2

            End Select

        End Sub

#End Region

#Region "HandleSubCollectionsListChanged"

        ''' <summary>
        ''' Reacts only when the sender is the _DetailVolailles collection, so changes in other
        ''' collections do nothing here. Totals are recalculated on every change. During a MajSync,
        ''' the notification goes through OnPropertyChangedWithKeepDatastate and the method returns,
        ''' so only one of the two notifications is raised.
        ''' </summary>
        Private Sub HandleSubCollectionsListChanged(sender As Object, e As ListChangedEventArgs)
            ' Read once from the event arguments before the sender is checked.
            Dim isProcessingMajSync As Boolean = UpdatableDataEntity.GetElementIsProcessingMajSync(e)
            If sender Is _DetailVolailles Then
                Me.RecalculTotaux()
                If isProcessingMajSync Then
                    MyBase.OnPropertyChangedWithKeepDatastate("DetailVolailles")
                    Return
                End If
                MyBase.OnPropertyChanged("DetailVolailles")
            End If
        End Sub

#End Region

#Region "ReadData"

        Private Overloads Shared Function ReadData(ByVal idCotis As Integer) As DataRow
            Dim db As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Return db.GetDataRow(CommandType.StoredProcedure,
                                 "dbo.sp_get_FAC_COMPL_COTISATION",
                                 New SqlParameter("@IdComplCotisation", idCotis))
        End Function

#End Region

#Region "Load"

        ''' <summary>
        ''' An id of 0 or less returns Nothing without querying the database. So does an id with no
        ''' row.
        ''' </summary>
        Public Overloads Shared Function Load(idCotis As Integer) As Cotisation
            If idCotis <= 0 Then Return Nothing
            Dim dr As DataRow = ReadData(idCotis)
            If dr Is Nothing Then Return Nothing
            Return New Cotisation(dr, 1)
        End Function


        ''' <summary>
        ''' Either argument being Nothing returns Nothing. Otherwise the row is looked up by the
        ''' tiers number and the type id, and Nothing comes back when no row is found.
        ''' </summary>
        Public Overloads Shared Function Load(numTiers As IdentifiantTiers, tyCot As TypeCotisation) As Cotisation
            If numTiers Is Nothing Then Return Nothing
            If tyCot Is Nothing Then Return Nothing
            Dim db As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim dr As DataRow = db.GetDataRow(CommandType.StoredProcedure,
                                 "dbo.sp_get_FAC_COMPL_COTISATION_TiersTyCot",
                                 New SqlParameter("@NumeroTiers", numTiers.Numero),
                                 New SqlParameter("@CdTypeCotisation", tyCot.IdTypeCotisation))

            If dr Is Nothing Then Return Nothing

            Return New Cotisation(dr, 1)
        End Function

#End Region

#Region "DonneDelaiPaiementRappel"

        ''' <summary>
        ''' Gives the payment delay in days for a rappel rank: rank 1 gives 30, rank 2 gives 21, and
        ''' any rank from 3 to 255 gives 14. Byte cannot be negative, so the first case only catches
        ''' 0, which throws.
        ''' </summary>
        Public Shared Function DonneDelaiPaiementRappel(rang As Byte) As Integer
            Select Case rang
                Case Is <= 0
                    Throw New InvalidOperationException("La recherche du nombre de jour pour paiement suite à un rappel n'est valide que dans le cas d'un rappel (rang >=1).")
                Case 1
                    Return 30
                Case 2
                    Return 21
                Case Else
                    Return 14
            End Select
        End Function

#End Region

    End Class

#End Region

End Namespace
