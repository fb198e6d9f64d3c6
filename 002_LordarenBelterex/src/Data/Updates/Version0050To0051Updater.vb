' Schema update for the Belterex SQL Server database that queues statements in FillSqlCommands for
' BaseSqlServerUpdater to run. It first rebuilds the primary key of belterex.CL_CPTE_RENDU_TYPE so
' that it covers UL, DaCtleUL and CodeOption, with CodeOption made a non-null varchar(2). It then
' replaces the stored procedure belterex.sp_SPGLAF_CL_Ecarts. The new procedure regenerates
' placeholder 'XX' rows in CL_CPTE_RENDU_TYPE and uses them to recompute the day gaps Ecart_PCon
' and Ecart_SigCon in CL_REFLET. The key change is queued before the procedure text, and each
' statement relies on the ones queued before it.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
  ''' <summary>
  ''' Sealed and Friend, so it is reached only inside this assembly; it adds just a constructor and
  ''' the FillSqlCommands override to the base updater.
  ''' </summary>
  Friend NotInheritable Class Version0050To0051Updater
    Inherits BaseSqlServerUpdater

    Public Sub New()
      ' Hands the base updater a worker from BelterexDataWorker.NewInstance, a new
      ' BelterexDataChecker, and the schema numbers 50 and 51, which match the class name.
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 50, 51)
    End Sub

    ''' <summary>
    ''' Overrides the base hook that gathers this update's SQL: three statements rebuild the key,
    ''' and a fourth replaces sp_SPGLAF_CL_Ecarts. After its 'XX' rebuild, the procedure clears
    ''' Ecart_PCon and Ecart_SigCon on every CL_REFLET row. It then walks CL_ECHANGE_HISTO rows that
    ''' are joined to CL_REFLET by UL and control date, from a fixed cut-off onward. For each row it
    ''' takes the earliest 'C' or 'XX' DaCtleUL on or after the control date for that UL. Example: a
    ''' control on the 3rd and a match on the 20th give Ecart_PCon 17, while a 40-day gap, or no
    ''' match (DATEDIFF on NULL), leaves NULL. Ecart_SigCon measures from Date_Trait_SIG with no cap
    ''' and stays NULL when that date is missing.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' Correction de bug dans la clé primaire de CL_CPTE_RENDU_TYPE
      MyBase.EnqueueDropPrimaryKey("belterex.CL_CPTE_RENDU_TYPE", "CL_CPTE_RENDU_TYPE_pk", True)
      ' The alter is queued after the drop so that no key constraint depends on the column while
      ' its type changes. NOT NULL is needed because SQL Server rejects nullable primary key
      ' columns. Two characters are enough for the 'XX' code that the procedure inserts.
      MyBase.Enqueue("ALTER TABLE belterex.CL_CPTE_RENDU_TYPE ALTER COLUMN CodeOption varchar(2) NOT NULL;")
      ' The rebuilt key makes rows unique per UL, control date and option code, so one UL and date
      ' can hold both a 'C' row and an 'XX' row. The procedure queued next deletes every 'XX' row.
      ' It then inserts one 'XX' row, labelled as a correction, for each distinct UL, DaCtleUL and
      ' Cheptel in CL_CPTE_RENDU whose UL and DaCtleUL have no row left in CL_CPTE_RENDU_TYPE.
      ' Deleting first means a rerun rebuilds the placeholder set instead of piling up duplicates.
      MyBase.EnqueueCreatePrimaryKey("belterex.CL_CPTE_RENDU_TYPE", "CL_CPTE_RENDU_TYPE_pk", "UL, DaCtleUL, CodeOption", "BELTEREX")

      'Modif de procédure stockée
      MyBase.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPGLAF_CL_Ecarts" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "BEGIN" & Environment.NewLine &
                             Environment.NewLine &
                             "  /* Correction bug de la vue CL_CPTE_RENDU_TYPE */" & Environment.NewLine &
                             Environment.NewLine &
                             "  -- Effacement des lignes de type 'XX'" & Environment.NewLine &
                             "  DELETE FROM belterex.CL_CPTE_RENDU_TYPE" & Environment.NewLine &
                             "  WHERE CodeOption='XX';" & Environment.NewLine &
                             Environment.NewLine &
                             "  -- Rajout des lignes 'XX' pour pallier au bug de la vue" & Environment.NewLine &
                             "  INSERT INTO belterex.CL_CPTE_RENDU_TYPE (UL, DaCtleUL, CodeOption, LibelOption, Cheptel)" & Environment.NewLine &
                             "  SELECT crAbs.UL," & Environment.NewLine &
                             "         crAbs.DaCtleUL," & Environment.NewLine &
                             "         'XX' AS CodeOption," & Environment.NewLine &
                             "         '** Correctif CL Quarelia **' AS LibelOption," & Environment.NewLine &
                             "         crAbs.Cheptel" & Environment.NewLine &
                             "  FROM (SELECT cr.*" & Environment.NewLine &
                             "        FROM (SELECT DISTINCT UL, DaCtleUL, Cheptel" & Environment.NewLine &
                             "              FROM belterex.CL_CPTE_RENDU" & Environment.NewLine &
                             "             ) AS cr" & Environment.NewLine &
                             "        LEFT JOIN belterex.CL_CPTE_RENDU_TYPE crt" & Environment.NewLine &
                             "        ON ((cr.UL = crt.UL) AND (cr.DaCtleUL = crt.DaCtleUL))" & Environment.NewLine &
                             "        WHERE (crt.UL IS NULL)" & Environment.NewLine &
                             "       ) AS crAbs;" & Environment.NewLine &
                             Environment.NewLine &
                             "  /* Fin de la partie Correction de bug */" & Environment.NewLine &
                             Environment.NewLine &
                             "  -- Effacement des valeurs calculées" & Environment.NewLine &
                             "  UPDATE belterex.CL_REFLET" & Environment.NewLine &
                             "  SET Ecart_PCon=NULL, Ecart_SigCon=NULL;" & Environment.NewLine &
                             Environment.NewLine &
                             "  -- Definition de la table de travail qui sera parcourue" & Environment.NewLine &
                             "  DECLARE Curseur CURSOR FOR" & Environment.NewLine &
                             "   SELECT e.UL, e.Date_Controle, e.Date_Trait_SIG" & Environment.NewLine &
                             "   FROM belterex.CL_ECHANGE_HISTO e INNER JOIN belterex.CL_REFLET rf" & Environment.NewLine &
                             "   ON (e.UL = rf.UL) AND (e.Date_Controle = rf.DaCtle)" & Environment.NewLine &
                             "   WHERE e.Date_Controle>='01/09/2012';" & Environment.NewLine &
                             Environment.NewLine &
                             "  -- DEBUT TRAITEMENT ----------------------" & Environment.NewLine &
                             "  OPEN Curseur;" & Environment.NewLine &
                             "  DECLARE @DtConseil datetime;" & Environment.NewLine &
                             "  DECLARE @Ecart_PCon int;" & Environment.NewLine &
                             "  DECLARE @Ecart_SigCon int;" & Environment.NewLine &
                             "  DECLARE @UL char(13);" & Environment.NewLine &
                             "  DECLARE @DtControle datetime;" & Environment.NewLine &
                             "  DECLARE @DtTraitSig datetime;" & Environment.NewLine &
                             Environment.NewLine &
                             "  FETCH NEXT FROM Curseur INTO @UL, @DtControle, @DtTraitSig" & Environment.NewLine &
                             "  WHILE @@FETCH_STATUS = 0" & Environment.NewLine &
                             "  BEGIN" & Environment.NewLine &
                             Environment.NewLine &
                             "    /* Extraction de la date de conseil suivant le passage */" & Environment.NewLine &
                             "    SET @DtConseil = (SELECT TOP(1) cr.DaCtleUL FROM belterex.CL_CPTE_RENDU_TYPE cr" & Environment.NewLine &
                             "                      WHERE ((cr.DaCtleUL>=@DtControle) AND (cr.UL=@UL) AND ((cr.CodeOption='C') OR (cr.CodeOption='XX')))" & Environment.NewLine &
                             "                      ORDER BY cr.DaCtleUL ASC);" & Environment.NewLine &
                             Environment.NewLine &
                             "    /* Calcul des écarts */" & Environment.NewLine &
                             "    SET @Ecart_PCon=NULL;" & Environment.NewLine &
                             "    SET @Ecart_SigCon=NULL;" & Environment.NewLine &
                             Environment.NewLine &
                             "    SET @Ecart_PCon = DATEDIFF(day, @DtControle, @DtConseil);" & Environment.NewLine &
                             "    IF (@Ecart_PCon>28) SET @Ecart_PCon=NULL; /* Si plus de 28 jours, ce n'est pas significatif */" & Environment.NewLine &
                             Environment.NewLine &
                             "    IF (@DtTraitSig IS NOT NULL) SET @Ecart_SigCon = DATEDIFF(day, @DtTraitSig, @DtConseil);" & Environment.NewLine &
                             Environment.NewLine &
                             "    /* Mise à jour de CL_REFLETS */" & Environment.NewLine &
                             "    UPDATE belterex.CL_REFLET" & Environment.NewLine &
                             "    SET Ecart_PCon=@Ecart_PCon, Ecart_SigCon=@Ecart_SigCon" & Environment.NewLine &
                             "    WHERE ((UL=@UL) AND (DaCtle=@DtControle));" & Environment.NewLine &
                             Environment.NewLine &
                             "    FETCH NEXT FROM Curseur INTO @UL, @DtControle, @DtTraitSig" & Environment.NewLine &
                             Environment.NewLine &
                             "  END" & Environment.NewLine &
                             Environment.NewLine &
                             "  CLOSE Curseur;" & Environment.NewLine &
                             "  DEALLOCATE Curseur;" & Environment.NewLine &
                             "  -- FIN TRAITEMENT --------------------------" & Environment.NewLine &
                             Environment.NewLine &
                             "  /*SELECT UL, DaCtle, Ecart_PCon, Ecart_SigCon" & Environment.NewLine &
                             "  FROM belterex.CL_REFLET WHERE (Ecart_PCon IS NOT NULL) OR (Ecart_SigCon IS NOT NULL);*/" & Environment.NewLine &
                             Environment.NewLine &
                             "END")
    End Sub

  End Class
End Namespace
