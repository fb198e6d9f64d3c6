' Moves the schema from version 48 to version 49 by adding a table of zones and a table that
' assigns agents to zones, with maintenance and lookup procedures for both. The constructor gives
' the base updater the worker, a checker and versions 48 and 49. FillSqlCommands adds the agent
' table before the zone table. The foreign key that links them is queued inside the zone step,
' after ede.CL_ZONES is created, because the constraint needs both tables to exist.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

  Friend NotInheritable Class Version0048To0049Updater
    Inherits BaseSqlServerUpdater

#Region "Constructeur"

    Public Sub New()
      MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 48, 49)
    End Sub

#End Region

#Region "Méthodes de mise à jour"

    Protected Overrides Sub FillSqlCommands()
      Create_CL_AGTS_ZONES()
      Create_CL_ZONES()
    End Sub

    ''' <summary>
    ''' sp_get_CL_AGTS_ZONES returns at most one row, since NumAgent is the key.
    ''' sp_getcol_CL_AGTS_ZONES_Zone lists the agents of one zone and sp_getcol_CL_AGTS_ZONES_All
    ''' lists all of them. Both sort by NumAgent as text under French_CI_AS, so '10' comes before
    ''' '9'.
    ''' </summary>
    Private Sub Create_CL_AGTS_ZONES()

      ' NumAgent alone is the primary key, so each agent has at most one zone and a second row for
      ' the same agent is rejected. Unlike the step from 47 to 48, no drop comes first, so these
      ' objects must not already exist when the step runs.
      EnqueueWithInfo("CREATE TABLE ede.CL_AGTS_ZONES (" & Environment.NewLine &
                      "  NumAgent varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  CdZone int NOT NULL," & Environment.NewLine &
                      "  CONSTRAINT CL_AGTS_ZONES_pk PRIMARY KEY CLUSTERED (NumAgent)" & Environment.NewLine &
                      "    WITH (" & Environment.NewLine &
                      "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                      "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                      ")" & Environment.NewLine &
                      "ON [PRIMARY]")

      ' @MODE 'I' adds an assignment, 'U' moves an existing agent to @CdZone and 'D' removes it,
      ' and any other mode does nothing. Once the foreign key from the zone step exists, 'I' and
      ' 'U' fail when @CdZone names no row of ede.CL_ZONES. 'U' cannot change NumAgent, so
      ' renaming an agent takes a 'D' followed by an 'I'.
      EnqueueWithInfo("CREATE PROCEDURE ede.Action_CL_AGTS_ZONES" & Environment.NewLine &
                      "       @MODE char(1)," & Environment.NewLine &
                      "       @NumAgent varchar(3)," & Environment.NewLine &
                      "       @CdZone int" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "     IF (@MODE='I')" & Environment.NewLine &
                      "            INSERT INTO ede.CL_AGTS_ZONES" & Environment.NewLine &
                      "                   (NumAgent," & Environment.NewLine &
                      "                    CdZone)" & Environment.NewLine &
                      "            VALUES" & Environment.NewLine &
                      "                   (@NumAgent," & Environment.NewLine &
                      "                    @CdZone);" & Environment.NewLine &
                      Environment.NewLine &
                      "     IF (@MODE='U')" & Environment.NewLine &
                      "            UPDATE ede.CL_AGTS_ZONES" & Environment.NewLine &
                      "            SET CdZone=@CdZone" & Environment.NewLine &
                      "            WHERE NumAgent=@NumAgent;" & Environment.NewLine &
                      Environment.NewLine &
                      "     IF (@MODE='D')" & Environment.NewLine &
                      "            DELETE FROM ede.CL_AGTS_ZONES" & Environment.NewLine &
                      "            WHERE NumAgent=@NumAgent;" & Environment.NewLine &
                      Environment.NewLine &
                      "END")

      ' sp_get_CL_AGTS_ZONES
      EnqueueWithInfo("CREATE PROCEDURE ede.sp_get_CL_AGTS_ZONES" & Environment.NewLine &
                      "       @NumAgent varchar(3)" &
                      Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM ede.CL_AGTS_ZONES" & Environment.NewLine &
                      "  WHERE NumAgent=@NumAgent" & Environment.NewLine &
                      "END")

      ' sp_getcol_CL_AGTS_ZONES_Zone
      EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_CL_AGTS_ZONES_Zone" & Environment.NewLine &
                      "       @CdZone int" &
                      Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM ede.CL_AGTS_ZONES" & Environment.NewLine &
                      "  WHERE CdZone=@CdZone" & Environment.NewLine &
                      "  ORDER BY NumAgent ASC" & Environment.NewLine &
                      "END")

      ' sp_getcol_CL_AGTS_ZONES_All
      EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_CL_AGTS_ZONES_All" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM ede.CL_AGTS_ZONES" & Environment.NewLine &
                      "  ORDER BY NumAgent ASC" & Environment.NewLine &
                      "END")

    End Sub

    ''' <summary>
    ''' sp_get_CL_ZONES returns one zone by key, and sp_getcol_CL_ZONES_All returns every zone
    ''' ordered by Libelle. sp_getused_CL_ZONES returns a single row whose NbUsed counts the agents
    ''' assigned to a zone. NbUsed is 0 both for an unused zone and for a key that matches no zone,
    ''' and a caller can check it before deleting through Action_CL_ZONES.
    ''' </summary>
    Private Sub Create_CL_ZONES()

      ' The database assigns IdZoneCL starting at 1. Libelle holds up to 50 characters and is
      ' compared case-insensitively under French_CI_AS.
      EnqueueWithInfo("CREATE TABLE ede.CL_ZONES (" & Environment.NewLine &
                      "  IdZoneCL int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
                      "  Libelle varchar(50) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  CONSTRAINT CL_ZONES_pk PRIMARY KEY CLUSTERED (IdZoneCL)" & Environment.NewLine &
                      "    WITH (" & Environment.NewLine &
                      "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                      "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                      ")" & Environment.NewLine &
                      "ON [PRIMARY]")

      ' Every CdZone in ede.CL_AGTS_ZONES must now match an IdZoneCL. With NO ACTION on delete and
      ' update, removing a zone that still has agents is refused rather than cascaded. For
      ' example, a zone with NbUsed 2 cannot be deleted until both agents are moved or removed.
      EnqueueCreateForeignKey("ede.CL_AGTS_ZONES", "CL_AGTS_ZONES_fk", "CdZone", "ede.CL_ZONES", "IdZoneCL", "NO ACTION", "NO ACTION")

      ' Mode 'I' inserts the label and returns the new key through @IdZoneCL from
      ' SCOPE_IDENTITY(). 'U' changes the label and 'D' deletes the zone with the given key. The
      ' delete fails under the foreign key while agents still point at the zone.
      EnqueueWithInfo("CREATE PROCEDURE ede.Action_CL_ZONES" & Environment.NewLine &
                      "       @MODE char(1)," & Environment.NewLine &
                      "       @IdZoneCL int OUTPUT," & Environment.NewLine &
                      "       @Libelle varchar(50)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "     IF (@MODE='I')" & Environment.NewLine &
                      "            BEGIN" & Environment.NewLine &
                      "            INSERT INTO ede.CL_ZONES" & Environment.NewLine &
                      "                   (Libelle)" & Environment.NewLine &
                      "            VALUES" & Environment.NewLine &
                      "                   (@Libelle);" & Environment.NewLine &
                      "            SET @IdZoneCL = SCOPE_IDENTITY();" & Environment.NewLine &
                      "            END" & Environment.NewLine &
                      Environment.NewLine &
                      "     IF (@MODE='U')" & Environment.NewLine &
                      "            UPDATE ede.CL_ZONES" & Environment.NewLine &
                      "            SET Libelle=@Libelle" & Environment.NewLine &
                      "            WHERE IdZoneCL=@IdZoneCL;" & Environment.NewLine &
                      Environment.NewLine &
                      "     IF (@MODE='D')" & Environment.NewLine &
                      "            DELETE FROM ede.CL_ZONES" & Environment.NewLine &
                      "            WHERE IdZoneCL=@IdZoneCL;" & Environment.NewLine &
                      Environment.NewLine &
                      "END")

      ' sp_get_CL_ZONES
      EnqueueWithInfo("CREATE PROCEDURE ede.sp_get_CL_ZONES" & Environment.NewLine &
                        "       @IdZoneCL int" &
                        Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "  SELECT *" & Environment.NewLine &
                        "  FROM ede.CL_ZONES" & Environment.NewLine &
                        "  WHERE IdZoneCL=@IdZoneCL" & Environment.NewLine &
                        "END")

      ' sp_getcol_CL_ZONES_All
      EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_CL_ZONES_All" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM ede.CL_ZONES" & Environment.NewLine &
                      "  ORDER BY Libelle ASC;" & Environment.NewLine &
                      "END")

      ' sp_getused_CL_ZONES
      EnqueueWithInfo("CREATE PROCEDURE ede.sp_getused_CL_ZONES" & Environment.NewLine &
                      "       @IdZoneCL int" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "  DECLARE @Nb AS int;" & Environment.NewLine &
                      Environment.NewLine &
                      "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine &
                      "           FROM ede.CL_AGTS_ZONES" & Environment.NewLine &
                      "           WHERE CdZone=@IdZoneCL);" & Environment.NewLine &
                      Environment.NewLine &
                      "  SELECT @Nb AS NbUsed;" & Environment.NewLine &
                      Environment.NewLine &
                      "END")

    End Sub

#End Region

  End Class

End Namespace
