' Moves the ede schema from version 54 to 55 by queuing SQL statements in the order they must run.
' First it drops five views and two scalar functions, then it re-creates them. The two functions
' come before V_TECH_ECO_REFLET, which calls them, and V_TECH_ECO_ALIM_DETAIL comes before
' V_TECH_ECO_ALIM_DETAIL_REGROUP, which selects from it.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    Friend NotInheritable Class Version0054To0055Updater
        Inherits BaseSqlServerUpdater

        ' **** CONSTRUCTEUR **** 
        Public Sub New()
            ' 54 and 55 are the schema versions this step spans, matching the class name; the next
            ' updater starts from 55.
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 54, 55)
        End Sub

        ' **** REMPLISSAGE DE LA FILE **** 
        Protected Overrides Sub FillSqlCommands()

            ' **** MODIFICATION VUE V_TECH_ECO_LAITERIE ****
            ' *** Suppression cascade des vues avec binding sur V_TECH_ECO_LAITERIE
            EnqueueDropView("ede.V_TECH_ECO_LAITERIE", True)
            ' V_TECH_ECO_REFLET calls both functions dropped below, so it goes before them and is
            ' re-created only after they exist again.
            EnqueueDropView("ede.V_TECH_ECO_REFLET", True)
            EnqueueDropView("ede.V_TECH_ECO_IA", True)
            EnqueueDropView("ede.V_TECH_ECO_ALIM_DETAIL", True)
            EnqueueDropView("ede.V_TECH_ECO_ALIM_DETAIL_REGROUP", True)
            ' Both functions must be gone before the CREATE FUNCTION statements below, which fail
            ' on an existing object.
            EnqueueDropFunction("ede", "FC_TECH_ECO_REFLETS_LaitTot", True)
            EnqueueDropFunction("ede", "FC_TECH_ECO_REFLETS_DaCtle", True)
            ' *** Création fonction ( Dernière + Suivante valeur LaitTot et DaCtle )
            EnqueueWithInfo(
"CREATE FUNCTION ede.FC_TECH_ECO_REFLETS_LaitTot (@chept AS char(8), @dtCtle AS DATETIME, @debFin AS char(1))" & Environment.NewLine &
"RETURNS decimal(5, 1)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
Environment.NewLine &
"	DECLARE @res AS decimal(5, 1);" & Environment.NewLine &
Environment.NewLine &
"    IF (@debFin='D')" & Environment.NewLine &
"      BEGIN" & Environment.NewLine &
"    	SET @res = (SELECT TOP(1) LaitTot" & Environment.NewLine &
"  			   FROM belterex.V_CL_REFLETS" & Environment.NewLine &
"               WHERE ((DaCtle<@dtCtle) AND (Cheptel=@chept))" & Environment.NewLine &
"    	       ORDER BY DaCtle DESC);" & Environment.NewLine &
"      END" & Environment.NewLine &
"    ELSE" & Environment.NewLine &
"     BEGIN" & Environment.NewLine &
"     	SET @res = (SELECT TOP(1) LaitTot" & Environment.NewLine &
"  			   FROM belterex.V_CL_REFLETS" & Environment.NewLine &
"               WHERE ((DaCtle>@dtCtle) AND (Cheptel=@chept))" & Environment.NewLine &
"    	       ORDER BY DaCtle ASC);" & Environment.NewLine &
"     END" & Environment.NewLine &
Environment.NewLine &
"    RETURN @res;" & Environment.NewLine &
Environment.NewLine &
"END")
            ' Returns the date of the control nearest to @dtCtle for the herd: the latest one
            ' strictly before it when @debFin is 'D', otherwise the earliest one strictly after
            ' it. For controls at A < B < C, the result for B is A with 'D' and C with 'F'. It is
            ' NULL when there is no such control. The LaitTot function above runs the same search
            ' but returns that control's LaitTot.
            EnqueueWithInfo(
"CREATE FUNCTION ede.FC_TECH_ECO_REFLETS_DaCtle (@chept AS char(8), @dtCtle AS DATETIME, @debFin AS char(1))" & Environment.NewLine &
"RETURNS DATETIME" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
Environment.NewLine &
"	DECLARE @res AS DATETIME;" & Environment.NewLine &
Environment.NewLine &
"    IF (@debFin='D')" & Environment.NewLine &
"      BEGIN" & Environment.NewLine &
"    	SET @res = (SELECT TOP(1) DaCtle" & Environment.NewLine &
"  			   FROM belterex.V_CL_REFLETS" & Environment.NewLine &
"               WHERE ((DaCtle<@dtCtle) AND (Cheptel=@chept))" & Environment.NewLine &
"    	       ORDER BY DaCtle DESC);" & Environment.NewLine &
"      END" & Environment.NewLine &
"    ELSE" & Environment.NewLine &
"     BEGIN" & Environment.NewLine &
"     	SET @res = (SELECT TOP(1) DaCtle" & Environment.NewLine &
"  			   FROM belterex.V_CL_REFLETS" & Environment.NewLine &
"               WHERE ((DaCtle>@dtCtle) AND (Cheptel=@chept))" & Environment.NewLine &
"    	       ORDER BY DaCtle ASC);" & Environment.NewLine &
"     END" & Environment.NewLine &
Environment.NewLine &
Environment.NewLine &
Environment.NewLine &
"    RETURN @res;" & Environment.NewLine &
Environment.NewLine &
"END")
            ' Lait7 scales TOTAL by (TB+TP)/70. For example, TOTAL 7000, TB 42 and TP 35 give
            ' 7000*77/70 = 7700. Schema binding needs the two-part name belterex.CL_LAITERIE, and
            ' it blocks changes to the listed columns while the view exists.
            EnqueueWithInfo(
"CREATE VIEW ede.V_TECH_ECO_LAITERIE" & Environment.NewLine &
"WITH SCHEMABINDING" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT Cheptel," & Environment.NewLine &
"  		 NumMois," & Environment.NewLine &
"         TOTAL," & Environment.NewLine &
"         PxBase," & Environment.NewLine &
"         PxReel," & Environment.NewLine &
"         TB," & Environment.NewLine &
"         TP," & Environment.NewLine &
"         Buty," & Environment.NewLine &
"         Cell," & Environment.NewLine &
"         (TOTAL*(TB+TP)/70) AS Lait7" & Environment.NewLine &
"  FROM belterex.CL_LAITERIE")
            ' Each row makes four function calls, each of which looks up a neighbouring control of
            ' the same herd. Dern* columns are NULL on a herd's first control and Suiv* columns on
            ' its last. The inner join drops rows whose RaceDom has no matching CORABO in
            ' [ref].V_RACE.
            EnqueueWithInfo(
"CREATE VIEW ede.V_TECH_ECO_REFLET" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT rf.Cheptel," & Environment.NewLine &
"  		 rf.Civili," & Environment.NewLine &
"         rf.NomPre," & Environment.NewLine &
"         rf.Adresse," & Environment.NewLine &
"         rf.Adresse2," & Environment.NewLine &
"         rf.CPostal," & Environment.NewLine &
"         rf.Commune," & Environment.NewLine &
"         rf.RaceDom," & Environment.NewLine &
"         rc.LIBELO AS LibRace," & Environment.NewLine &
"         rf.DaCtle," & Environment.NewLine &
"         rf.NbVP," & Environment.NewLine &
"         rf.NbVT," & Environment.NewLine &
"         rf.RgMoyLac," & Environment.NewLine &
"         rf.LaitVT," & Environment.NewLine &
"         rf.LaitTot," & Environment.NewLine &
"         ede.FC_TECH_ECO_REFLETS_DaCtle(rf.Cheptel, rf.DaCtle, 'D') AS DernDaCtle," & Environment.NewLine &
"         ede.FC_TECH_ECO_REFLETS_LaitTot(rf.Cheptel, rf.DaCtle, 'D') AS DernLaitTot," & Environment.NewLine &
"         ede.FC_TECH_ECO_REFLETS_DaCtle(rf.Cheptel, rf.DaCtle, 'F') AS SuivDaCtle," & Environment.NewLine &
"         ede.FC_TECH_ECO_REFLETS_LaitTot(rf.Cheptel, rf.DaCtle, 'F') AS SuivLaitTot" & Environment.NewLine &
"  FROM belterex.V_CL_REFLETS rf" & Environment.NewLine &
"  INNER JOIN [ref].V_RACE rc" & Environment.NewLine &
"  ON (rf.RaceDom=rc.CORABO)")
            ' NumMois is a six-character year-month key. For month 3 it is the year followed by
            ' RIGHT('03',2) = '03', and for month 11 RIGHT('011',2) gives '11'. The GROUP BY
            ' repeats the whole expression because the alias cannot be used there. Only rows with
            ' TypeEven 'IA' are counted.
            EnqueueWithInfo(
"CREATE VIEW ede.V_TECH_ECO_IA" & Environment.NewLine &
"WITH SCHEMABINDING" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT Cheptel," & Environment.NewLine &
"  		 CAST(YEAR(TDEven) AS varchar(4)) + RIGHT('0'+CAST(MONTH(TDEven) AS varchar(2)),2) AS NumMois," & Environment.NewLine &
"  	 	 COUNT(*) AS NbIA" & Environment.NewLine &
"  FROM belterex.EVTREPRO" & Environment.NewLine &
"  WHERE TypeEven='IA'" & Environment.NewLine &
"  GROUP BY Cheptel," & Environment.NewLine &
"  	       CAST(YEAR(TDEven) AS varchar(4)) + RIGHT('0'+CAST(MONTH(TDEven) AS varchar(2)),2)")
            ' NbJoursMois is the length of DaCtle's month. DATEDIFF from day -1 and DATEADD onto
            ' day 0 give the first day of the following month, and stepping back one day gives the
            ' last day of DaCtle's month, so a February control in a non-leap year yields 28.
            ' Converting PctMS to decimal keeps /100 from being integer division: Qte 20 with
            ' PctMS 35 gives 7.
            EnqueueWithInfo(
"CREATE VIEW ede.V_TECH_ECO_ALIM_DETAIL" & Environment.NewLine &
"WITH SCHEMABINDING" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT Cheptel," & Environment.NewLine &
"  	     DaCtle," & Environment.NewLine &
"         DAY(DATEADD(DD,-1,DATEADD(MM,DATEDIFF(MM,-1,DaCtle),0))) AS NbJoursMois," & Environment.NewLine &
"         CodAli," & Environment.NewLine &
"         Libelle," & Environment.NewLine &
"         Qte," & Environment.NewLine &
"         Prix," & Environment.NewLine &
"         PctMS," & Environment.NewLine &
"         (Qte*((CONVERT(decimal(3,0),PctMS))/100)) AS QteMS" & Environment.NewLine &
"  FROM belterex.CL_ALIM_DETAIL")
            ' Counts food lines per herd and control date. It selects from V_TECH_ECO_ALIM_DETAIL,
            ' so it must be created after that view.
            EnqueueWithInfo(
"CREATE VIEW ede.V_TECH_ECO_ALIM_DETAIL_REGROUP" & Environment.NewLine &
"WITH SCHEMABINDING" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT Cheptel," & Environment.NewLine &
"  		 DaCtle," & Environment.NewLine &
"         COUNT(*) AS NbAliments" & Environment.NewLine &
"  FROM ede.V_TECH_ECO_ALIM_DETAIL" & Environment.NewLine &
"  GROUP BY Cheptel, DaCtle")

        End Sub

    End Class

End Namespace
