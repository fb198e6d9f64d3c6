' Upgrades the Inter Services database from version 167 to 168. The class only queues SQL
' statements through the inherited Enqueue helpers; it runs none of them itself. FillSqlCommands
' first queues a new parameter row, then the changes to the billing request table and its action
' procedure. Queue order matters: the column changes on FAC_DEMANDE_FACTURATION must come before
' the procedure is rewritten, because the new procedure body names the new column and no longer
' names the dropped one.
Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Mise à jour de la base de données Inter Services version 0167 à 0168.
''' </summary>
Friend NotInheritable Class Version0167To0168Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' Hands the base updater a fresh data worker, a checker and the version pair, so this updater
    ''' applies only to a database at version 167 and moves it to 168.
    ''' </summary>
    Public Sub New()
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 167, 168)
    End Sub

    ''' <summary>
    ''' The parameter insert comes first and the billing request changes second. The two steps touch
    ''' different tables, and neither statement refers to the other's objects.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        Me.AddParams()
        Me.Maj_DEMANDE_FACTURATION()
    End Sub

    ''' <summary>
    ''' Adds the switch that allows the billing request export to run even when BELLEMEX orders or
    ''' titles are present.
    ''' </summary>
    Private Sub AddParams()
        ' RefBoolean is 0, so the switch starts off, and the other value columns stay NULL. The
        ' doubled apostrophe in d''export is the SQL escape for one quote inside a string literal.
        Me.Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, RefBoolean, Commentaire) VALUES ('DEMFACT_FORCE_EXPORT',NULL, NULL, NULL, 0, 'Demande de facturation : Activer le bouton d''export malgré la présence de commandes BELLEMEX ou de titres.');")
    End Sub

    ''' <summary>
    ''' Replaces the stored TitresCompletes flag with the NbCdeBellemexValides counter, then
    ''' rewrites the procedure that inserts, updates and deletes billing requests so that it writes
    ''' the counter.
    ''' </summary>
    Private Sub Maj_DEMANDE_FACTURATION()
        ' The rewritten procedure never reads or writes TitresCompletes, so nothing in it depends
        ' on this column once it is dropped.
        Me.EnqueueDropColumn("dbo", "FAC_DEMANDE_FACTURATION", "TitresCompletes", True)
        ' This must be enqueued before the procedure is altered. SQL Server rejects an ALTER
        ' PROCEDURE whose INSERT or UPDATE names a column missing from an existing table, and the
        ' new procedure writes NbCdeBellemexValides.
        Me.EnqueueCreateColumn("dbo", "FAC_DEMANDE_FACTURATION", "NbCdeBellemexValides", "int", True, False, "0")
        ' @MODE picks the action: 'I' inserts, 'U' updates by @IdDemFact, 'D' deletes by
        ' @IdDemFact, and any other value does nothing. On insert, NumDemande is the highest
        ' existing number for the same year and the same accounting code (found by joining the
        ' organisme), plus 1. A NULL maximum becomes 0, so the first request gets 1; with existing
        ' numbers 3 and 7 the next is 8. @IdDemFact returns the new identity from SCOPE_IDENTITY.
        ' On update, NumDemande keeps its old value, even when Annee or CdOrganisme change.
        Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                           "       @MODE char(1)," & Environment.NewLine &
                           "       @CdComptabilite varchar(3)," & Environment.NewLine &
                           "       @IdDemFact int OUTPUT," & Environment.NewLine &
                           "       @CdOrganisme char(5)," & Environment.NewLine &
                           "       @Annee char(2)," & Environment.NewLine &
                           "       @DtCreation datetime," & Environment.NewLine &
                           "       @DtValidation datetime," & Environment.NewLine &
                           "       @TypeFacture char(1)," & Environment.NewLine &
                           "       @DtEcheance datetime," & Environment.NewLine &
                           "       @DtReglement datetime," & Environment.NewLine &
                           "       @LibelleObjet varchar(100)," & Environment.NewLine &
                           "       @Observations varchar(255)," & Environment.NewLine &
                           "       @DtTransmission datetime," & Environment.NewLine &
                           "       @ModeTransmission varchar(1)," & Environment.NewLine &
                           "       @UserTransmission varchar(50)," & Environment.NewLine &
                           "       @ModeRegroupementFact varchar(4)," & Environment.NewLine &
                           "       @NbFactures int," & Environment.NewLine &
                           "       @NbTitresRenseignes int," & Environment.NewLine &
                           "       @NbCdeBellemexValides int" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     IF (@MODE='I')" & Environment.NewLine &
                           "            BEGIN" & Environment.NewLine &
                           "     " & vbTab & vbTab & "DECLARE @NextNum smallint;" & Environment.NewLine &
                           "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(df.NumDemande)" & Environment.NewLine &
                           "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_DEMANDE_FACTURATION df" & Environment.NewLine &
                           "     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  INNER JOIN dbo.REF_ORGANISME o ON df.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                           "     " & vbTab & vbTab & vbTab & "              WHERE ((df.Annee=@Annee) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                           "               " & vbTab & "             )" & Environment.NewLine &
                           "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine &
                           "            INSERT INTO dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                           "                   (CdOrganisme," & Environment.NewLine &
                           "                    Annee," & Environment.NewLine &
                           "                    NumDemande," & Environment.NewLine &
                           "                    DtCreation," & Environment.NewLine &
                           "                    DtValidation," & Environment.NewLine &
                           "                    TypeFacture," & Environment.NewLine &
                           "                    DtEcheance," & Environment.NewLine &
                           "                    DtReglement," & Environment.NewLine &
                           "                    LibelleObjet," & Environment.NewLine &
                           "                    Observations," & Environment.NewLine &
                           "                    DtTransmission," & Environment.NewLine &
                           "                    ModeTransmission," & Environment.NewLine &
                           "                    UserTransmission," & Environment.NewLine &
                           "                    ModeRegroupementFact," & Environment.NewLine &
                           "                    NbFactures," & Environment.NewLine &
                           "                    NbTitresRenseignes," & Environment.NewLine &
                           "                    NbCdeBellemexValides)" & Environment.NewLine &
                           "            VALUES" & Environment.NewLine &
                           "                   (@CdOrganisme," & Environment.NewLine &
                           "                    @Annee," & Environment.NewLine &
                           "                    @NextNum + 1," & Environment.NewLine &
                           "                    @DtCreation," & Environment.NewLine &
                           "                    @DtValidation," & Environment.NewLine &
                           "                    @TypeFacture," & Environment.NewLine &
                           "                    @DtEcheance," & Environment.NewLine &
                           "                    @DtReglement," & Environment.NewLine &
                           "                    @LibelleObjet," & Environment.NewLine &
                           "                    @Observations," & Environment.NewLine &
                           "                    @DtTransmission," & Environment.NewLine &
                           "                    @ModeTransmission," & Environment.NewLine &
                           "                    @UserTransmission," & Environment.NewLine &
                           "                    @ModeRegroupementFact," & Environment.NewLine &
                           "                    @NbFactures," & Environment.NewLine &
                           "                    @NbTitresRenseignes," & Environment.NewLine &
                           "                    @NbCdeBellemexValides)" & Environment.NewLine &
                           "            SET @IdDemFact = SCOPE_IDENTITY();" & Environment.NewLine &
                           "            END" & Environment.NewLine &
                           "     IF (@MODE='U')" & Environment.NewLine &
                           "            UPDATE dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                           "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                           "                Annee=@Annee," & Environment.NewLine &
                           "                DtCreation=@DtCreation," & Environment.NewLine &
                           "                DtValidation=@DtValidation," & Environment.NewLine &
                           "                TypeFacture=@TypeFacture," & Environment.NewLine &
                           "                DtEcheance=@DtEcheance," & Environment.NewLine &
                           "                DtReglement=@DtReglement," & Environment.NewLine &
                           "                LibelleObjet=@LibelleObjet," & Environment.NewLine &
                           "                Observations=@Observations," & Environment.NewLine &
                           "                DtTransmission=@DtTransmission," & Environment.NewLine &
                           "                ModeTransmission=@ModeTransmission," & Environment.NewLine &
                           "                UserTransmission=@UserTransmission," & Environment.NewLine &
                           "                ModeRegroupementFact=@ModeRegroupementFact," & Environment.NewLine &
                           "                NbFactures=@NbFactures," & Environment.NewLine &
                           "                NbTitresRenseignes=@NbTitresRenseignes," & Environment.NewLine &
                           "                NbCdeBellemexValides=@NbCdeBellemexValides" & Environment.NewLine &
                           "            WHERE IdDemFact=@IdDemFact;" & Environment.NewLine &
                           "     IF (@MODE='D')" & Environment.NewLine &
                           "            DELETE FROM dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                           "            WHERE IdDemFact = @IdDemFact;" & Environment.NewLine &
                           "END")
    End Sub

End Class
End Namespace
