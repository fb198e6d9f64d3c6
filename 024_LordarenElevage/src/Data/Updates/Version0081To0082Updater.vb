Imports System.Runtime.CompilerServices
Imports Lordaren.Elevage.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
    ''' <summary>
    ''' Adds member, advisor and member-advisor tables, plus a procedure that extracts the herd
    ''' movements of members for a period.
    ''' </summary>
    Friend NotInheritable Class Version0081To0082Updater
        Inherits BaseSqlServerUpdater

#Region "Constructor"

        Public Sub New()
            ' The worker and checker are new instances for each updater. Every updater in this
            ' folder passes the same kind of pair to the base class.
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 81, 82)
        End Sub

#End Region

#Region "Methods (protected)"

        Protected Overrides Sub FillSqlCommands()

            ' ede.ECOSCP_ADHERENTS
            EnqueueWithInfo("CREATE TABLE ede.ECOSCP_ADHERENTS (" & Environment.NewLine _
                            & "  NumAdherent int NOT NULL," & Environment.NewLine _
                            & "  NumCheptel char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                            & "  DateCloture datetime NOT NULL," & Environment.NewLine _
                            & "  CONSTRAINT ECOSCP_ADHERENTS_pk PRIMARY KEY CLUSTERED (NumAdherent)" & Environment.NewLine _
                            & "    WITH (" & Environment.NewLine _
                            & "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
                            & "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine _
                            & ")" & Environment.NewLine _
                            & "ON [PRIMARY]")

            ' ede.ECOSCP_CONSEILLERS
            EnqueueWithInfo("CREATE TABLE ede.ECOSCP_CONSEILLERS (" & Environment.NewLine _
                            & "  NumConseiller int NOT NULL," & Environment.NewLine _
                            & "  NomConseiller varchar(50) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                            & "  CONSTRAINT ECOSCP_CONSEILLERS_pk PRIMARY KEY CLUSTERED (NumConseiller)" & Environment.NewLine _
                            & "    WITH (" & Environment.NewLine _
                            & "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
                            & "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine _
                            & ")" & Environment.NewLine _
                            & "ON [PRIMARY]")

            ' ede.ECOSCP_ADH_CONS
            EnqueueWithInfo("CREATE TABLE ede.ECOSCP_ADH_CONS (" & Environment.NewLine _
                            & "  NumAdherent int NOT NULL," & Environment.NewLine _
                            & "  NumConseiller int NOT NULL," & Environment.NewLine _
                            & "  DateDebut datetime NOT NULL," & Environment.NewLine _
                            & "  DateFin datetime NULL," & Environment.NewLine _
                            & "  CONSTRAINT ECOSCP_ADH_CONS_pk PRIMARY KEY CLUSTERED (NumAdherent, NumConseiller, DateDebut)" & Environment.NewLine _
                            & "    WITH (" & Environment.NewLine _
                            & "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
                            & "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine _
                            & "  CONSTRAINT ECOSCP_ADH_CONS_fk FOREIGN KEY (NumAdherent)" & Environment.NewLine _
                            & "  REFERENCES ede.ECOSCP_ADHERENTS (NumAdherent)" & Environment.NewLine _
                            & "  ON UPDATE NO ACTION" & Environment.NewLine _
                            & "  ON DELETE NO ACTION," & Environment.NewLine _
                            & "  CONSTRAINT ECOSCP_ADH_CONS_fk2 FOREIGN KEY (NumConseiller)" & Environment.NewLine _
                            & "  REFERENCES ede.ECOSCP_CONSEILLERS (NumConseiller)" & Environment.NewLine _
                            & "  ON UPDATE NO ACTION" & Environment.NewLine _
                            & "  ON DELETE NO ACTION" & Environment.NewLine _
                            & ")" & Environment.NewLine _
                            & "ON [PRIMARY]")

            ' ede.sp_ECOSCP_ExtractPeriode
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_ECOSCP_ExtractPeriode" & Environment.NewLine _
                            & vbTab & "@DtCloture datetime," & Environment.NewLine _
                            & "    @FromDate datetime" & Environment.NewLine _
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
                            & "    WHERE ((adh.DateCloture = @DtCloture) AND ((m.TDsortie IS NULL) OR (m.TDsortie >= @FromDate)))" & Environment.NewLine _
                            & "    ORDER BY m.Cheptel ASC, m.Bovin ASC, m.TDentree ASC;" & Environment.NewLine _
                            & Environment.NewLine _
                            & "END")

        End Sub

#End Region

    End Class
End Namespace
