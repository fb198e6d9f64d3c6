' Changes how animal lists from the ede schema are sorted and adds group-level queries, as the
' step from version 58 to 59. The two existing list procedures are altered to order by
' NumLactEnCours ascending, then DtNaiss descending. Two group procedures are dropped and
' recreated so that both reach animals through their section. The group count and the group list
' share the same join and filter, so the count matches the number of rows listed.
Namespace Lordaren.Elevage.Data.Updates

    Friend NotInheritable Class Version0058To0059Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region "Constructor"

        Public Sub New()

            ' Uses the same worker and checker as the previous step, with 58 and 59 as the version
            ' pair.
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker, 58, 59)

        End Sub

#End Region

#Region "Private Methods"

        Protected Overrides Sub FillSqlCommands()


            ' Only the ORDER BY differs from the previous step's definition; the filters behave as
            ' before. Within the same lactation number, the animal with the later DtNaiss is
            ' listed first.
            Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_getcol_MANELV_BOVINS_EventGroupeSection" & Environment.NewLine &
                               "       @CdEvenement int," & Environment.NewLine &
                               "       @FilterRace bit, @RaceSujet char(2)," & Environment.NewLine &
                               "       @FilterSection bit, @CdSection int," & Environment.NewLine &
                               "       @FilterNotSection bit" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     SELECT *" & Environment.NewLine &
                               "     FROM ede.MANELV_BOVINS" & Environment.NewLine &
                               "     WHERE ((CdEvenement=@CdEvenement)" & Environment.NewLine &
                               "        AND (((@FilterRace=1) AND (RaceSujet=@RaceSujet)) OR (@FilterRace=0))" & Environment.NewLine &
                               "        AND (((@FilterSection=1) AND (CdSection=@CdSection)) OR (@FilterSection=0))" & Environment.NewLine &
                               "        AND (((@FilterNotSection=1) AND (CdSection IS NULL)) OR (@FilterNotSection=0))" & Environment.NewLine &
                               "           )" & Environment.NewLine &
                               "     ORDER BY NumLactEnCours ASC, DtNaiss DESC;" & Environment.NewLine &
                               "END")


            ' Uses the same ordering as the event query, so a section lists its animals in the
            ' same sequence either way; animals whose CdSection is NULL never match here.
            Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_getcol_MANELV_BOVINS_Section" & Environment.NewLine &
                               "       @CdSection int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     SELECT *" & Environment.NewLine &
                               "     FROM ede.MANELV_BOVINS" & Environment.NewLine &
                               "     WHERE CdSection=@CdSection" & Environment.NewLine &
                               "     ORDER BY NumLactEnCours ASC, DtNaiss DESC;" & Environment.NewLine &
                               "END")

            ' CREATE fails if the procedure already exists, so the drop has to come first.
            Me.EnqueueDropProcedure("ede.sp_getCount_MANELV_BOVINS_Groupe", True)
            ' Counts a group's animals by joining each animal to its section on
            ' CdSection=IdSection and keeping the sections whose CdGroupe matches. The inner join
            ' leaves out animals with no section, and a group with no animals still returns one
            ' row with Nb 0.
            Me.EnqueueWithInfo("CREATE PROCEDURE ede.sp_getCount_MANELV_BOVINS_Groupe" & Environment.NewLine &
                               "       @CdGroupe int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               Environment.NewLine &
                               "     SELECT COUNT(*) As Nb" & Environment.NewLine &
                               "     FROM ede.MANELV_BOVINS bo" & Environment.NewLine &
                               "     INNER JOIN ede.MANELV_SECTION sect" & Environment.NewLine &
                               "     ON (bo.CdSection=sect.IdSection)" & Environment.NewLine &
                               "     WHERE sect.CdGroupe=@CdGroupe;" & Environment.NewLine &
                               Environment.NewLine &
                               "END")

            Me.EnqueueDropProcedure("ede.sp_getcol_MANELV_BOVINS_Groupe", True)
            ' Selecting bo.* keeps the result to animal columns only, the same shape as the other
            ' list procedures. The join and filter match the count procedure above, so its Nb
            ' equals the row count returned here.
            Me.EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_MANELV_BOVINS_Groupe" & Environment.NewLine &
                               "       @CdGroupe int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               Environment.NewLine &
                               "     SELECT bo.*" & Environment.NewLine &
                               "     FROM ede.MANELV_BOVINS bo" & Environment.NewLine &
                               "     INNER JOIN ede.MANELV_SECTION sect" & Environment.NewLine &
                               "     ON (bo.CdSection=sect.IdSection)" & Environment.NewLine &
                               "     WHERE (sect.CdGroupe=@CdGroupe)" & Environment.NewLine &
                               "     ORDER BY bo.NumLactEnCours ASC, bo.DtNaiss DESC;" & Environment.NewLine &
                               Environment.NewLine &
                               "END")

        End Sub

#End Region

    End Class

End Namespace
