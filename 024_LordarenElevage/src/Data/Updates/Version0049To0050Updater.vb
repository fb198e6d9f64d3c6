Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

  ''' <summary>
  ''' Schema step from 49 to 50: adds participation criteria attached to events.
  ''' </summary>
  Friend NotInheritable Class Version0049To0050Updater
    Inherits BaseSqlServerUpdater

#Region "Constructeur"

    ''' <summary>
    ''' The pair 49, 50 is the only place this class sets its range. The worker and checker passed
    ''' here are not touched directly by the methods below, which only queue SQL text.
    ''' </summary>
    Public Sub New()
      ' Starts where Version0048To0049Updater ends, at 49.
      MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 49, 50)
    End Sub

#End Region

#Region "Méthodes de mise à jour"

    ''' <summary>
    ''' Nothing runs here. The call chain only queues statements through the base class's Enqueue
    ''' methods, and the order of those calls is the order of the queue: procedure drops, then the
    ''' table drop, then the table, its index and the three procedures.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' The whole step is this one table with its index and three procedures, so any further
      ' object for version 50 would be queued from here. An example of the unique key: if event 7
      ' already has a row with Race 'AB', Categorie NULL and NumLact 2, a second row with those
      ' same values fails. A row differing only in Commentaire or the minimums fails too. Values
      ' with two decimals are rounded to one when stored in TbMinimum or TpMimimum, so 12.35
      ' becomes 12.4.
      Create_MANELV_CRIT_PARTICIPATION()
    End Sub

    Private Sub Create_MANELV_CRIT_PARTICIPATION()

      ' Dropping the table discards any criteria already stored. The procedures go first, then the
      ' table.
      EnqueueDropProcedure("ede.Action_MANELV_CRIT_PARTICIPATION", True)
      ' CREATE PROCEDURE fails when the name already exists, so each procedure created further
      ' down has its drop here. Adding a procedure means adding its drop as well.
      EnqueueDropProcedure("ede.sp_get_MANELV_CRIT_PARTICIPATION_Id", True)
      ' Both readers use SELECT *, so they return the columns in the order of the CREATE TABLE
      ' list, and adding or reordering a column changes what their callers receive. Mode 'U' of
      ' the action procedure also rewrites CdEvenement, which can move a criterion to another
      ' event. That move still has to satisfy the foreign key and the unique key.
      EnqueueDropProcedure("ede.sp_getcol_MANELV_CRIT_PARTICIPATION_Event", True)
      ' Dropping the table also drops its primary key, unique and foreign key constraints and its
      ' index. This frees the names MANELV_CRIT_PARTICIPATION_uq, _fk and _idx that the statements
      ' below create again. The column TpMimimum is spelled the same way in the table, the
      ' parameter and the INSERT and UPDATE lists, so a rename has to change all of them together.
      EnqueueDropTable("ede.MANELV_CRIT_PARTICIPATION", True)

      ' The foreign key needs ede.MANELV_EVENTS to exist, otherwise CREATE fails. With NO ACTION,
      ' an event cannot be deleted while criteria point at it. The unique constraint sits on the
      ' EDE filegroup while the table stays on PRIMARY. SQL Server treats NULLs as equal in a
      ' unique constraint, so for one event only a single row may have Race, Categorie and NumLact
      ' all NULL; a second such row fails. decimal(3, 1) holds -99.9 to 99.9, so a TbMinimum of
      ' 100.0 overflows.
      EnqueueWithInfo("CREATE TABLE ede.MANELV_CRIT_PARTICIPATION (" & Environment.NewLine &
                      "  IdCritPart int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
                      "  CdEvenement int NOT NULL," & Environment.NewLine &
                      "  Commentaire varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                      "  Race varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                      "  Categorie varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                      "  NumLact smallint NULL," & Environment.NewLine &
                      "  AgeMinimum int NULL," & Environment.NewLine &
                      "  AgeMaximum int NULL," & Environment.NewLine &
                      "  TbMinimum decimal(3, 1) NULL," & Environment.NewLine &
                      "  TpMimimum decimal(3, 1) NULL," & Environment.NewLine &
                      "  LaitMinimum int NULL," & Environment.NewLine &
                      "  PRIMARY KEY CLUSTERED (IdCritPart)" & Environment.NewLine &
                      "    WITH (" & Environment.NewLine &
                      "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                      "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine &
                      "  CONSTRAINT MANELV_CRIT_PARTICIPATION_uq UNIQUE (CdEvenement, Race, Categorie, NumLact)" & Environment.NewLine &
                      "    WITH (" & Environment.NewLine &
                      "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                      "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                      "    ON EDE," & Environment.NewLine &
                      "  CONSTRAINT MANELV_CRIT_PARTICIPATION_fk FOREIGN KEY (CdEvenement)" & Environment.NewLine &
                      "  REFERENCES ede.MANELV_EVENTS (IdEvenement)" & Environment.NewLine &
                      "  ON UPDATE NO ACTION" & Environment.NewLine &
                      "  ON DELETE NO ACTION" & Environment.NewLine &
                      ")" & Environment.NewLine &
                      "ON [PRIMARY]")

      ' Serves sp_getcol_MANELV_CRIT_PARTICIPATION_Event, which filters on CdEvenement.
      EnqueueCreateIndex("ede.MANELV_CRIT_PARTICIPATION", "MANELV_CRIT_PARTICIPATION_idx", "CdEvenement", "EDE")

      ' L'action unique
      EnqueueWithInfo("CREATE PROCEDURE ede.Action_MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
                      "       @MODE char(1)," & Environment.NewLine &
                      "       @IdCritPart int OUTPUT," & Environment.NewLine &
                      "       @CdEvenement int," & Environment.NewLine &
                      "       @Commentaire varchar(250)," & Environment.NewLine &
                      "       @Race varchar(2)," & Environment.NewLine &
                      "       @Categorie varchar(2)," & Environment.NewLine &
                      "       @NumLact smallint," & Environment.NewLine &
                      "       @AgeMinimum int," & Environment.NewLine &
                      "       @AgeMaximum int," & Environment.NewLine &
                      "       @TbMinimum decimal(3, 1)," & Environment.NewLine &
                      "       @TpMimimum decimal(3, 1)," & Environment.NewLine &
                      "       @LaitMinimum int" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "     IF (@MODE='I')" & Environment.NewLine &
                      "     BEGIN" & Environment.NewLine &
                      "       INSERT INTO ede.MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
                      "       " & vbTab & " (CdEvenement," & Environment.NewLine &
                      "          Commentaire," & Environment.NewLine &
                      "          Race," & Environment.NewLine &
                      "          Categorie," & Environment.NewLine &
                      "          NumLact," & Environment.NewLine &
                      "          AgeMinimum," & Environment.NewLine &
                      "          AgeMaximum," & Environment.NewLine &
                      "          TbMinimum," & Environment.NewLine &
                      "          TpMimimum," & Environment.NewLine &
                      "          LaitMinimum)" & Environment.NewLine &
                      "       VALUES" & Environment.NewLine &
                      "       " & vbTab & " (@CdEvenement," & Environment.NewLine &
                      "          @Commentaire," & Environment.NewLine &
                      "          @Race," & Environment.NewLine &
                      "          @Categorie," & Environment.NewLine &
                      "          @NumLact," & Environment.NewLine &
                      "          @AgeMinimum," & Environment.NewLine &
                      "          @AgeMaximum," & Environment.NewLine &
                      "          @TbMinimum," & Environment.NewLine &
                      "          @TpMimimum," & Environment.NewLine &
                      "          @LaitMinimum);" & Environment.NewLine &
                      "       SET @IdCritPart = SCOPE_IDENTITY();" & Environment.NewLine &
                      "     END" & Environment.NewLine &
                      Environment.NewLine &
                      "     IF (@MODE='U')" & Environment.NewLine &
                      "       UPDATE ede.MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
                      "       SET CdEvenement=@CdEvenement," & Environment.NewLine &
                      "           Commentaire=@Commentaire," & Environment.NewLine &
                      "           Race=@Race," & Environment.NewLine &
                      "           Categorie=@Categorie," & Environment.NewLine &
                      "           NumLact=@NumLact," & Environment.NewLine &
                      "           AgeMinimum=@AgeMinimum," & Environment.NewLine &
                      "           AgeMaximum=@AgeMaximum," & Environment.NewLine &
                      "           TbMinimum=@TbMinimum," & Environment.NewLine &
                      "           TpMimimum=@TpMimimum," & Environment.NewLine &
                      "           LaitMinimum=@LaitMinimum" & Environment.NewLine &
                      "       WHERE IdCritPart=@IdCritPart;" & Environment.NewLine &
                      Environment.NewLine &
                      "     IF (@MODE='D')" & Environment.NewLine &
                      "       DELETE FROM ede.MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
                      "       WHERE IdCritPart=@IdCritPart;" & Environment.NewLine &
                      Environment.NewLine &
                      "END")

      ' sp_get_MANELV_CRIT_PARTICIPATION_Id
      EnqueueWithInfo("CREATE PROCEDURE ede.sp_get_MANELV_CRIT_PARTICIPATION_Id" & Environment.NewLine &
                      "       @IdCritPart int" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM ede.MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
                      "  WHERE IdCritPart=@IdCritPart" & Environment.NewLine &
                      "END")

      ' sp_getcol_MANELV_CRIT_PARTICIPATION_Event
      EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_MANELV_CRIT_PARTICIPATION_Event" & Environment.NewLine &
                      "       @CdEvenement int" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM ede.MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
                      "  WHERE CdEvenement=@CdEvenement" & Environment.NewLine &
                      "  ORDER BY IdCritPart;" & Environment.NewLine &
                      "END")

    End Sub

#End Region

  End Class

End Namespace
