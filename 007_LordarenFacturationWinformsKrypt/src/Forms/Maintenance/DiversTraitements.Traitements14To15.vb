' Runs one-off maintenance corrections on billing data. The first two methods use the caller's
' data worker, the third uses the business objects directly, and each returns False at the first
' failure without undoing earlier writes. The first pairs each contribution carrying a transfer
' code with another matching contribution, creating or updating it. The second clears the
' remainders on cancelled invoices' titles, and the third applies manual corrections to two
' invoices. Traitement15 owns its own worker and transaction: every update goes through one
' transaction id, and it commits only if all of them succeed, otherwise rolling back.
Imports System.Globalization
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Forms.Maintenance
Partial Public NotInheritable Class DiversTraitements
    Inherits BaseForm


    Private Function Traitement14_RattachementCotisationATM(db As InterServicesDataWorker) As Boolean
        Const SQL_CHARGEMENT_COTISATIONS = "SELECT * FROM dbo.FAC_COMPL_COTISATION WHERE CdTransfertDetteAtm IS NOT NULL;"
        ' {0} is filled with the current contribution's own id so that it is excluded. The other
        ' contribution must share campaign, species and tiers number, with an organism equal to
        ' the current one or 'ATMRU'.
        Const SQL_VERIFIER_COTISATION_ELUE = "SELECT c.* FROM dbo.FAC_COMPL_COTISATION c INNER JOIN dbo.FAC_TYPE_COTISATION t ON c.CdTypeCotisation = t.IdTypeCotisation WHERE ((t.CdCampagne=@Campagne) AND (t.Espece=@Espece) AND (t.CdOrganisme=@Organisme OR t.CdOrganisme='ATMRU') AND (c.IdComplCotisation<>{0}) AND (c.NumeroTiers=@NumeroTiers));"

        Dim dt As DataTable = db.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text, SQL_CHARGEMENT_COTISATIONS)

        ' An empty load is reported as an error rather than treated as nothing to do.
        If (dt Is Nothing) OrElse (dt.Rows.Count = 0) Then
            UserMessage.MessageCritical("Erreur de chargement", "Le chargement des cotisations antérieurement transférés à l'ATM n'a retourné aucune ligne.")
            Return False
        End If

        Dim col As CotisationCollection = CotisationCollection.NewInstance()
        col.Fill(True, dt)

        Dim sql As String

        For Each cot As Cotisation In col
            ' Only the integer id is formatted into the SQL text; the four text values go through
            ' parameters.
            sql = SQL_VERIFIER_COTISATION_ELUE.ToFormatInvariant(cot.IdComplementCotisation)

            dt = db.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text, sql,
                                 New SqlParameter("@Campagne", Convert.ToString(cot.CodeAnnee, CultureInfo.InvariantCulture)),
                                 New SqlParameter("@Espece", Convert.ToString(cot.CodeEspece, CultureInfo.InvariantCulture)),
                                 New SqlParameter("@Organisme", Convert.ToString(cot.CodeOrganisme, CultureInfo.InvariantCulture)),
                                 New SqlParameter("@NumeroTiers", Convert.ToString(cot.NumeroTiers.Numero, CultureInfo.InvariantCulture)))

            Dim cotElue As Cotisation

            ' No match leads to creating a new linked contribution, and exactly one match is
            ' reused. Two or more matches stop the whole treatment with False and no message,
            ' leaving earlier contributions already processed.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                cotElue = Nothing
            Else
                Dim col2 As CotisationCollection = CotisationCollection.NewInstance()
                col2.Fill(True, dt)
                If col2.Count = 1 Then
                    cotElue = col2(0)
                Else
                    Return False
                End If
            End If

            If cotElue Is Nothing Then
                If Not cot.CreateCotisationPourTransfertAtm() Then
                    UserMessage.MessageCritical("Erreur", "Une erreur s'est produite dans la création de la cotisation ATM rattaché à la cotisation principale (ID : {0}).", cot.IdComplementCotisation)
                    Return False
                End If
            Else
                If Not cot.UpdateCotisationPourTransfertAtm(cotElue) Then
                    UserMessage.MessageCritical("Erreur", "Une erreur s'est produite dans la création de la cotisation ATM rattaché à la cotisation principale (ID : {0}).", cot.IdComplementCotisation)
                    Return False
                End If
            End If
        Next

        Return True
    End Function

    Private Function Traitement14_NettoyageRestes(db As InterServicesDataWorker) As Boolean
        ' Selects titles of cancelled invoices whose remaining amount exceeds their TTC total,
        ' e.g. ResteAPayer 120 against TotalTTC 100.
        Const SQL_CHARGEMENT_TITRES = "SELECT * FROM dbo.FAC_MUSE_TITRE t INNER JOIN dbo.FAC_FACTURE f ON (f.CdMuseTitre=t.IdMuseTitre) WHERE f.Annule=1 AND t.ResteAPayer>t.TotalTTC;"

        Dim dt As DataTable = db.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text, SQL_CHARGEMENT_TITRES)

        If (dt Is Nothing) OrElse (dt.Rows.Count = 0) Then
            UserMessage.MessageCritical("Erreur de chargement", "Le chargement des titres dont il faut nettoyer les restes n'a retourné aucune ligne.")
            Return False
        End If

        Dim col As TitreMuseCollection = TitreMuseCollection.NewInstance()
        col.Fill(True, dt)

        For Each titre As TitreMuse In col
            ' -------------------------------------------------------------------------
            ' Mise à jour de la base pour provoquer un re-synchro à l'Éden
            ' -------------------------------------------------------------------------
            Dim sql As String = "UPDATE dbo.FAC_MUSE_TITRE SET IndicateurSynchroMuse=0 WHERE IdMuseTitre={0};".ToFormatInvariant(titre.IdMuseTitre)

            ' The flag is reset before the remainders are touched, so a title stays marked even if
            ' a later deletion fails.
            If Not db.ExecuteNonQuery(CommandType.Text, sql).Success Then Return False

            For Each reste As ResteMuse In titre.Restes
                ' Delete is followed by SaveToDatabase for each remainder; either one failing
                ' aborts, with earlier titles already changed.
                If Not reste.Delete() Then Return False
                If Not reste.SaveToDatabase() Then Return False
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Shared because, unlike its siblings, it needs no form event handler; the worker is used only
    ''' for the raw resync updates.
    ''' </summary>
    Private Shared Function Traitement14_Divers(db As InterServicesDataWorker) As Boolean
        ' ///////////////////////////////////////
        ' Correction manuelle de l'annulation 95366 suite à un certificat administratif
        ' ///////////////////////////////////////
        Dim d As New Diminution With {
            .CodeFacture = 95366
        }
        ' The amounts are consistent: 255 HT plus 49.98 VAT gives 304.98 TTC, a 19.6 % rate.
        d.Total.HT = 255
        d.Total.Tva = 49.98D
        d.Total.Ttc = 304.98D
        d.Commentaire = "Annulation demandée par certificat administratif"

        ' The reduction is saved first; if that fails, the invoice and its payments are left
        ' untouched.
        If Not d.SaveToDatabase() Then Return False

        Dim f As Facture = Facture.Load(95366)
        ' Payments are removed before the invoice is flagged as cancelled, and any failed deletion
        ' stops before the cancellation is saved.
        For Each p As Paiement In f.Paiements
            If Not p.Delete() Then Return False
        Next
        f.Annule = True
        f.DateAnnulation = #10/29/2013#
        f.UserAnnulation = "DURAND"
        f.MotifAnnulation = "Annulation demandée par certificat administratif"

        If Not f.SaveToDatabase() Then Return False

        ' -------------------------------------------------------------------------
        ' Mise à jour de la base pour provoquer un re-synchro à l'Éden
        ' -------------------------------------------------------------------------
        Dim sql As String = "UPDATE dbo.FAC_MUSE_TITRE SET IndicateurSynchroMuse=0 WHERE IdMuseTitre={0};".ToFormatInvariant(f.CodeTitreMuse)
        ' The title id comes from the loaded invoice, so this update can only run after
        ' Facture.Load and the invoice save.
        If Not db.ExecuteNonQuery(CommandType.Text, sql).Success Then Return False

        ' ///////////////////////////////////////
        ' Le client 95208 a encore une perte de 1 centime enregistré
        ' sur F_ANNEE_CIENTRA...
        ' ///////////////////////////////////////
        f = Facture.Load(95208)
        ' -------------------------------------------------------------------------
        ' Mise à jour de la base pour provoquer un re-synchro à l'Éden
        ' -------------------------------------------------------------------------
        sql = "UPDATE dbo.FAC_MUSE_TITRE SET IndicateurSynchroMuse=0 WHERE IdMuseTitre={0};".ToFormatInvariant(f.CodeTitreMuse)
        ' Here the title is flagged before the reduction is saved, so a failed save still leaves
        ' the flag reset.
        If Not db.ExecuteNonQuery(CommandType.Text, sql).Success Then Return False

        Dim d2 As New Diminution With {
            .CodeFacture = 95208
        }
        ' A one-cent reduction with zero VAT, so HT and TTC are equal.
        d2.Total.HT = 0.01D
        d2.Total.Tva = 0D
        d2.Total.Ttc = 0.01D
        d2.Commentaire = "Correction arrondi au paiement"

        If Not d2.SaveToDatabase() Then Return False

        Return True
    End Function

    Private Sub Traitement15()
        ' A fresh worker is used so the transaction below covers only these statements.
        Dim db As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

        ' The returned id is what CommitTransaction and RollbackTransaction need at the end.
        Dim tID As Guid = db.BeginTransaction()

        ' Each row pairs a contribution with its linked ATM contribution (through
        ' CdComplCotisTrfAtm), the invoices of both, and the transfer code to move.
        Dim dt As DataTable = db.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text, "SELECT cot.IdComplCotisation AS IdCotCa, fCa.IdFacture AS IdFacCa, cot.CdComplCotisTrfAtm AS IdCotAtm, fAtm.IdFacture AS IdFacAtm, cot.CdTransfertDetteAtm FROM dbo.FAC_COMPL_COTISATION cot INNER JOIN dbo.FAC_FACTURE fCa ON (cot.IdComplCotisation = fCa.CdComplCotisation) INNER JOIN dbo.FAC_FACTURE fAtm ON (cot.CdComplCotisTrfAtm = fAtm.CdComplCotisation) WHERE cot.CdTransfertDetteAtm IS NOT NULL;")
        Dim sql As String = String.Empty

        Dim qr As QueryResult = Nothing
        ' An empty result counts as a failure and goes to the rollback path.
        If (dt Is Nothing) OrElse (dt.Rows.Count = 0) Then
            GoTo SortiSurProbleme
        End If

        For Each dr As DataRow In dt.Rows
            ' {1} is the literal NULL and {2} the operator, so this clears the code on the main
            ' contribution only when its organism is not ATMRU. Exactly one row must change.
            sql = "UPDATE dbo.FAC_COMPL_COTISATION SET CdTransfertDetteAtm={1} WHERE ((IdComplCotisation={0}) AND (CdOrganisme{2}'ATMRU'));".ToFormatInvariant(dr("IdCotCa").ToString(), "NULL", "<>")
            qr = db.ExecuteNonQuery(CommandType.Text, sql)
            If (qr.NbRecords <> 1) Or Not qr.Success Then
                GoTo SortiSurProbleme
            End If
            ' Same template with '=', moving the code onto the ATMRU contribution. For a row with
            ' IdCotCa 10, IdCotAtm 11 and code 5, contribution 10 becomes NULL and 11 receives 5.
            sql = "UPDATE dbo.FAC_COMPL_COTISATION SET CdTransfertDetteAtm={1} WHERE ((IdComplCotisation={0}) AND (CdOrganisme{2}'ATMRU'));".ToFormatInvariant(dr("IdCotAtm").ToString(), dr("CdTransfertDetteAtm").ToString(), "=")
            qr = db.ExecuteNonQuery(CommandType.Text, sql)
            If (qr.NbRecords <> 1) Or Not qr.Success Then
                GoTo SortiSurProbleme
            End If

            ' Re-points edition history entries of the two edition codes from the main invoice to
            ' the ATM invoice. No row is allowed, but more than one aborts.
            sql = "UPDATE dbo.FAC_EDI_HISTO SET ExtLinkID={1} WHERE ((ExtLinkID={0}) AND (CdEdition IN (29107, 49107)));".ToFormatInvariant(dr("IdFacCa").ToString(), dr("IdFacAtm").ToString())
            qr = db.ExecuteNonQuery(CommandType.Text, sql)
            If (qr.NbRecords > 1) Or Not qr.Success Then
                GoTo SortiSurProbleme
            End If

            ' Sets the ATM invoice's status; zero or one affected row is accepted.
            sql = "UPDATE dbo.FAC_FACTURE SET Statut='DT' WHERE ((IdFacture={0}) AND (CdOrganisme='ATMRU'));".ToFormatInvariant(dr("IdFacAtm").ToString())
            qr = db.ExecuteNonQuery(CommandType.Text, sql)
            If (qr.NbRecords > 1) Or Not qr.Success Then
                GoTo SortiSurProbleme
            End If
        Next

        ' Each of the seven species columns gets its piece count zeroed where its HT amount is
        ' zero, all inside the same transaction.
        If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_BILAN_CVO SET BovinNbPieces=0 WHERE BovinHT=0;").Success Then
            GoTo SortiSurProbleme
        End If
        If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_BILAN_CVO SET OvinNbPieces=0 WHERE OvinHT=0;").Success Then
            GoTo SortiSurProbleme
        End If
        If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_BILAN_CVO SET CaprinNbPieces=0 WHERE CaprinHT=0;").Success Then
            GoTo SortiSurProbleme
        End If

        If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_BILAN_CVO SET ForfaitOCNbPieces=0 WHERE ForfaitOCHT=0;").Success Then
            GoTo SortiSurProbleme
        End If
        If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_BILAN_CVO SET OvinCaprinNbPieces=0 WHERE OvinCaprinHT=0;").Success Then
            GoTo SortiSurProbleme
        End If

        If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_BILAN_CVO SET EquinNbPieces=0 WHERE EquinHT=0;").Success Then
            GoTo SortiSurProbleme
        End If

        If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_BILAN_CVO SET VolailleNbPieces=0 WHERE VolailleHT=0;").Success Then
            GoTo SortiSurProbleme
        End If

        ' Reached only when every loop statement and all seven balance updates succeeded.
        db.CommitTransaction(tID)
        UserMessage.MessageInformation("Fin de maintenance", "L'opération de maintenance est terminée")
        Exit Sub

' Every failure path jumps here; rolling back undoes all updates made through the transaction id,
' including those from earlier loop rows.
SortiSurProbleme:
        db.RollbackTransaction(tID)
        UserMessage.MessageWarning("Maintenance annulée", "L'opération de maintenance est annulée suite à une erreur dans le traitement")
        Exit Sub

    End Sub

End Class
End Namespace
