' Moves the database schema from version 83 to version 84 by replacing two stored procedures in
' the ede schema with versions whose result columns differ. The constructor gives the shared
' updater base its data worker, its checker and the source and target version numbers. The base
' then calls FillSqlCommands to queue the SQL for this step. Each procedure is dropped before it
' is created again, because SQL Server rejects CREATE PROCEDURE when a procedure with that name
' already exists.
Imports GallaTor.Data.SqlServer
Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
    ''' <summary>
    ''' Sealed and internal to the assembly, so the only way to extend or reuse this step is through
    ''' the base updater.
    ''' </summary>
    Friend NotInheritable Class Version0083To0084Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' The pair 83, 84 ties this updater to one version step; a new EdeDataWorker instance
            ' and a new checker are built for each updater rather than shared.
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 83, 84)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ' On supprime la procédure sp_ECOSCP_Adherents qui sera recrée plus tard
            ' (avec des champs différents)
            MyBase.EnqueueDropProcedure("ede.sp_ECOSCP_Adherents", True)

            ' On supprime la procédure sp_ECOSCP_ExtractPeriode qui sera recrée plus tard
            ' (avec des champs différents)
            MyBase.EnqueueDropProcedure("ede.sp_ECOSCP_ExtractPeriode", True)

            ' On crée la procédure ede.sp_ECOSCP_Adherents avec une structure de résultat différente
            ' -----------------------------------------------------------------------------------------
            MyBase.EnqueueWithInfo("CREATE PROCEDURE ede.sp_ECOSCP_Adherents" & Environment.NewLine &
                                   vbTab & "@DtRech datetime" & Environment.NewLine &
                                   "AS" & Environment.NewLine &
                                   "BEGIN" & Environment.NewLine &
                                   Environment.NewLine &
                                   vbTab & "SELECT ad.NumCheptel," & Environment.NewLine &
                                   "    " & vbTab & "   ad.DateCloture" & Environment.NewLine &
                                   "    FROM ede.ECOSCP_ADH_CONS ac" & Environment.NewLine &
                                   "    INNER JOIN ede.ECOSCP_ADHERENTS ad ON ac.NumAdherent = ad.NumAdherent" & Environment.NewLine &
                                   "  " & vbTab & "WHERE (ac.DateDebut<=@DtRech) AND ((ac.DateFin IS NULL) OR (ac.DateFin>=@DtRech));" & Environment.NewLine &
                                   Environment.NewLine &
                                   "END")

            ' On crée la procédure ede.sp_ECOSCP_ExtractPeriode avec une structure de résultat différente
            ' (on ajoute le champ DtCloture en fin de résultat)
            ' -------------------------------------------------------------
            MyBase.EnqueueWithInfo("CREATE PROCEDURE ede.sp_ECOSCP_ExtractPeriode" & Environment.NewLine &
                                   vbTab & "@Cheptel char(8)," & Environment.NewLine &
                                   "    @FromDate datetime," & Environment.NewLine &
                                   "    @ToDate datetime" & Environment.NewLine &
                                   "AS" & Environment.NewLine &
                                   "BEGIN" & Environment.NewLine &
                                   Environment.NewLine &
                                   vbTab & "SELECT b.CpBovin," & Environment.NewLine &
                                   "           m.Cheptel AS CHEPTEL," & Environment.NewLine &
                                   "           m.Bovin AS BOVIN," & Environment.NewLine &
                                   "           b.Sexe AS SEXE," & Environment.NewLine &
                                   "           b.Race AS RACE," & Environment.NewLine &
                                   "           b.DtNaissance AS TDNAIS," & Environment.NewLine &
                                   "           m.TDentree AS TDENTREE," & Environment.NewLine &
                                   "           m.CauseE AS CAUSEE," & Environment.NewLine &
                                   "           m.TDsortie AS TDSORTIE," & Environment.NewLine &
                                   "           m.CauseS AS CAUSES," & Environment.NewLine &
                                   "           b.Nom AS NOM," & Environment.NewLine &
                                   "           b.NumMere AS NUMMERE," & Environment.NewLine &
                                   "           m.DtPremVelage AS TDPREMVEL," & Environment.NewLine &
                                   "           @ToDate AS DtCloture" & Environment.NewLine &
                                   "  " & vbTab & "FROM belterex.MVT m" & Environment.NewLine &
                                   "    INNER JOIN belterex.BOV b ON ((m.CpBovin = b.CpBovin) AND (m.Bovin = b.NumBovin))" & Environment.NewLine &
                                   "    WHERE ((m.Cheptel = @Cheptel)" & Environment.NewLine &
                                   "       AND ((m.TDsortie IS NULL) OR (m.TDsortie >= @FromDate))" & Environment.NewLine &
                                   "       AND (m.TDentree <= @ToDate)" & Environment.NewLine &
                                   "          )" & Environment.NewLine &
                                   "    ORDER BY m.Bovin ASC, m.TDentree ASC;" & Environment.NewLine &
                                   Environment.NewLine &
                                   "END")
        End Sub

    End Class

End Namespace
