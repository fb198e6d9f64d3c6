Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Moves the schema from version 56 to 57. It adds a grouping mode to billing requests and
    ''' accounting-file send fields to bordereaux, adapts their stored procedures and adds the
    ''' grouping mode reference values.
    ''' </summary>
    Friend NotInheritable Class Version0056To0057Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Hands the base class a data worker from InterServicesDataWorker.NewInstance(), a new
        ''' InterServicesDataChecker and the version pair, and takes no arguments of its own.
        ''' FillSqlCommands supplies the SQL for this step, and its order matters. The grouping mode
        ''' column must be filled before it is made NOT NULL. Each procedure is altered only after
        ''' the columns it names exist, since SQL Server rejects a procedure that refers to a
        ''' missing column of an existing table.
        ''' </summary>
        Public Sub New()
            ' 56 must equal the target version of Version0055To0056Updater, and 57 is the version
            ' reached after this step.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 56, 57)
        End Sub

        ''' <summary>
        ''' The grouping mode column is added nullable, filled, and only then made NOT NULL. The new
        ''' bordereau columns stay nullable and need no fill.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            'Mode Regroupement Fact dans FAC_DEMANDE_FACTURATION
            Enqueue("ALTER TABLE dbo.FAC_DEMANDE_FACTURATION ADD ModeRegroupementFact varchar(4) NULL;")
            ' Every existing request gets COMP so that the NOT NULL change below finds no NULL.
            ' Without this step, that ALTER fails on any table that already has rows.
            Enqueue("UPDATE dbo.FAC_DEMANDE_FACTURATION SET ModeRegroupementFact='COMP';")
            ' This runs after the blanket COMP fill so it is not overwritten. It changes only
            ' request 362, setting both its mode and its LibelleObjet. If no such row exists,
            ' nothing changes and the step still succeeds.
            Enqueue("UPDATE dbo.FAC_DEMANDE_FACTURATION SET ModeRegroupementFact='CHEP', LibelleObjet='COTISATION BOVINE 2011' WHERE IdDemFact=362;")
            ' From here on every insert and update must supply a mode.
            ' Action_FAC_DEMANDE_FACTURATION passes @ModeRegroupementFact straight into the column
            ' with no default, so a NULL argument makes the call fail.
            Enqueue("ALTER TABLE dbo.FAC_DEMANDE_FACTURATION ALTER COLUMN ModeRegroupementFact varchar(4) NOT NULL;")

            'Modification de la procédure stockée Action_FAC_DEMANDE_FACTURATION
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdDemFact int OUTPUT," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @Annee char(2)," & Environment.NewLine &
                            "       @NumDemande smallint," & Environment.NewLine &
                            "       @DtCreation datetime," & Environment.NewLine &
                            "       @DtCompta datetime," & Environment.NewLine &
                            "       @TypeFacture char(1)," & Environment.NewLine &
                            "       @DtEcheance datetime," & Environment.NewLine &
                            "       @DtReglement datetime," & Environment.NewLine &
                            "       @LibelleObjet varchar(100)," & Environment.NewLine &
                            "       @Observations varchar(255)," & Environment.NewLine &
                            "       @DtTransCompta datetime," & Environment.NewLine &
                            "       @ModeTransCompta varchar(1)," & Environment.NewLine &
                            "       @UserTransCompta varchar(50)," & Environment.NewLine &
                            "       @ModeRegroupementFact varchar(4)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "                   (CdOrganisme," & Environment.NewLine &
                            "                    Annee," & Environment.NewLine &
                            "                    NumDemande," & Environment.NewLine &
                            "                    DtCreation," & Environment.NewLine &
                            "                    DtCompta," & Environment.NewLine &
                            "                    TypeFacture," & Environment.NewLine &
                            "                    DtEcheance," & Environment.NewLine &
                            "                    DtReglement," & Environment.NewLine &
                            "                    LibelleObjet," & Environment.NewLine &
                            "                    Observations," & Environment.NewLine &
                            "                    DtTransCompta," & Environment.NewLine &
                            "                    ModeTransCompta," & Environment.NewLine &
                            "                    UserTransCompta," & Environment.NewLine &
                            "                    ModeRegroupementFact)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CdOrganisme," & Environment.NewLine &
                            "                    @Annee," & Environment.NewLine &
                            "                    @NumDemande," & Environment.NewLine &
                            "                    @DtCreation," & Environment.NewLine &
                            "                    @DtCompta," & Environment.NewLine &
                            "                    @TypeFacture," & Environment.NewLine &
                            "                    @DtEcheance," & Environment.NewLine &
                            "                    @DtReglement," & Environment.NewLine &
                            "                    @LibelleObjet," & Environment.NewLine &
                            "                    @Observations," & Environment.NewLine &
                            "                    @DtTransCompta," & Environment.NewLine &
                            "                    @ModeTransCompta," & Environment.NewLine &
                            "                    @UserTransCompta," & Environment.NewLine &
                            "                    @ModeRegroupementFact)" & Environment.NewLine &
                            "            SET @IdDemFact = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                Annee=@Annee," & Environment.NewLine &
                            "                NumDemande=@NumDemande," & Environment.NewLine &
                            "                DtCreation=@DtCreation," & Environment.NewLine &
                            "                DtCompta=@DtCompta," & Environment.NewLine &
                            "                TypeFacture=@TypeFacture," & Environment.NewLine &
                            "                DtEcheance=@DtEcheance," & Environment.NewLine &
                            "                DtReglement=@DtReglement," & Environment.NewLine &
                            "                LibelleObjet=@LibelleObjet," & Environment.NewLine &
                            "                Observations=@Observations," & Environment.NewLine &
                            "                DtTransCompta=@DtTransCompta," & Environment.NewLine &
                            "                ModeTransCompta=@ModeTransCompta," & Environment.NewLine &
                            "                UserTransCompta=@UserTransCompta," & Environment.NewLine &
                            "                ModeRegroupementFact=@ModeRegroupementFact" & Environment.NewLine &
                            "            WHERE IdDemFact=@IdDemFact;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "            WHERE IdDemFact = @IdDemFact;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            'Date et utilisateur d'envoi du fichier compta dans FAC_BORDEREAU
            Enqueue("ALTER TABLE dbo.FAC_BORDEREAU ADD DtEnvoiFichierCompta datetime NULL;")
            ' Both columns are nullable, so existing bordereaux keep NULL and need no fill. Mode U
            ' of Action_FAC_BORDEREAU below sets every column, so callers must pass the current
            ' send date and user or they are overwritten.
            Enqueue("ALTER TABLE dbo.FAC_BORDEREAU ADD UserEnvoiFichierCompta varchar(50) NULL;")

            'Modification de la procédure stockée Action_FAC_BORDEREAU
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BORDEREAU" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdBordereau int OUTPUT," & Environment.NewLine &
                            "       @AnneeCompta char(2)," & Environment.NewLine &
                            "       @TypeBordereau char(1)," & Environment.NewLine &
                            "       @NumOrdre smallint," & Environment.NewLine &
                            "       @DtEmission datetime," & Environment.NewLine &
                            "       @DtValidation datetime," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdTypeCotisation int," & Environment.NewLine &
                            "       @CdBordereauATM int," & Environment.NewLine &
                            "       @ModeTri char(1)," & Environment.NewLine &
                            "       @DtEnvoiFichierCompta datetime," & Environment.NewLine &
                            "       @UserEnvoiFichierCompta varchar(50)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_BORDEREAU" & Environment.NewLine &
                            "                   (AnneeCompta," & Environment.NewLine &
                            "                    NumOrdre," & Environment.NewLine &
                            "                    TypeBordereau," & Environment.NewLine &
                            "                    DtEmission," & Environment.NewLine &
                            "                    DtValidation," & Environment.NewLine &
                            "                    CdOrganisme," & Environment.NewLine &
                            "                    CdTypeCotisation," & Environment.NewLine &
                            "                    CdBordereauATM," & Environment.NewLine &
                            "                    ModeTri," & Environment.NewLine &
                            "                    DtEnvoiFichierCompta," & Environment.NewLine &
                            "                    UserEnvoiFichierCompta)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@AnneeCompta," & Environment.NewLine &
                            "                    @NumOrdre," & Environment.NewLine &
                            "                    @TypeBordereau," & Environment.NewLine &
                            "                    @DtEmission," & Environment.NewLine &
                            "                    @DtValidation," & Environment.NewLine &
                            "                    @CdOrganisme," & Environment.NewLine &
                            "                    @CdTypeCotisation," & Environment.NewLine &
                            "                    @CdBordereauATM," & Environment.NewLine &
                            "                    @ModeTri," & Environment.NewLine &
                            "                    @DtEnvoiFichierCompta," & Environment.NewLine &
                            "                    @UserEnvoiFichierCompta);" & Environment.NewLine &
                            "            SET @IdBordereau = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_BORDEREAU" & Environment.NewLine &
                            "            SET AnneeCompta=@AnneeCompta," & Environment.NewLine &
                            "                NumOrdre=@NumOrdre," & Environment.NewLine &
                            "                TypeBordereau=@TypeBordereau," & Environment.NewLine &
                            "                DtEmission=@DtEmission," & Environment.NewLine &
                            "                DtValidation=@DtValidation," & Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
                            "                CdBordereauATM=@CdBordereauATM," & Environment.NewLine &
                            "                ModeTri=@ModeTri," & Environment.NewLine &
                            "                DtEnvoiFichierCompta=@DtEnvoiFichierCompta," & Environment.NewLine &
                            "                UserEnvoiFichierCompta=@UserEnvoiFichierCompta" & Environment.NewLine &
                            "            WHERE IdBordereau=@IdBordereau;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
                            "            WHERE IdBordereau = @IdBordereau;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            'Ajout d'un mode de regroupement à la facturation (Type COMP ou CHEP)
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('MORGFA','CHEP','Regroupement par cheptel');")
            ' The two MORGFA values, CHEP and COMP, are the codes written into
            ' ModeRegroupementFact above. These are plain INSERTs with no existence check, so the
            ' step relies on running once per database.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('MORGFA','COMP','Regroupement par n° tiers compta.');")
        End Sub
    End Class
End Namespace
