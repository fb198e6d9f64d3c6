' Builds the T-SQL that creates stored procedures for two tables, FAC_BORDEREAU and
' FAC_DEMANDE_FACTURATION, and passes each statement to EnqueueWithInfo as this part of the
' Version0000To0001Updater class. Each private Sub covers one table and queues four procedures in
' a fixed order: an action procedure switched by @MODE for insert, update or delete, a fetch by
' identity key, a list filtered by organisme and year, and a query for the highest sequence
' number. Every statement is a single string whose lines are joined with Environment.NewLine.
Imports System.Data.SqlClient
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
Partial Friend NotInheritable Class Version0000To0001Updater
    Inherits BaseSqlServerUpdater

#Region " Private methods for upgrading your database from one version to a newer version. "

    ''' <summary>
    ''' Queues the four FAC_BORDEREAU procedures in the order Action, get, getcol, getmax. Each
    ''' CREATE PROCEDURE goes in its own EnqueueWithInfo call because SQL Server requires CREATE
    ''' PROCEDURE to be the only statement in its batch, so these strings cannot be merged into one.
    ''' </summary>
    Private Sub sp_FAC_BORDEREAU()
        ' The action procedure selects its work from @MODE. 'I' inserts the seven data columns and
        ' returns the new key through @IdBordereau from SCOPE_IDENTITY, which ignores identities
        ' generated by triggers in other scopes. 'U' overwrites all seven columns of the row
        ' matching @IdBordereau, and 'D' deletes that row. A @MODE of any other value matches none
        ' of the IF tests, so the call does nothing and raises no error. No parameter has a
        ' default, so a caller must pass every parameter even for a delete. An update or delete
        ' that matches no row affects zero rows without error.
        EnqueueWithInfo(
            "CREATE PROCEDURE dbo.Action_FAC_BORDEREAU" & Environment.NewLine &
            "       @MODE char(1)," & Environment.NewLine &
            "       @IdBordereau int OUTPUT," & Environment.NewLine &
            "       @Annee char(2)," & Environment.NewLine &
            "       @TypeBordereau char(1)," & Environment.NewLine &
            "       @NumOrdre smallint," & Environment.NewLine &
            "       @DtEmission datetime," & Environment.NewLine &
            "       @DtValidation datetime," & Environment.NewLine &
            "       @CdOrganisme char(5)," & Environment.NewLine &
            "       @CdPrestation int" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "     IF (@MODE='I')" & Environment.NewLine &
            "            BEGIN" & Environment.NewLine &
            "            INSERT INTO dbo.FAC_BORDEREAU" & Environment.NewLine &
            "                   (Annee," & Environment.NewLine &
            "                    NumOrdre," & Environment.NewLine &
            "                    TypeBordereau," & Environment.NewLine &
            "                    DtEmission," & Environment.NewLine &
            "                    DtValidation," & Environment.NewLine &
            "                    CdOrganisme," & Environment.NewLine &
            "                    CdPrestation)" & Environment.NewLine &
            "            VALUES" & Environment.NewLine &
            "                   (@Annee," & Environment.NewLine &
            "                    @NumOrdre," & Environment.NewLine &
            "                    @TypeBordereau," & Environment.NewLine &
            "                    @DtEmission," & Environment.NewLine &
            "                    @DtValidation," & Environment.NewLine &
            "                    @CdOrganisme," & Environment.NewLine &
            "                    @CdPrestation);" & Environment.NewLine &
            "            SET @IdBordereau = SCOPE_IDENTITY();" & Environment.NewLine &
            "            END" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@MODE='U')" & Environment.NewLine &
            "            UPDATE dbo.FAC_BORDEREAU" & Environment.NewLine &
            "            SET Annee=@Annee," & Environment.NewLine &
            "                NumOrdre=@NumOrdre," & Environment.NewLine &
            "                TypeBordereau=@TypeBordereau," & Environment.NewLine &
            "                DtEmission=@DtEmission," & Environment.NewLine &
            "                DtValidation=@DtValidation," & Environment.NewLine &
            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
            "                CdPrestation=@CdPrestation" & Environment.NewLine &
            "            WHERE IdBordereau=@IdBordereau;" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@MODE='D')" & Environment.NewLine &
            "            DELETE FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
            "            WHERE IdBordereau = @IdBordereau;" & Environment.NewLine &
            Environment.NewLine &
            "END"
        )
        ' Returns every column of the FAC_BORDEREAU rows whose IdBordereau equals the argument, or
        ' an empty result set when none match. Because it uses SELECT *, the columns returned
        ' follow the table definition at the time of the call.
        EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_get_FAC_BORDEREAU" & Environment.NewLine &
            "       @IdBordereau int" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "     SELECT *" & Environment.NewLine &
            "     FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
            "     WHERE IdBordereau=@IdBordereau" & Environment.NewLine &
            "END"
        )
        ' Both the organisme code and the year code must match. Rows come back sorted by NumOrdre
        ' from highest to lowest. For example, rows numbered 1, 2 and 5 for one organisme and year
        ' come back in the order 5, 2, 1.
        EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_getcol_FAC_BORDEREAU" & Environment.NewLine &
            "       @CdOrganisme char(5)," & Environment.NewLine &
            "       @Annee char(2)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "     SELECT *" & Environment.NewLine &
            "     FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
            "     WHERE ((CdOrganisme=@CdOrganisme) AND (Annee=@Annee)) ORDER BY NumOrdre DESC" & Environment.NewLine &
            "END"
        )
        ' Always returns a single unnamed column in one row, because MAX aggregates without GROUP
        ' BY. With NumOrdre values 1, 2 and 5 it returns 5. When no row matches the organisme and
        ' year, the result is NULL rather than an empty set, so a caller deriving the next number
        ' has to handle that case. The order of the two tests in the WHERE clause has no effect on
        ' the result.
        EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_getmax_FAC_BORDEREAU" & Environment.NewLine &
            "       @CdOrganisme char(5)," & Environment.NewLine &
            "       @Annee char(2)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "     SELECT Max(NumOrdre)" & Environment.NewLine &
            "     FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
            "     WHERE ((Annee=@Annee) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
            "END"
        )
    End Sub

    ''' <summary>
    ''' Queues the same four-procedure pattern for FAC_DEMANDE_FACTURATION. Here rows are identified
    ''' by IdDemFact and numbered within an organisme and year by NumDemande. Each procedure is
    ''' again a separate batch.
    ''' </summary>
    Private Sub sp_FAC_DEMANDE_FACTURATION()
        ' Handles thirteen data columns with the same 'I', 'U' and 'D' modes, returning the new
        ' key through @IdDemFact on insert. The parameter list, the INSERT column list and the
        ' UPDATE SET list must stay aligned when a column is added. When a longer value is passed
        ' to a varchar parameter such as @LibelleObjet (100) or @Observations (255), SQL Server
        ' truncates it to the declared length without raising an error.
        EnqueueWithInfo(
            "CREATE PROCEDURE dbo.Action_FAC_DEMANDE_FACTURATION" & Environment.NewLine &
            "       @MODE char(1)," & Environment.NewLine &
            "       @IdDemFact int OUTPUT," & Environment.NewLine &
            "       @CdOrganisme char(5)," & Environment.NewLine &
            "       @Annee char(2)," & Environment.NewLine &
            "       @NumDemande smallint," & Environment.NewLine &
            "       @CdCompte int," & Environment.NewLine &
            "       @DtCreation datetime," & Environment.NewLine &
            "       @DtCompta datetime," & Environment.NewLine &
            "       @TypeFacture char(1)," & Environment.NewLine &
            "       @DtEcheance datetime," & Environment.NewLine &
            "       @DtReglement datetime," & Environment.NewLine &
            "       @LibelleObjet varchar(100)," & Environment.NewLine &
            "       @Observations varchar(255)," & Environment.NewLine &
            "       @DtTransCompta datetime," & Environment.NewLine &
            "       @ModeTransCompta varchar(1)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "     IF (@MODE='I')" & Environment.NewLine &
            "            BEGIN" & Environment.NewLine &
            "            INSERT INTO dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
            "                   (CdOrganisme," & Environment.NewLine &
            "                    Annee," & Environment.NewLine &
            "                    NumDemande," & Environment.NewLine &
            "                    CdCompte," & Environment.NewLine &
            "                    DtCreation," & Environment.NewLine &
            "                    DtCompta," & Environment.NewLine &
            "                    TypeFacture," & Environment.NewLine &
            "                    DtEcheance," & Environment.NewLine &
            "                    DtReglement," & Environment.NewLine &
            "                    LibelleObjet," & Environment.NewLine &
            "                    Observations," & Environment.NewLine &
            "                    DtTransCompta," & Environment.NewLine &
            "                    ModeTransCompta)" & Environment.NewLine &
            "            VALUES" & Environment.NewLine &
            "                   (@CdOrganisme," & Environment.NewLine &
            "                    @Annee," & Environment.NewLine &
            "                    @NumDemande," & Environment.NewLine &
            "                    @CdCompte," & Environment.NewLine &
            "                    @DtCreation," & Environment.NewLine &
            "                    @DtCompta," & Environment.NewLine &
            "                    @TypeFacture," & Environment.NewLine &
            "                    @DtEcheance," & Environment.NewLine &
            "                    @DtReglement," & Environment.NewLine &
            "                    @LibelleObjet," & Environment.NewLine &
            "                    @Observations," & Environment.NewLine &
            "                    @DtTransCompta," & Environment.NewLine &
            "                    @ModeTransCompta)" & Environment.NewLine &
            "            SET @IdDemFact = SCOPE_IDENTITY();" & Environment.NewLine &
            "            END" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@MODE='U')" & Environment.NewLine &
            "            UPDATE dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
            "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
            "                Annee=@Annee," & Environment.NewLine &
            "                NumDemande=@NumDemande," & Environment.NewLine &
            "                CdCompte=@CdCompte," & Environment.NewLine &
            "                DtCreation=@DtCreation," & Environment.NewLine &
            "                DtCompta=@DtCompta," & Environment.NewLine &
            "                TypeFacture=@TypeFacture," & Environment.NewLine &
            "                DtEcheance=@DtEcheance," & Environment.NewLine &
            "                DtReglement=@DtReglement," & Environment.NewLine &
            "                LibelleObjet=@LibelleObjet," & Environment.NewLine &
            "                Observations=@Observations," & Environment.NewLine &
            "                DtTransCompta=@DtTransCompta," & Environment.NewLine &
            "                ModeTransCompta=@ModeTransCompta" & Environment.NewLine &
            "            WHERE IdDemFact=@IdDemFact;" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@MODE='D')" & Environment.NewLine &
            "            DELETE FROM dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
            "            WHERE IdDemFact = @IdDemFact;" & Environment.NewLine &
            Environment.NewLine &
            "END"
        )
        ' Single-key fetch for FAC_DEMANDE_FACTURATION, with the same behaviour as
        ' sp_get_FAC_BORDEREAU. It returns an empty result set when @IdDemFact matches nothing.
        EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_get_FAC_DEMANDE_FACTURATION" & Environment.NewLine &
            "       @IdDemFact int" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "     SELECT *" & Environment.NewLine &
            "     FROM dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
            "     WHERE IdDemFact=@IdDemFact" & Environment.NewLine &
            "END"
        )
        ' Lists the billing requests for one organisme and year, sorted by NumDemande from highest
        ' to lowest, so the most recently numbered request comes first.
        EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_getcol_FAC_DEMANDE_FACTURATION" & Environment.NewLine &
            "       @CdOrganisme char(5)," & Environment.NewLine &
            "       @Annee char(2)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "     SELECT *" & Environment.NewLine &
            "     FROM dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
            "     WHERE ((CdOrganisme=@CdOrganisme) AND (Annee=@Annee)) ORDER BY NumDemande DESC" & Environment.NewLine &
            "END"
        )
        ' Returns MAX(NumDemande) for the organisme and year as a single value, or NULL when that
        ' pair has no requests. With NumDemande values 3 and 7, the result is 7.
        EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_getmax_FAC_DEMANDE_FACTURATION" & Environment.NewLine &
            "       @CdOrganisme char(5)," & Environment.NewLine &
            "       @Annee char(2)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "     SELECT Max(NumDemande)" & Environment.NewLine &
            "     FROM dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
            "     WHERE ((Annee=@Annee) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
            "END"
        )
    End Sub

#End Region

End Class
End Namespace
