Imports System.Runtime.CompilerServices
Imports Lordaren.Elevage.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
    ''' <summary>
    ''' Moves the schema from version 82 to 83 by redefining the period extraction procedure in
    ''' place.
    ''' </summary>
    Friend NotInheritable Class Version0082To0083Updater
        Inherits BaseSqlServerUpdater

#Region "Constructor"

        Public Sub New()
            ' Uses source version 82 and target version 83, with the same new worker and checker
            ' pair as the neighbouring updaters.
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 82, 83)
        End Sub

#End Region

#Region "Methods (protected)"

        Protected Overrides Sub FillSqlCommands()

            ' ede.sp_ECOSCP_ExtractPeriode
            EnqueueWithInfo("ALTER PROCEDURE ede.sp_ECOSCP_ExtractPeriode" & Environment.NewLine _
                            & vbTab & "@DtCloture datetime," & Environment.NewLine _
                            & "    @FromDate datetime," & Environment.NewLine _
                            & "    @ToDate datetime" & Environment.NewLine _
                            & "AS" & Environment.NewLine _
                            & "BEGIN" & Environment.NewLine _
                            & Environment.NewLine _
                            & vbTab & "SELECT b.CpBovin," & Environment.NewLine _
                            & "           m.Cheptel AS CHEPTEL," & Environment.NewLine _
                            & "           m.Bovin AS BOVIN," & Environment.NewLine _
                            & "           b.Sexe AS SEXE," & Environment.NewLine _
                            & "           b.Race AS RACE," & Environment.NewLine _
                            & "           b.DtNaissance AS TDNAIS," & Environment.NewLine _
                            & "           m.TDentree AS TDENTREE," & Environment.NewLine _
                            & "           m.CauseE AS CAUSEE," & Environment.NewLine _
                            & "           m.TDsortie AS TDSORTIE," & Environment.NewLine _
                            & "           m.CauseS AS CAUSES," & Environment.NewLine _
                            & "           b.Nom AS NOM," & Environment.NewLine _
                            & "           b.NumMere AS NUMMERE," & Environment.NewLine _
                            & "           m.DtPremVelage AS TDPREMVEL" & Environment.NewLine _
                            & "  " & vbTab & "FROM ede.ECOSCP_ADHERENTS adh" & Environment.NewLine _
                            & "    INNER JOIN belterex.MVT m ON (adh.NumCheptel = m.Cheptel)" & Environment.NewLine _
                            & "    INNER JOIN belterex.BOV b ON ((m.CpBovin = b.CpBovin) AND (m.Bovin = b.NumBovin))" & Environment.NewLine _
                            & "    WHERE ((adh.DateCloture = @DtCloture)" & Environment.NewLine _
                            & "       AND ((m.TDsortie IS NULL) OR (m.TDsortie >= @FromDate))" & Environment.NewLine _
                            & "       AND (m.TDentree <= @ToDate)" & Environment.NewLine _
                            & "          )" & Environment.NewLine _
                            & "    ORDER BY m.Cheptel ASC, m.Bovin ASC, m.TDentree ASC;" & Environment.NewLine _
                            & Environment.NewLine _
                            & "END")

        End Sub

#End Region

    End Class
End Namespace
