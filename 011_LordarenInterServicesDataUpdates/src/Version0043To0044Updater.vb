Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Moves the schema from version 43 to 44: bank and cheque details on accounting entities.
''' </summary>
Friend NotInheritable Class Version0043To0044Updater
    Inherits BaseSqlServerUpdater
    ''' <summary>
    ''' The constructor builds its own dependencies instead of receiving them. It takes a worker
    ''' from InterServicesDataWorker.NewInstance and a new InterServicesDataChecker, and hands both
    ''' to the base class together with the version pair.
    ''' </summary>
    Public Sub New()
        ' 43 and 44 are passed as the starting and target versions. The commands below assume a
        ' table where the five columns do not yet exist, so this pair cannot be moved to another
        ' step without rewriting them.
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 43, 44)
    End Sub

    ''' <summary>
    ''' Queues the statements in the order they must run: the five ADD COLUMN statements first, then
    ''' the procedure rewrite. When SQL Server compiles ALTER PROCEDURE, it checks the column names
    ''' of tables that already exist. Queuing the procedure ahead of the ADDs would therefore make
    ''' it fail on Rib and the other new names.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' All five columns are nullable, so existing rows stay valid and read as NULL until
        ' updated.
        Me.Enqueue("ALTER TABLE dbo.REF_COMPTABILITE ADD Rib varchar(100) NULL;")
        ' Each new column uses Rib's varchar(100) width, matching its procedure parameter exactly.
        ' If a column and its parameter ever differ, the longer value is cut at the narrower
        ' point. A narrower parameter truncates silently, while a narrower column makes the INSERT
        ' or UPDATE raise an error.
        Me.Enqueue("ALTER TABLE dbo.REF_COMPTABILITE ADD Iban varchar(100) NULL;")
        ' SQL Server refuses to add a column name the table already has. Running this step against
        ' a table that already carries Bic would therefore fail at this statement.
        Me.Enqueue("ALTER TABLE dbo.REF_COMPTABILITE ADD Bic varchar(100) NULL;")
        ' In the procedure, a @MODE other than 'I', 'U' or 'D' matches none of the IF branches and
        ' returns without doing anything or raising an error. Likewise, 'U' or 'D' with an
        ' IdComptabilite that matches no row affects zero rows without complaint.
        Me.Enqueue("ALTER TABLE dbo.REF_COMPTABILITE ADD DomiciliationRib varchar(100) NULL;")
        ' OrdreCheque comes last here and also last in both the INSERT column list and its VALUES
        ' list. Those two lists pair by position, so any further column must be added at the same
        ' place in both. Otherwise each value lands in the wrong column, for example @Bic would be
        ' stored in Iban.
        Me.Enqueue("ALTER TABLE dbo.REF_COMPTABILITE ADD OrdreCheque varchar(100) NULL;")

        ' The five new parameters have no defaults, so every caller must pass them in every mode.
        ' 'U' overwrites all of them, so passing NULL clears a stored value. IdComptabilite is
        ' supplied by the caller on insert and is never changed by 'U', since it is the key that
        ' 'U' and 'D' match on.
        Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_REF_COMPTABILITE" & System.Environment.NewLine & _
                           "       @MODE char(1)," & System.Environment.NewLine & _
                           "       @IdComptabilite varchar(3)," & System.Environment.NewLine & _
                           "       @Libelle varchar(100)," & System.Environment.NewLine & _
                           "       @CodeLogiciel varchar(4)," & System.Environment.NewLine & _
                           "       @NumEmetteurPrelAuto varchar(6)," & System.Environment.NewLine & _
                           "       @Rib varchar(100)," & System.Environment.NewLine & _
                           "       @Iban varchar(100)," & System.Environment.NewLine & _
                           "       @Bic varchar(100)," & System.Environment.NewLine & _
                           "       @DomiciliationRib varchar(100)," & System.Environment.NewLine & _
                           "       @OrdreCheque varchar(100)" & System.Environment.NewLine & _
                           "AS" & System.Environment.NewLine & _
                           "BEGIN" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "     IF (@MODE='I')" & System.Environment.NewLine & _
                           "     BEGIN" & System.Environment.NewLine & _
                           "            INSERT INTO dbo.REF_COMPTABILITE" & System.Environment.NewLine & _
                           "                   (IdComptabilite," & System.Environment.NewLine & _
                           "                    Libelle," & System.Environment.NewLine & _
                           "                    CodeLogiciel," & System.Environment.NewLine & _
                           "                    NumEmetteurPrelAuto," & System.Environment.NewLine & _
                           "                    Rib," & System.Environment.NewLine & _
                           "                    Iban," & System.Environment.NewLine & _
                           "                    Bic," & System.Environment.NewLine & _
                           "                    DomiciliationRib," & System.Environment.NewLine & _
                           "                    OrdreCheque)" & System.Environment.NewLine & _
                           "            VALUES" & System.Environment.NewLine & _
                           "                   (@IdComptabilite," & System.Environment.NewLine & _
                           "                    @Libelle," & System.Environment.NewLine & _
                           "                    @CodeLogiciel," & System.Environment.NewLine & _
                           "                    @NumEmetteurPrelAuto," & System.Environment.NewLine & _
                           "                    @Rib," & System.Environment.NewLine & _
                           "                    @Iban," & System.Environment.NewLine & _
                           "                    @Bic," & System.Environment.NewLine & _
                           "                    @DomiciliationRib," & System.Environment.NewLine & _
                           "                    @OrdreCheque);" & System.Environment.NewLine & _
                           "     END" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "     IF (@MODE='U')" & System.Environment.NewLine & _
                           "            UPDATE dbo.REF_COMPTABILITE" & System.Environment.NewLine & _
                           "            SET CodeLogiciel=@CodeLogiciel," & System.Environment.NewLine & _
                           "                Libelle=@Libelle," & System.Environment.NewLine & _
                           "                NumEmetteurPrelAuto=@NumEmetteurPrelAuto," & System.Environment.NewLine & _
                           "                Rib=@Rib," & System.Environment.NewLine & _
                           "                Iban=@Iban," & System.Environment.NewLine & _
                           "                Bic=@Bic," & System.Environment.NewLine & _
                           "                DomiciliationRib=@DomiciliationRib," & System.Environment.NewLine & _
                           "                OrdreCheque=@OrdreCheque" & System.Environment.NewLine & _
                           "            WHERE IdComptabilite=@IdComptabilite;" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "     IF (@MODE='D')" & System.Environment.NewLine & _
                           "            DELETE FROM dbo.REF_COMPTABILITE" & System.Environment.NewLine & _
                           "            WHERE IdComptabilite = @IdComptabilite;" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "END")
    End Sub
End Class
End Namespace
