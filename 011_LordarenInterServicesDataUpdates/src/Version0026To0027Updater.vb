' Moves the database from version 26 to 27 by adding a NomService column to REF_ORGANISME, filling
' it for two organisations, and rewriting Action_REF_ORGANISME so that it reads and writes that
' column. FillSqlCommands hands the statements to the base updater in a fixed order and relies on
' them running in that order. The ALTER TABLE has to come first because the two UPDATEs and the
' procedure body name NomService. That column must exist before they can run or compile. The
' constructor supplies the same worker and checker types as the 25 to 26 updater, with the version
' pair 26 and 27.
Option Strict On
Option Explicit On
Option Infer Off

Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

	Friend NotInheritable Class Version0026To0027Updater
		Inherits BaseSqlServerUpdater
		Public Sub New()
			' The pair 26, 27 is passed to the base constructor along with a fresh worker and
			' checker, matching the pattern of the previous updater.
			MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 26, 27)
		End Sub

		Protected Overrides Sub FillSqlCommands()

			' NomService is nullable, so existing rows receive NULL and the ALTER succeeds on a
			' populated table without needing a default.
			MyBase.Enqueue("ALTER TABLE dbo.REF_ORGANISME ADD NomService varchar(50) NULL;")
			' Only organisations with IdOrganisme 'CRAEL' and 'EDE67' get a service name, and
			' every other row keeps NULL; if an id is absent, its UPDATE touches zero rows without
			' error.
			MyBase.Enqueue("UPDATE dbo.REF_ORGANISME SET NomService='Service Elevage' WHERE IdOrganisme='CRAEL';")
			' EDE67 gets the same label as CRAEL, and because the two rows are updated by separate
			' statements, one being missing does not affect the other.
			MyBase.Enqueue("UPDATE dbo.REF_ORGANISME SET NomService='Service Elevage' WHERE IdOrganisme='EDE67';")

			' The procedure now takes @NomService as its last parameter with no default, so every
			' caller must pass it. For @MODE 'I' the value is inserted, for 'U' it overwrites
			' NomService along with every other column of the row matching @IdOrganisme, and for
			' 'D' the row is deleted. Any other mode fails all three IF tests and does nothing.
			' Because 'U' sets every column, passing NULL for @NomService clears a stored name
			' such as 'Service Elevage'.
			MyBase.EnqueueWithInfo(
				"ALTER PROCEDURE dbo.Action_REF_ORGANISME" & Environment.NewLine &
				"       @MODE char(1)," & Environment.NewLine &
				"       @IdOrganisme char(5)," & Environment.NewLine &
				"       @LibelleCourt varchar(10)," & Environment.NewLine &
				"       @LibelleLong varchar(100)," & Environment.NewLine &
				"       @EstExterne bit," & Environment.NewLine &
				"       @Denomination varchar(100)," & Environment.NewLine &
				"       @Adresse1 varchar(100)," & Environment.NewLine &
				"       @Adresse2 varchar(100)," & Environment.NewLine &
				"       @CPostal varchar(5)," & Environment.NewLine &
				"       @Ville varchar(50)," & Environment.NewLine &
				"       @Telephone varchar(20)," & Environment.NewLine &
				"       @Fax varchar(20)," & Environment.NewLine &
				"       @Mail varchar(50)," & Environment.NewLine &
				"       @DtDebValidite datetime," & Environment.NewLine &
				"       @DtFinValidite datetime," & Environment.NewLine &
				"       @InterlocuteurDefaut67 varchar(10)," & Environment.NewLine &
				"       @InterlocuteurDefaut68 varchar(10)," & Environment.NewLine &
				"       @CodeComptabilite varchar(3)," & Environment.NewLine &
				"       @NomService varchar(50)" & Environment.NewLine &
				"AS" & Environment.NewLine &
				"BEGIN" & Environment.NewLine &
				Environment.NewLine &
				"     IF (@MODE='I')" & Environment.NewLine &
				"     BEGIN" & Environment.NewLine &
				"            INSERT INTO dbo.REF_ORGANISME" & Environment.NewLine &
				"                   (IdOrganisme," & Environment.NewLine &
				"                    LibelleCourt," & Environment.NewLine &
				"                    LibelleLong," & Environment.NewLine &
				"                    EstExterne," & Environment.NewLine &
				"                    Denomination," & Environment.NewLine &
				"                    Adresse1," & Environment.NewLine &
				"                    Adresse2," & Environment.NewLine &
				"                    CPostal," & Environment.NewLine &
				"                    Ville," & Environment.NewLine &
				"                    Telephone," & Environment.NewLine &
				"                    Fax," & Environment.NewLine &
				"                    Mail," & Environment.NewLine &
				"                    DtDebValidite," & Environment.NewLine &
				"                    DtFinValidite," & Environment.NewLine &
				"                    InterlocuteurDefaut67," & Environment.NewLine &
				"                    InterlocuteurDefaut68," & Environment.NewLine &
				"                    CodeComptabilite," & Environment.NewLine &
				"                    NomService)" & Environment.NewLine &
				"            VALUES" & Environment.NewLine &
				"                   (@IdOrganisme," & Environment.NewLine &
				"                    @LibelleCourt," & Environment.NewLine &
				"                    @LibelleLong," & Environment.NewLine &
				"                    @EstExterne," & Environment.NewLine &
				"                    @Denomination," & Environment.NewLine &
				"                    @Adresse1," & Environment.NewLine &
				"                    @Adresse2," & Environment.NewLine &
				"                    @CPostal," & Environment.NewLine &
				"                    @Ville," & Environment.NewLine &
				"                    @Telephone," & Environment.NewLine &
				"                    @Fax," & Environment.NewLine &
				"                    @Mail," & Environment.NewLine &
				"                    @DtDebValidite," & Environment.NewLine &
				"                    @DtFinValidite," & Environment.NewLine &
				"                    @InterlocuteurDefaut67," & Environment.NewLine &
				"                    @InterlocuteurDefaut68," & Environment.NewLine &
				"                    @CodeComptabilite," & Environment.NewLine &
				"                    @NomService);" & Environment.NewLine &
				"     END" & Environment.NewLine &
				Environment.NewLine &
				"     IF (@MODE='U')" & Environment.NewLine &
				"            UPDATE dbo.REF_ORGANISME" & Environment.NewLine &
				"            SET LibelleCourt=@LibelleCourt," & Environment.NewLine &
				"                LibelleLong=@LibelleLong," & Environment.NewLine &
				"                EstExterne=@EstExterne," & Environment.NewLine &
				"                Denomination=@Denomination," & Environment.NewLine &
				"                Adresse1=@Adresse1," & Environment.NewLine &
				"                Adresse2=@Adresse2," & Environment.NewLine &
				"                CPostal=@CPostal," & Environment.NewLine &
				"                Ville=@Ville," & Environment.NewLine &
				"                Telephone=@Telephone," & Environment.NewLine &
				"                Fax=@Fax," & Environment.NewLine &
				"                Mail=@Mail," & Environment.NewLine &
				"                DtDebValidite=@DtDebValidite," & Environment.NewLine &
				"                DtFinValidite=@DtFinValidite," & Environment.NewLine &
				"                InterlocuteurDefaut67=@InterlocuteurDefaut67," & Environment.NewLine &
				"                InterlocuteurDefaut68=@InterlocuteurDefaut68," & Environment.NewLine &
				"                CodeComptabilite=@CodeComptabilite," & Environment.NewLine &
				"                NomService=@NomService" & Environment.NewLine &
				"            WHERE IDOrganisme=@IDOrganisme;" & Environment.NewLine &
				Environment.NewLine &
				"     IF (@MODE='D')" & Environment.NewLine &
				"            DELETE FROM dbo.REF_ORGANISME" & Environment.NewLine &
				"            WHERE IdOrganisme = @IdOrganisme;" & Environment.NewLine &
				Environment.NewLine &
				"END"
			)
		End Sub
	End Class

End Namespace
