' Moves the schema from version 103 to 104 by renaming the CL_PATHO column PaysBovin to PayBovin.
' Everything that names the old column is redone around the rename. The composite index is dropped
' first and rebuilt under the same name on the new column list, and then the insert procedure is
' altered so its INSERT targets PayBovin. The four statements are queued in dependency order, and
' the procedure change comes last so that it refers to a column that exists by then.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    Friend NotInheritable Class Version0103To0104Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' The step starts at 103, the version the 102-to-103 updater ends at, and ends at 104,
            ' where the next updater begins.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 103, 104)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ' The index is removed before the rename so that it can be rebuilt below with a column
            ' list that names the new column.
            EnqueueDropIndex("belterex.CL_PATHO", "CL_PATHO_idx", True)
            ' The old name is given fully qualified as table.column, while the new name is given
            ' bare.
            EnqueueRenameField("belterex.CL_PATHO.PaysBovin", "PayBovin")
            ' The index is rebuilt under the same name, CL_PATHO_idx, and with the same
            ' leading-column layout as before, so lookups by country and animal keep the same
            ' index support.
            EnqueueCreateIndex("belterex.CL_PATHO", "CL_PATHO_idx", "PayBovin, Bovin", "INDEX")

            ' The body matches the version 102-to-103 procedure except that PaysBovin becomes
            ' PayBovin, both in the column list and in the parameter. Without this change, the
            ' INSERT would name a column that no longer exists, and calls would fail. Callers that
            ' pass @PaysBovin by name now get an unknown-parameter error, while positional callers
            ' are unaffected because the parameter order is unchanged. ALTER is used instead of
            ' drop and create, so permissions already granted on the procedure are kept. Cheptel
            ' and Departement are still derived from the first eight and two characters of @UL.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_PATHO" & Environment.NewLine &
                            "       @Bovin varchar(12)," & Environment.NewLine &
                            "       @CodOriCol char(1)," & Environment.NewLine &
                            "       @CodRace char(2)," & Environment.NewLine &
                            "       @DaColEv int," & Environment.NewLine &
                            "       @DaEv datetime," & Environment.NewLine &
                            "       @DaNais datetime," & Environment.NewLine &
                            "       @TypeEnr char(2)," & Environment.NewLine &
                            "       @MoTrait1 varchar(7)," & Environment.NewLine &
                            "       @LibMot1 varchar(50)," & Environment.NewLine &
                            "       @MoTrait2 varchar(7)," & Environment.NewLine &
                            "       @LibMot2 varchar(50)," & Environment.NewLine &
                            "       @Comm varchar(250)," & Environment.NewLine &
                            "       @LOANTG bit," & Environment.NewLine &
                            "       @LOANTD bit," & Environment.NewLine &
                            "       @LOPOSG bit," & Environment.NewLine &
                            "       @LOPOSD bit," & Environment.NewLine &
                            "       @Nom varchar(10)," & Environment.NewLine &
                            "       @PayBovin char(2)," & Environment.NewLine &
                            "       @PaysUL char(2)," & Environment.NewLine &
                            "       @Sect char(3)," & Environment.NewLine &
                            "       @UL char(13)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.CL_PATHO" & Environment.NewLine &
                            "           (Bovin," & Environment.NewLine &
                            "            CodOriCol," & Environment.NewLine &
                            "            CodRace," & Environment.NewLine &
                            "            DaColEv," & Environment.NewLine &
                            "            DaEv," & Environment.NewLine &
                            "            DaNais," & Environment.NewLine &
                            "            TypeEnr," & Environment.NewLine &
                            "            MoTrait1," & Environment.NewLine &
                            "            LibMot1," & Environment.NewLine &
                            "            MoTrait2," & Environment.NewLine &
                            "            LibMot2," & Environment.NewLine &
                            "            Comm," & Environment.NewLine &
                            "            LOANTG," & Environment.NewLine &
                            "            LOANTD," & Environment.NewLine &
                            "            LOPOSG," & Environment.NewLine &
                            "            LOPOSD," & Environment.NewLine &
                            "            Nom," & Environment.NewLine &
                            "            PayBovin," & Environment.NewLine &
                            "            PaysUL," & Environment.NewLine &
                            "            Sect," & Environment.NewLine &
                            "            UL," & Environment.NewLine &
                            "            Cheptel," & Environment.NewLine &
                            "            Departement)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "           (@Bovin," & Environment.NewLine &
                            "            @CodOriCol," & Environment.NewLine &
                            "            @CodRace," & Environment.NewLine &
                            "            @DaColEv," & Environment.NewLine &
                            "            @DaEv," & Environment.NewLine &
                            "            @DaNais," & Environment.NewLine &
                            "            @TypeEnr," & Environment.NewLine &
                            "            @MoTrait1," & Environment.NewLine &
                            "            @LibMot1," & Environment.NewLine &
                            "            @MoTrait2," & Environment.NewLine &
                            "            @LibMot2," & Environment.NewLine &
                            "            @Comm," & Environment.NewLine &
                            "            @LOANTG," & Environment.NewLine &
                            "            @LOANTD," & Environment.NewLine &
                            "            @LOPOSG," & Environment.NewLine &
                            "            @LOPOSD," & Environment.NewLine &
                            "            @Nom," & Environment.NewLine &
                            "            @PayBovin," & Environment.NewLine &
                            "            @PaysUL," & Environment.NewLine &
                            "            @Sect," & Environment.NewLine &
                            "            @UL," & Environment.NewLine &
                            "            LEFT(@UL, 8)," & Environment.NewLine &
                            "            LEFT(@UL, 2));" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub
    End Class
End Namespace
