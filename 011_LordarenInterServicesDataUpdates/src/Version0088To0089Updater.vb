' Applies the next schema step to dbo.FAC_MUSE_TITRE: it drops one lookup procedure, adds a
' seven-column unique constraint and creates two new lookup procedures. FillSqlCommands is the
' only method. The key lookup returns at most one row only because the constraint added just
' before it forbids duplicates on those seven columns.
Option Explicit On

Imports GallaTor.Data
Imports GallaTor.Data.SqlServer



Namespace Lordaren.InterServices.Data.Updates

	Friend NotInheritable Class Version0088To0089Updater
		Inherits BaseSqlServerUpdater


		''' <summary>
		''' Passes 88 and 89, which continue from the 87, 88 pair used by Version0087To0088Updater.
		''' </summary>
		Public Sub New()
			MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 88, 89)
		End Sub


		Protected Overrides Sub FillSqlCommands()
			' This procedure is removed before its replacements are created below.
			EnqueueDropProcedure("dbo.sp_get_FAC_MUSE_TITRE_MuseElements", False)

			' Adding the constraint fails if existing rows already share all seven values, so such
			' duplicates must be resolved before this step runs. Afterwards, because
			' IGNORE_DUP_KEY is OFF, any insert or update that would create a duplicate is
			' rejected with an error instead of being skipped.
			EnqueueWithInfo("ALTER TABLE [dbo].[FAC_MUSE_TITRE]" & Environment.NewLine & _
				"ADD CONSTRAINT [FAC_MUSE_TITRE_uq2]" & Environment.NewLine & _
				"UNIQUE NONCLUSTERED ([CdComptabilite], [COETAB], [COCOMP], [TYLIQU], [EXERCI], [JOLIQU], [NULIQU])" & Environment.NewLine & _
				"WITH (" & Environment.NewLine & _
				"  PAD_INDEX = OFF," & Environment.NewLine & _
				"  IGNORE_DUP_KEY = OFF," & Environment.NewLine & _
				"  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine & _
				"  ALLOW_ROW_LOCKS = ON," & Environment.NewLine & _
				"  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine & _
				"ON [PRIMARY]")

			' Matches every column of FAC_MUSE_TITRE_uq2, so the result holds zero or one row.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_MUSE_TITRE_MusePk" & Environment.NewLine & _
				"       @CdComptabilite varchar(3)," & Environment.NewLine & _
				"       @COETAB varchar(5)," & Environment.NewLine & _
				"       @COCOMP varchar(2)," & Environment.NewLine & _
				"       @TYLIQU varchar(2)," & Environment.NewLine & _
				"       @EXERCI smallint," & Environment.NewLine & _
				"       @JOLIQU varchar(2)," & Environment.NewLine & _
				"       @NULIQU int" & Environment.NewLine & _
				"AS" & Environment.NewLine & _
				"BEGIN" & Environment.NewLine & _
				"     SELECT *" & Environment.NewLine & _
				"     FROM dbo.FAC_MUSE_TITRE" & Environment.NewLine & _
				"     WHERE ((CdComptabilite=@CdComptabilite)" & Environment.NewLine & _
				"        AND (COETAB=@COETAB)" & Environment.NewLine & _
				"        AND (COCOMP=@COCOMP)" & Environment.NewLine & _
				"        AND (TYLIQU=@TYLIQU)" & Environment.NewLine & _
				"        AND (EXERCI=@EXERCI)" & Environment.NewLine & _
				"        AND (JOLIQU=@JOLIQU)" & Environment.NewLine & _
				"        AND (NULIQU=@NULIQU));" & Environment.NewLine & _
				"END")

			' Matches five of the constraint's columns plus NUMAND, which is not part of the
			' constraint, so several rows can come back for one set of arguments.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_MUSE_TITRE_MuseReste" & Environment.NewLine & _
				"       @CdComptabilite varchar(3)," & Environment.NewLine & _
				"       @COETAB varchar(5)," & Environment.NewLine & _
				"       @COCOMP varchar(2)," & Environment.NewLine & _
				"       @TYLIQU varchar(2)," & Environment.NewLine & _
				"       @EXERCI smallint," & Environment.NewLine & _
				"       @NUMAND int" & Environment.NewLine & _
				"AS" & Environment.NewLine & _
				"BEGIN" & Environment.NewLine & _
				"     SELECT *" & Environment.NewLine & _
				"     FROM dbo.FAC_MUSE_TITRE" & Environment.NewLine & _
				"     WHERE ((CdComptabilite=@CdComptabilite)" & Environment.NewLine & _
				"        AND (COETAB=@COETAB)" & Environment.NewLine & _
				"        AND (COCOMP=@COCOMP)" & Environment.NewLine & _
				"        AND (TYLIQU=@TYLIQU)" & Environment.NewLine & _
				"        AND (EXERCI=@EXERCI)" & Environment.NewLine & _
				"        AND (NUMAND=@NUMAND));" & Environment.NewLine & _
				"END")
		End Sub

	End Class

End Namespace
