' Adds a four-character special-type column to the article references table, seeds four reference
' rows for it, and gives account slips a closing date. It also creates a detail table of typed
' decimal values per slip and version, plus its write and read procedures. The base constructor
' gets 40 and 41 as the version range this step covers, and FillSqlCommands queues every statement
' in order. Later statements depend on earlier ones: each procedure names columns or tables that a
' statement before it creates.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Sealed, friend-only update step; the base class supplies the queueing helpers used in
''' FillSqlCommands.
''' </summary>
Friend NotInheritable Class Version0040To0041Updater
    Inherits BaseSqlServerUpdater
    Public Sub New()
        ' A fresh data worker and checker are built for each updater instance, together with the
        ' version pair 40 to 41.
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 40, 41)
    End Sub

    ''' <summary>
    ''' Statements are queued in this exact order. Reordering the column changes after the
    ''' procedures that use them would make those procedures fail to compile against the table.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        Me.EnqueueDropColumn("dbo", "FAC_REFERENCE_ARTICLES", "EstCVO", False)
        ' The new column is nullable, so existing reference rows keep working with no value. Those
        ' rows never match the LIKE filters of the availability procedures in the 0042 to 0043
        ' step.
        Me.Enqueue("ALTER TABLE dbo.FAC_REFERENCE_ARTICLES ADD [TypeSpecial] varchar(4) NULL;")

        ' The insert/update/delete procedure gains the trailing @TypeSpecial parameter, and every
        ' caller must now pass it. Any @MODE other than I, U or D does nothing. Update and delete
        ' locate the row by IdReference, CdCategorie and CdOrganisme. The update also assigns
        ' those three columns their own values, so this path cannot move a row to a new key.
        Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_REFERENCE_ARTICLES" & System.Environment.NewLine & _
                           "       @MODE char(1)," & System.Environment.NewLine & _
                           "       @IdReference varchar(10)," & System.Environment.NewLine & _
                           "       @CdCategorie varchar(5)," & System.Environment.NewLine & _
                           "       @CdOrganisme char(5)," & System.Environment.NewLine & _
                           "       @LibReference varchar(50)," & System.Environment.NewLine & _
                           "       @RefFournisseur varchar(20)," & System.Environment.NewLine & _
                           "       @TypeSpecial varchar(4)" & System.Environment.NewLine & _
                           "AS" & System.Environment.NewLine & _
                           "BEGIN" & System.Environment.NewLine & _
                           "     IF (@MODE='I')" & System.Environment.NewLine & _
                           "            BEGIN" & System.Environment.NewLine & _
                           "            INSERT INTO dbo.FAC_REFERENCE_ARTICLES" & System.Environment.NewLine & _
                           "                   (IdReference," & System.Environment.NewLine & _
                           "                    CdCategorie," & System.Environment.NewLine & _
                           "                    CdOrganisme," & System.Environment.NewLine & _
                           "                    LibReference," & System.Environment.NewLine & _
                           "                    RefFournisseur," & System.Environment.NewLine & _
                           "                    TypeSpecial)" & System.Environment.NewLine & _
                           "            VALUES" & System.Environment.NewLine & _
                           "                   (@IdReference," & System.Environment.NewLine & _
                           "                    @CdCategorie," & System.Environment.NewLine & _
                           "                    @CdOrganisme," & System.Environment.NewLine & _
                           "                    @LibReference," & System.Environment.NewLine & _
                           "                    @RefFournisseur," & System.Environment.NewLine & _
                           "                    @TypeSpecial);" & System.Environment.NewLine & _
                           "            END" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "     IF (@MODE='U')" & System.Environment.NewLine & _
                           "            UPDATE dbo.FAC_REFERENCE_ARTICLES" & System.Environment.NewLine & _
                           "            SET IdReference=@IdReference," & System.Environment.NewLine & _
                           "                CdCategorie=@CdCategorie," & System.Environment.NewLine & _
                           "                CdOrganisme=@CdOrganisme," & System.Environment.NewLine & _
                           "                LibReference=@LibReference," & System.Environment.NewLine & _
                           "                RefFournisseur=@RefFournisseur," & System.Environment.NewLine & _
                           "                TypeSpecial=@TypeSpecial" & System.Environment.NewLine & _
                           "            WHERE (IdReference=@IdReference) AND (CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme);" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "     IF (@MODE='D')" & System.Environment.NewLine & _
                           "            DELETE FROM dbo.FAC_REFERENCE_ARTICLES" & System.Environment.NewLine & _
                           "            WHERE (IdReference=@IdReference) AND (CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme);" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "END")

        ' Seeds four rows under CodeRef 'RFARTS', ordered 1 to 4 by Ordre. Each ValRef (CVOB,
        ' CVOO, CVOC, CVOM) is four characters and fits the varchar(4) TypeSpecial column added
        ' above. A pattern such as 'CVO%' in the availability procedures matches all four.
        Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('RFARTS', 'CVOB', 'C.V.O Bovine', 1);")
        Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('RFARTS', 'CVOO', 'C.V.O Ovine', 2);")
        Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('RFARTS', 'CVOC', 'C.V.O Caprine', 3);")
        Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('RFARTS', 'CVOM', 'C.V.O Mixte', 4);")

        ' The column is added as NULL first because existing slips have no value for it. It is
        ' tightened to NOT NULL only after the backfill below.
        Me.Enqueue("ALTER TABLE dbo.FAC_BORDEREAU_ATM ADD DtClotureCompte Datetime NULL;")
        ' Existing slips take the day of their creation, as a new slip does, so that the column
        ' can be made NOT NULL.
        Me.Enqueue("UPDATE dbo.FAC_BORDEREAU_ATM SET DtClotureCompte=DATEADD(dd, DATEDIFF(dd, 0, DtCreation), 0);")
        ' This succeeds only if the backfill left no NULL. A slip whose DtCreation is NULL would
        ' keep a NULL closing date, and the ALTER would then fail.
        Me.Enqueue("ALTER TABLE dbo.FAC_BORDEREAU_ATM ALTER COLUMN DtClotureCompte Datetime NOT NULL;")
        ' Adds @DtClotureCompte as the last parameter. The column is now NOT NULL, so an insert or
        ' update with a NULL value is rejected. On insert, @IDBordereauATM is output-only and
        ' receives SCOPE_IDENTITY() of the new row. On update and delete, it is the input key that
        ' selects the row.
        Me.EnqueueWithInfo("ALTER PROCEDURE dbo.[Action_FAC_BORDEREAU_ATM]" & System.Environment.NewLine & _
                           "       @MODE char(1)," & System.Environment.NewLine & _
                           "       @IDBordereauATM int OUTPUT," & System.Environment.NewLine & _
                           "       @CdOrganisme char(5)," & System.Environment.NewLine & _
                           "       @AnneeCompta char(2)," & System.Environment.NewLine & _
                           "       @NumOrdre tinyint," & System.Environment.NewLine & _
                           "       @DtCreation datetime," & System.Environment.NewLine & _
                           "       @DtValidation datetime," & System.Environment.NewLine & _
                           "       @Description varchar(255)," & System.Environment.NewLine & _
                           "       @DtClotureCompte datetime" & System.Environment.NewLine & _
                           "AS" & System.Environment.NewLine & _
                           "BEGIN" & System.Environment.NewLine & _
                           "     IF (@MODE='I')" & System.Environment.NewLine & _
                           "            BEGIN" & System.Environment.NewLine & _
                           "            INSERT INTO dbo.FAC_BORDEREAU_ATM" & System.Environment.NewLine & _
                           "                   (CdOrganisme," & System.Environment.NewLine & _
                           "                    AnneeCompta," & System.Environment.NewLine & _
                           "                    NumOrdre," & System.Environment.NewLine & _
                           "                    DtCreation," & System.Environment.NewLine & _
                           "                    DtValidation," & System.Environment.NewLine & _
                           "                    Description," & System.Environment.NewLine & _
                           "                    DtClotureCompte)" & System.Environment.NewLine & _
                           "            VALUES" & System.Environment.NewLine & _
                           "                   (@CdOrganisme," & System.Environment.NewLine & _
                           "                    @AnneeCompta," & System.Environment.NewLine & _
                           "                    @NumOrdre," & System.Environment.NewLine & _
                           "                    @DtCreation," & System.Environment.NewLine & _
                           "                    @DtValidation," & System.Environment.NewLine & _
                           "                    @Description," & System.Environment.NewLine & _
                           "                    @DtClotureCompte);" & System.Environment.NewLine & _
                           "            SET @IDBordereauATM = SCOPE_IDENTITY();" & System.Environment.NewLine & _
                           "            END" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "     IF (@MODE='U')" & System.Environment.NewLine & _
                           "            UPDATE dbo.FAC_BORDEREAU_ATM" & System.Environment.NewLine & _
                           "            SET CdOrganisme=@CdOrganisme," & System.Environment.NewLine & _
                           "                AnneeCompta=@AnneeCompta," & System.Environment.NewLine & _
                           "                NumOrdre=@NumOrdre," & System.Environment.NewLine & _
                           "                DtCreation=@DtCreation," & System.Environment.NewLine & _
                           "                DtValidation=@DtValidation," & System.Environment.NewLine & _
                           "                Description=@Description," & System.Environment.NewLine & _
                           "                DtClotureCompte=@DtClotureCompte" & System.Environment.NewLine & _
                           "            WHERE IDBordereauATM=@IDBordereauATM;" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "     IF (@MODE='D')" & System.Environment.NewLine & _
                           "            DELETE FROM dbo.FAC_BORDEREAU_ATM" & System.Environment.NewLine & _
                           "            WHERE IDBordereauATM = @IDBordereauATM;" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "END")

        ' One row holds one typed value for one slip and one version. Version is tinyint, so it
        ' ranges from 0 to 255. Valeur is decimal(10, 2), which allows eight integer digits and
        ' two decimals; 99999999.99 is the largest value, and 123456789.00 would overflow.
        Me.EnqueueWithInfo("CREATE TABLE [dbo].[FAC_BORDEREAU_ATM_DETAIL] (" & System.Environment.NewLine & _
                           "  [IDBordereauATMDetail] int IDENTITY NOT NULL," & System.Environment.NewLine & _
                           "  [CdBordereauATM] int NOT NULL," & System.Environment.NewLine & _
                           "  [Version] tinyint NOT NULL," & System.Environment.NewLine & _
                           "  [TypeValeur] varchar(20) NOT NULL," & System.Environment.NewLine & _
                           "  [Valeur] decimal(10, 2) NOT NULL" & System.Environment.NewLine & _
                           ")" & System.Environment.NewLine & _
                           "ON [PRIMARY]")

        ' The identity column becomes the primary key, stored on the PRIMARY filegroup like the
        ' table.
        Me.EnqueueCreatePrimaryKey("dbo.FAC_BORDEREAU_ATM_DETAIL", "FAC_BORDEREAU_ATM_DETAIL_pk", "IDBordereauATMDetail", "PRIMARY")
        ' The unique index allows only one row per slip, version and value type. A second insert
        ' of the same triple, for example slip 7, version 1, type 'X', fails. The sp_getexists
        ' procedure of the next step counts exactly this triple.
        Me.EnqueueCreateUniqueIndex("dbo.FAC_BORDEREAU_ATM_DETAIL", "FAC_BORDEREAU_ATM_DETAIL_uq", "CdBordereauATM, Version, TypeValeur", "PRIMARY")
        ' Links each detail row to an existing FAC_BORDEREAU_ATM row. With NO ACTION, deleting a
        ' slip that still has detail rows is refused, so the details must be deleted first through
        ' the detail procedure's D mode.
        Me.EnqueueCreateForeignKey("dbo.FAC_BORDEREAU_ATM_DETAIL", "FAC_BORDEREAU_ATM_DETAIL_fk", "CdBordereauATM", "dbo.FAC_BORDEREAU_ATM", "IDBordereauATM", "NO ACTION", "NO ACTION")


        ' Follows the same I/U/D pattern as the slip procedure. Insert returns the new identity
        ' through @IDBordereauATMDetail. Update may rewrite the slip, version and type of a row,
        ' and fails on the unique index if that triple is already used by another row.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.[Action_FAC_BORDEREAU_ATM_DETAIL]" & System.Environment.NewLine & _
                           "       @MODE char(1)," & System.Environment.NewLine & _
                           "       @IDBordereauATMDetail int OUTPUT," & System.Environment.NewLine & _
                           "       @CdBordereauATM int," & System.Environment.NewLine & _
                           "       @Version tinyint," & System.Environment.NewLine & _
                           "       @TypeValeur varchar(20)," & System.Environment.NewLine & _
                           "       @Valeur decimal(10, 2)" & System.Environment.NewLine & _
                           "AS" & System.Environment.NewLine & _
                           "BEGIN" & System.Environment.NewLine & _
                           "     IF (@MODE='I')" & System.Environment.NewLine & _
                           "            BEGIN" & System.Environment.NewLine & _
                           "            INSERT INTO dbo.FAC_BORDEREAU_ATM_DETAIL" & System.Environment.NewLine & _
                           "                   (CdBordereauATM," & System.Environment.NewLine & _
                           "                    Version," & System.Environment.NewLine & _
                           "                    TypeValeur," & System.Environment.NewLine & _
                           "                    Valeur)" & System.Environment.NewLine & _
                           "            VALUES" & System.Environment.NewLine & _
                           "                   (@CdBordereauATM," & System.Environment.NewLine & _
                           "                    @Version," & System.Environment.NewLine & _
                           "                    @TypeValeur," & System.Environment.NewLine & _
                           "                    @Valeur);" & System.Environment.NewLine & _
                           "            SET @IDBordereauATMDetail = SCOPE_IDENTITY();" & System.Environment.NewLine & _
                           "            END" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "     IF (@MODE='U')" & System.Environment.NewLine & _
                           "            UPDATE dbo.FAC_BORDEREAU_ATM_DETAIL" & System.Environment.NewLine & _
                           "            SET CdBordereauATM=@CdBordereauATM," & System.Environment.NewLine & _
                           "                Version=@Version," & System.Environment.NewLine & _
                           "                TypeValeur=@TypeValeur," & System.Environment.NewLine & _
                           "                Valeur=@Valeur" & System.Environment.NewLine & _
                           "            WHERE IDBordereauATMDetail=@IDBordereauATMDetail;" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "     IF (@MODE='D')" & System.Environment.NewLine & _
                           "            DELETE FROM dbo.FAC_BORDEREAU_ATM_DETAIL" & System.Environment.NewLine & _
                           "            WHERE IDBordereauATMDetail = @IDBordereauATMDetail;" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "END")

        ' Returns at most one row, because it filters on the identity key. SELECT * means callers
        ' receive whatever columns the table has.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_BORDEREAU_ATM_DETAIL" & System.Environment.NewLine & _
                           "       @IDBordereauATMDetail int" & System.Environment.NewLine & _
                           "AS" & System.Environment.NewLine & _
                           "BEGIN" & System.Environment.NewLine & _
                           "     SELECT *" & System.Environment.NewLine & _
                           "     FROM dbo.FAC_BORDEREAU_ATM_DETAIL" & System.Environment.NewLine & _
                           "     WHERE IDBordereauATMDetail=@IDBordereauATMDetail" & System.Environment.NewLine & _
                           "END")

        ' Returns every detail row of a slip, across all versions, sorted only by TypeValeur. Rows
        ' of the same type from different versions come back in no defined order between
        ' themselves. The 0041 to 0042 step alters this procedure to take a version.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_BORDEREAU_ATM_DETAIL" & System.Environment.NewLine & _
                           "       @CdBordereauATM int" & System.Environment.NewLine & _
                           "AS" & System.Environment.NewLine & _
                           "BEGIN" & System.Environment.NewLine & _
                           "     SELECT *" & System.Environment.NewLine & _
                           "     FROM dbo.FAC_BORDEREAU_ATM_DETAIL" & System.Environment.NewLine & _
                           "     WHERE CdBordereauATM=@CdBordereauATM ORDER BY TypeValeur ASC" & System.Environment.NewLine & _
                           "END")
    End Sub
End Class
End Namespace
