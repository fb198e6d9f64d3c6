' Two schema updaters move the InterServices SQL Server database from version 48 to 49 and then
' from 49 to 50. Each one overrides FillSqlCommands to queue SQL text through the base class
' helpers; neither class opens a connection or runs SQL itself. Each constructor hands the base
' class a data worker, a checker and the source and target version numbers. Queue order matters:
' columns are added before the procedures and the unique index that name them. Each CREATE or
' ALTER PROCEDURE is queued as a separate command, because T-SQL requires it to be the first
' statement of its batch.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

  ' Update 0.48 -> 0.49
  Friend NotInheritable Class Version0048To0049Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Sets up the 48 to 49 step. A fresh worker and a fresh checker are built for each updater
    ''' instance rather than shared.
    ''' </summary>
    Public Sub New()
      ' The last two arguments are the schema versions the step goes from and to, matching the
      ' 0.48 -> 0.49 comment above the class; the next updater starts at 49 so the steps chain.
      MyBase.New(
        InterServicesDataWorker.NewInstance(),
        New InterServicesDataChecker(),
        48,
        49
      )
    End Sub

    ''' <summary>
    ''' Queues the 48 to 49 changes in the order they must apply. Reference rows and procedure
    ''' rewrites come first, then the IBAN/BIC columns, then the procedure that reads and writes
    ''' those columns.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' Adds a reference row under CodeRef 'PRTYSP'; Ordre sets its display position (1 here, 2
      ' for the next row). The four-character ValRef fits the varchar(4) TypeSpecial parameter of
      ' Action_FAC_PRESTATIONS below.
      Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('PRTYSP','COBO','Cotisation Bovins',1);")
      ' There is no existence check, so this row and the previous one are inserted every time the
      ' command runs.
      Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('PRTYSP','COOC','Cotisation Ovins/Caprins',2);")

      ' Drops a usage-count procedure by name before the new FAC_PRESTATIONS counter is created
      ' below; the two procedures have different names.
      Me.EnqueueDropProcedure("dbo.sp_getUsed_FAC_COMPTES", False)

      ' Counts references to one prestation across three tables and returns the sum as a single
      ' NbUsed column. Example: 2 orders in FAC_CDE_COMMANDE, 1 invoice and 0 cotisation types
      ' give NbUsed = 3. Zero means no row in any of the three tables points at the prestation.
      ' This is a CREATE with no drop before it, so the name must not already exist at version 48.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getused_FAC_PRESTATIONS" & Environment.NewLine &
                         "       @CdPrestation int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "  DECLARE @Nb AS int;" & Environment.NewLine &
                         Environment.NewLine &
                         "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine &
                         "           FROM dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                         "           WHERE CdPrestation=@CdPrestation);" & Environment.NewLine &
                         Environment.NewLine &
                         "  SET @Nb=@Nb + (SELECT COUNT(*)" & Environment.NewLine &
                         "           FROM dbo.FAC_FACTURE" & Environment.NewLine &
                         "           WHERE CdPrestation=@CdPrestation);" & Environment.NewLine &
                         Environment.NewLine &
                         "  SET @Nb=@Nb + (SELECT COUNT(*)" & Environment.NewLine &
                         "           FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                         "           WHERE CdPrestation=@CdPrestation);" & Environment.NewLine &
                         Environment.NewLine &
                         "  SELECT @Nb AS NbUsed;" & Environment.NewLine &
                         Environment.NewLine &
                         "END"
                        )

      ' Redefines the category usage count so it also counts automatic-debit memberships.
      ' FAC_ADH_PREL_AUTO stores the category in CdCatPrest, so @CdCategorie is matched against
      ' that column there. Both counts also filter on the organisme, so the same category code
      ' under another organisme adds nothing.
      Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getused_FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @CdCategorie varchar(5)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "  DECLARE @Nb AS int;" & Environment.NewLine &
                         Environment.NewLine &
                         "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine &
                         "           FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                         "           WHERE ((CdOrganisme=@CdOrganisme) AND (CdCategorie=@CdCategorie)));" & Environment.NewLine &
                         Environment.NewLine &
                         "  SET @Nb=@Nb + (SELECT COUNT(*)" & Environment.NewLine &
                         "           FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
                         "           WHERE ((CdOrganisme=@CdOrganisme) AND (CdCatPrest=@CdCategorie)));" & Environment.NewLine &
                         Environment.NewLine &
                         "  SELECT @Nb AS NbUsed;" & Environment.NewLine &
                         Environment.NewLine &
                         "END"
                        )

      ' Single insert/update/delete entry point for FAC_PRESTATIONS, chosen by @MODE. 'I' inserts
      ' and writes the new identity to @IdPrestation through SCOPE_IDENTITY, so callers read the
      ' id from the OUTPUT parameter. 'U' and 'D' act only on the row whose IdPrestation equals
      ' the one passed in. Any other @MODE value changes nothing. The three IF tests are separate
      ' rather than chained, but a single @MODE value can match only one of them. @TypeSpecial and
      ' @TauxRemisePrelAuto are written on both insert and update.
      Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_PRESTATIONS" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IdPrestation int OUTPUT," & Environment.NewLine &
                         "       @CodePrestation varchar(10)," & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @CdCategorie varchar(5)," & Environment.NewLine &
                         "       @LibPrestation varchar(100)," & Environment.NewLine &
                         "       @LibForPrint varchar(100)," & Environment.NewLine &
                         "       @CdInterlocuteur67 varchar(10)," & Environment.NewLine &
                         "       @CdInterlocuteur68 varchar(10)," & Environment.NewLine &
                         "       @DtDebValidite datetime," & Environment.NewLine &
                         "       @DtFinValidite datetime," & Environment.NewLine &
                         "       @TypeSpecial varchar(4)," & Environment.NewLine &
                         "       @TauxRemisePrelAuto decimal(5,2)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "            BEGIN" & Environment.NewLine &
                         "            INSERT INTO dbo.FAC_PRESTATIONS" & Environment.NewLine &
                         "                   (CodePrestation," & Environment.NewLine &
                         "                    CdOrganisme," & Environment.NewLine &
                         "                    CdCategorie," & Environment.NewLine &
                         "                    LibPrestation," & Environment.NewLine &
                         "                    LibForPrint," & Environment.NewLine &
                         "                    CdInterlocuteur67," & Environment.NewLine &
                         "                    CdInterlocuteur68," & Environment.NewLine &
                         "                    DtDebValidite," & Environment.NewLine &
                         "                    DtFinValidite," & Environment.NewLine &
                         "                    TypeSpecial," & Environment.NewLine &
                         "                    TauxRemisePrelAuto)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@CodePrestation," & Environment.NewLine &
                         "                    @CdOrganisme," & Environment.NewLine &
                         "                    @CdCategorie," & Environment.NewLine &
                         "                    @LibPrestation," & Environment.NewLine &
                         "                    @LibForPrint," & Environment.NewLine &
                         "                    @CdInterlocuteur67," & Environment.NewLine &
                         "                    @CdInterlocuteur68," & Environment.NewLine &
                         "                    @DtDebValidite," & Environment.NewLine &
                         "                    @DtFinValidite," & Environment.NewLine &
                         "                    @TypeSpecial," & Environment.NewLine &
                         "                    @TauxRemisePrelAuto);" & Environment.NewLine &
                         "            SET @IdPrestation = SCOPE_IDENTITY();" & Environment.NewLine &
                         "            END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE dbo.FAC_PRESTATIONS" & Environment.NewLine &
                         "            SET CodePrestation=@CodePrestation," & Environment.NewLine &
                         "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                         "                CdCategorie=@CdCategorie," & Environment.NewLine &
                         "                LibPrestation=@LibPrestation," & Environment.NewLine &
                         "                LibForPrint=@LibForPrint," & Environment.NewLine &
                         "                CdInterlocuteur67=@CdInterlocuteur67," & Environment.NewLine &
                         "                CdInterlocuteur68=@CdInterlocuteur68," & Environment.NewLine &
                         "                DtDebValidite=@DtDebValidite," & Environment.NewLine &
                         "                DtFinValidite=@DtFinValidite," & Environment.NewLine &
                         "                TypeSpecial=@TypeSpecial," & Environment.NewLine &
                         "                TauxRemisePrelAuto=@TauxRemisePrelAuto" & Environment.NewLine &
                         "            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                         "            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine &
                         Environment.NewLine &
                         "END"
                        )

      ' Ajout des IBAN et BIC ...
      Me.Enqueue("ALTER TABLE dbo.FAC_ADH_PREL_AUTO ADD Iban varchar(34) NULL;")
      ' Both Iban and Bic columns are nullable, so existing membership rows stay valid without
      ' values. The widths are 34 characters for Iban and 11 for Bic, and the parameters below use
      ' the same sizes. These ALTER TABLE commands are queued before the procedure that names the
      ' columns, so that procedure's text refers to columns that already exist.
      Me.Enqueue("ALTER TABLE dbo.FAC_ADH_PREL_AUTO ADD Bic varchar(11) NULL;")

      ' Redefines the membership insert/update/delete procedure to carry @Iban and @Bic next to
      ' the older RIB fields (bank, branch, account, key). The @MODE dispatch follows the same
      ' rule as Action_FAC_PRESTATIONS: 'I' returns the new id in @IdAdhesion, 'U' and 'D' target
      ' that id, and other values do nothing. Every caller must now pass the two extra parameters,
      ' because neither has a default value.
      Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_ADH_PREL_AUTO" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IdAdhesion int OUTPUT," & Environment.NewLine &
                         "       @TypeTiers int," & Environment.NewLine &
                         "       @CpTiers char(2)," & Environment.NewLine &
                         "       @NumTiers char(8)," & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @CdCatPrest varchar(5)," & Environment.NewLine &
                         "       @DtDebutAutorisation datetime," & Environment.NewLine &
                         "       @DtFinAutorisation datetime," & Environment.NewLine &
                         "       @CodeBanque char(5)," & Environment.NewLine &
                         "       @CodeGuichet char(5)," & Environment.NewLine &
                         "       @NumCompte char(11)," & Environment.NewLine &
                         "       @CleRib char(2)," & Environment.NewLine &
                         "       @NomBanque varchar(30)," & Environment.NewLine &
                         "       @Observations varchar(255)," & Environment.NewLine &
                         "       @NumDetenteur varchar(12)," & Environment.NewLine &
                         "       @Iban varchar(34)," & Environment.NewLine &
                         "       @Bic varchar(11)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "            BEGIN" & Environment.NewLine &
                         "            INSERT INTO dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
                         "                   (TypeTiers," & Environment.NewLine &
                         "                    CpTiers," & Environment.NewLine &
                         "                    NumTiers," & Environment.NewLine &
                         "                    CdOrganisme," & Environment.NewLine &
                         "                    CdCatPrest," & Environment.NewLine &
                         "                    DtDebutAutorisation," & Environment.NewLine &
                         "                    DtFinAutorisation," & Environment.NewLine &
                         "                    CodeBanque," & Environment.NewLine &
                         "                    CodeGuichet," & Environment.NewLine &
                         "                    NumCompte," & Environment.NewLine &
                         "                    CleRib," & Environment.NewLine &
                         "                    NomBanque," & Environment.NewLine &
                         "                    Observations," & Environment.NewLine &
                         "                    NumDetenteur," & Environment.NewLine &
                         "                    Iban," & Environment.NewLine &
                         "                    Bic)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@TypeTiers," & Environment.NewLine &
                         "                    @CpTiers," & Environment.NewLine &
                         "                    @NumTiers," & Environment.NewLine &
                         "                    @CdOrganisme," & Environment.NewLine &
                         "                    @CdCatPrest," & Environment.NewLine &
                         "                    @DtDebutAutorisation," & Environment.NewLine &
                         "                    @DtFinAutorisation," & Environment.NewLine &
                         "                    @CodeBanque," & Environment.NewLine &
                         "                    @CodeGuichet," & Environment.NewLine &
                         "                    @NumCompte," & Environment.NewLine &
                         "                    @CleRib," & Environment.NewLine &
                         "                    @NomBanque," & Environment.NewLine &
                         "                    @Observations," & Environment.NewLine &
                         "                    @NumDetenteur," & Environment.NewLine &
                         "                    @Iban," & Environment.NewLine &
                         "                    @Bic)" & Environment.NewLine &
                         "            SET @IdAdhesion = SCOPE_IDENTITY();" & Environment.NewLine &
                         "            END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
                         "            SET TypeTiers=@TypeTiers," & Environment.NewLine &
                         "                CpTiers=@CpTiers," & Environment.NewLine &
                         "                NumTiers=@NumTiers," & Environment.NewLine &
                         "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                         "                CdCatPrest=@CdCatPrest," & Environment.NewLine &
                         "                DtDebutAutorisation=@DtDebutAutorisation," & Environment.NewLine &
                         "                DtFinAutorisation=@DtFinAutorisation," & Environment.NewLine &
                         "                CodeBanque=@CodeBanque," & Environment.NewLine &
                         "                CodeGuichet=@CodeGuichet," & Environment.NewLine &
                         "                NumCompte=@NumCompte," & Environment.NewLine &
                         "                CleRib=@CleRib," & Environment.NewLine &
                         "                NomBanque=@NomBanque," & Environment.NewLine &
                         "                Observations=@Observations," & Environment.NewLine &
                         "                NumDetenteur=@NumDetenteur," & Environment.NewLine &
                         "                Iban=@Iban," & Environment.NewLine &
                         "                Bic=@Bic" & Environment.NewLine &
                         "            WHERE IdAdhesion=@IdAdhesion;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
                         "            WHERE IdAdhesion=@IdAdhesion;" & Environment.NewLine &
                         Environment.NewLine &
                         "END"
                        )
    End Sub

  End Class


  ' Update 0.49 -> 0.50
  Friend NotInheritable Class Version0049To0050Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Sets up the 49 to 50 step with its own worker and checker instances.
    ''' </summary>
    Public Sub New()
      ' Versions 49 and 50 continue the chain from the previous updater, which ends at 49.
      MyBase.New(
        InterServicesDataWorker.NewInstance(),
        New InterServicesDataChecker(),
        49,
        50
      )
    End Sub

    ''' <summary>
    ''' Queues the 49 to 50 changes for transferring unpaid cotisations to a debt transfer. It first
    ''' rebuilds the queries that select the candidate cotisations, then adds NumOrdre numbering to
    ''' transfers, then adds the lookup and usage procedures for transfers. The NumOrdre column is
    ''' added before its index and before the procedures that use it.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' Dropping first lets the CREATE that follows run whether or not an older definition of the
      ' same procedure exists.
      Me.EnqueueDropProcedure("dbo.sp_getcol_FAC_COMPL_COTISATION_EncoursForTransfertDetteATM", True)
      ' Lists the cotisation rows that can still go into a debt transfer. tmpListeCot keeps rows
      ' that still have an amount due, match the type, have no transfer yet, are not cancelled,
      ' have been invoiced and carry a CVO balance. tmpFiltreTitre applies the title filter:
      ' @TestTitre=0 keeps all rows; @TestTitre=1 with @EstTitre=1 keeps rows with a DtTitre;
      ' @TestTitre=1 with @EstTitre=0 keeps rows without one. If @TestTitre is NULL, neither
      ' branch is true and no rows come back. Full FAC_COMPL_COTISATION rows are returned, joined
      ' on IdComplCotisation and ordered by NumOrdre.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION_EncoursForTransfertDetteATM" & Environment.NewLine &
                         "       @CdTypeCotisation int," & Environment.NewLine &
                         "       @TestTitre bit," & Environment.NewLine &
                         "       @EstTitre bit" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "     WITH" & Environment.NewLine &
                         "     tmpListeCot /* Recherche des cotisations selon les critères définis */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT cot.CdComplCotisation," & Environment.NewLine &
                         "                cot.DtTitre," & Environment.NewLine &
                         "                cot.NumOrdre," & Environment.NewLine &
                         "                cvo.IdBilanCvo" & Environment.NewLine &
                         "         FROM dbo.V_FAC_FACTURE_COTISATION cot" & Environment.NewLine &
                         "         INNER JOIN dbo.V_FAC_BILAN_CVO_ComplementCotisation cvo" & Environment.NewLine &
                         "         ON cot.CdComplCotisation = cvo.CdComplCotisation" & Environment.NewLine &
                         "         WHERE ((cot.ResteAPayer<>0) /* Doit etre à payer */" & Environment.NewLine &
                         "            AND (cot.CdTypeCotisation=@CdTypeCotisation) /* Filtre sur le type de cotisation */" & Environment.NewLine &
                         "            AND (cot.CdTransfertDetteAtm IS NULL) /* Pas encore transféré */" & Environment.NewLine &
                         "            AND (cot.Annule=0) /* Pas annulé */" & Environment.NewLine &
                         "            AND (cot.DtMiseEnFact IS NOT NULL) /* Est mis en facturation */" & Environment.NewLine &
                         "            AND (cvo.IdBilanCvo IS NOT NULL) /* Contient de la CVO */" & Environment.NewLine &
                         "               )" & Environment.NewLine &
                         "        )," & Environment.NewLine &
                         "     tmpFiltreTitre /* Recherche des cotisations si filtre sur existance d'un titre */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT *" & Environment.NewLine &
                         "         FROM tmpListeCot" & Environment.NewLine &
                         "         WHERE (" & Environment.NewLine &
                         "                (@TestTitre=1)" & Environment.NewLine &
                         "                AND" & Environment.NewLine &
                         "                (" & Environment.NewLine &
                         "                 ((@EstTitre=1) AND (DtTitre IS NOT NULL))" & Environment.NewLine &
                         "                 OR" & Environment.NewLine &
                         "                 ((@EstTitre=0) AND (DtTitre IS NULL))" & Environment.NewLine &
                         "                )" & Environment.NewLine &
                         "               )" & Environment.NewLine &
                         "               OR" & Environment.NewLine &
                         "               (@TestTitre=0)" & Environment.NewLine &
                         "        )" & Environment.NewLine &
                         Environment.NewLine &
                         "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                         "     SELECT cot.*" & Environment.NewLine &
                         "     FROM dbo.FAC_COMPL_COTISATION cot" & Environment.NewLine &
                         "     INNER JOIN tmpFiltreTitre fil" & Environment.NewLine &
                         "     ON (fil.CdComplCotisation = cot.IdComplCotisation)" & Environment.NewLine &
                         "     ORDER BY fil.NumOrdre ASC;" & Environment.NewLine &
                         Environment.NewLine &
                         "END"
                        )

      ' Dropped and recreated for the same reason as the procedure above, so repeated runs do not
      ' fail on an existing name.
      Me.EnqueueDropProcedure("dbo.sp_getcol_V_FAC_BILAN_CVO_ComplementCotisation_EncoursForTransfertDetteATM", True)
      ' Uses the same two CTEs and the same title filter as the previous procedure, so both return
      ' the same set of cotisations for the same arguments. Only the final SELECT differs: it
      ' returns the CVO view rows, joined on CdComplCotisation instead of on the table's
      ' IdComplCotisation. A change to the selection criteria has to be made in both procedures to
      ' keep the two results aligned.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_ComplementCotisation_EncoursForTransfertDetteATM" & Environment.NewLine &
                         "       @CdTypeCotisation int," & Environment.NewLine &
                         "       @TestTitre bit," & Environment.NewLine &
                         "       @EstTitre bit" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "     WITH" & Environment.NewLine &
                         "     tmpListeCot /* Recherche des cotisations selon les critères définis */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT cot.CdComplCotisation," & Environment.NewLine &
                         "                cot.DtTitre," & Environment.NewLine &
                         "                cot.NumOrdre," & Environment.NewLine &
                         "                cvo.IdBilanCvo" & Environment.NewLine &
                         "         FROM dbo.V_FAC_FACTURE_COTISATION cot" & Environment.NewLine &
                         "         INNER JOIN dbo.V_FAC_BILAN_CVO_ComplementCotisation cvo" & Environment.NewLine &
                         "         ON cot.CdComplCotisation = cvo.CdComplCotisation" & Environment.NewLine &
                         "         WHERE ((cot.ResteAPayer<>0) /* Doit etre à payer */" & Environment.NewLine &
                         "            AND (cot.CdTypeCotisation=@CdTypeCotisation) /* Filtre sur le type de cotisation */" & Environment.NewLine &
                         "            AND (cot.CdTransfertDetteAtm IS NULL) /* Pas encore transféré */" & Environment.NewLine &
                         "            AND (cot.Annule=0) /* Pas annulé */" & Environment.NewLine &
                         "            AND (cot.DtMiseEnFact IS NOT NULL) /* Est mis en facturation */" & Environment.NewLine &
                         "            AND (cvo.IdBilanCvo IS NOT NULL) /* Contient de la CVO */" & Environment.NewLine &
                         "               )" & Environment.NewLine &
                         "        )," & Environment.NewLine &
                         "     tmpFiltreTitre /* Recherche des cotisations si filtre sur existance d'un titre */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT *" & Environment.NewLine &
                         "         FROM tmpListeCot" & Environment.NewLine &
                         "         WHERE (" & Environment.NewLine &
                         "                (@TestTitre=1)" & Environment.NewLine &
                         "                AND" & Environment.NewLine &
                         "                (" & Environment.NewLine &
                         "                 ((@EstTitre=1) AND (DtTitre IS NOT NULL))" & Environment.NewLine &
                         "                 OR" & Environment.NewLine &
                         "                 ((@EstTitre=0) AND (DtTitre IS NULL))" & Environment.NewLine &
                         "                )" & Environment.NewLine &
                         "               )" & Environment.NewLine &
                         "               OR" & Environment.NewLine &
                         "               (@TestTitre=0)" & Environment.NewLine &
                         "        )" & Environment.NewLine &
                         Environment.NewLine &
                         "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                         "     SELECT cot.*" & Environment.NewLine &
                         "     FROM dbo.V_FAC_BILAN_CVO_ComplementCotisation cot" & Environment.NewLine &
                         "     INNER JOIN tmpFiltreTitre fil" & Environment.NewLine &
                         "     ON (fil.CdComplCotisation = cot.CdComplCotisation)" & Environment.NewLine &
                         "     ORDER BY fil.NumOrdre ASC;" & Environment.NewLine &
                         Environment.NewLine &
                         "END"
                        )

      ' Recreated rather than altered, so this step works whether or not the procedure already
      ' exists.
      Me.EnqueueDropProcedure("dbo.sp_getcol_FAC_COMPL_COTISATION_TransfertDetteATM", True)
      ' Returns every cotisation attached to one transfer, sorted by NumTiers. Once a cotisation's
      ' CdTransfertDetteAtm is set, the candidate queries above no longer return it, and it
      ' appears here instead.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION_TransfertDetteATM" & Environment.NewLine &
                         "       @CdTransfertDetteAtm int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                         "     WHERE CdTransfertDetteAtm=@CdTransfertDetteAtm" & Environment.NewLine &
                         "     ORDER BY NumTiers ASC" & Environment.NewLine &
                         "END"
                        )

      ' NumOrdre is a tinyint, so order numbers are limited to the range 0 to 255.
      Me.Enqueue("ALTER TABLE dbo.FAC_TRANSFERT_DETTE_ATM ADD NumOrdre tinyint NOT NULL;")
      ' The existing unique index is dropped so it can be rebuilt with NumOrdre in its key on the
      ' next line.
      Me.EnqueueDropIndex("dbo.FAC_TRANSFERT_DETTE_ATM", "FAC_TRANSFERT_DETTE_ATM_uq", True)
      ' With this key, one organisme may have several transfers in the same accounting year as
      ' long as each has a distinct NumOrdre. For example, two transfers for the same organisme
      ' and year with NumOrdre 1 and 2 are accepted, but a second row with NumOrdre 1 is rejected.
      ' The index is placed on the PRIMARY filegroup.
      Me.EnqueueCreateUniqueIndex("dbo.FAC_TRANSFERT_DETTE_ATM", "FAC_TRANSFERT_DETTE_ATM_uq", "CdOrganisme, AnneeCompta, NumOrdre", "PRIMARY")

      ' The insert/update/delete procedure now takes @NumOrdre, so inserts and updates must supply
      ' a value that keeps the unique key above distinct. The @MODE dispatch works as in the other
      ' Action procedures. A duplicate (organisme, year, NumOrdre) makes the INSERT or UPDATE fail
      ' on the unique index.
      Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IdTransfertDetteAtm int OUTPUT," & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @AnneeCompta char(2)," & Environment.NewLine &
                         "       @DtCreation datetime," & Environment.NewLine &
                         "       @DtValidation datetime," & Environment.NewLine &
                         "       @Description varchar(255)," & Environment.NewLine &
                         "       @NumOrdre tinyint" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "            BEGIN" & Environment.NewLine &
                         "            INSERT INTO dbo.FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                         "                   (CdOrganisme," & Environment.NewLine &
                         "                    AnneeCompta," & Environment.NewLine &
                         "                    DtCreation," & Environment.NewLine &
                         "                    DtValidation," & Environment.NewLine &
                         "                    Description," & Environment.NewLine &
                         "                    NumOrdre)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@CdOrganisme," & Environment.NewLine &
                         "                    @AnneeCompta," & Environment.NewLine &
                         "                    @DtCreation," & Environment.NewLine &
                         "                    @DtValidation," & Environment.NewLine &
                         "                    @Description," & Environment.NewLine &
                         "                    @NumOrdre);" & Environment.NewLine &
                         "            SET @IdTransfertDetteAtm = SCOPE_IDENTITY();" & Environment.NewLine &
                         "            END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE dbo.FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                         "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                         "                AnneeCompta=@AnneeCompta," & Environment.NewLine &
                         "                DtCreation=@DtCreation," & Environment.NewLine &
                         "                DtValidation=@DtValidation," & Environment.NewLine &
                         "                Description=@Description," & Environment.NewLine &
                         "                NumOrdre=@NumOrdre" & Environment.NewLine &
                         "            WHERE IdTransfertDetteAtm=@IdTransfertDetteAtm;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                         "            WHERE IdTransfertDetteAtm = @IdTransfertDetteAtm;" & Environment.NewLine &
                         Environment.NewLine &
                         "END"
                        )

      ' Drops the older per-organisme-and-year lookup; the new lookup procedures below take its
      ' place.
      Me.EnqueueDropProcedure("dbo.sp_get_FAC_TRANSFERT_DETTE_ATM_OrgaAnnee", False)
      ' Returns the highest NumOrdre in one accounting year across all organismes that share the
      ' given CodeComptabilite. Example: organisme A has 1 and 2 and organisme B with the same
      ' code has 3, so the result is 3. The range is wider than the unique index, which is per
      ' organisme. With no matching rows, MAX returns NULL rather than 0, and the single column
      ' has no name.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getmax_FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                         "       @CdComptabilite varchar(3)," & Environment.NewLine &
                         "       @AnneeCompta char(2)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT Max(b.NumOrdre)" & Environment.NewLine &
                         "     FROM dbo.FAC_TRANSFERT_DETTE_ATM b" & Environment.NewLine &
                         "     INNER JOIN dbo.REF_ORGANISME o" & Environment.NewLine &
                         "     ON b.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                         "     WHERE ((b.AnneeCompta=@AnneeCompta) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                         "END"
                        )

      ' Lists one organisme's transfers, newest accounting year first and then by NumOrdre
      ' descending. AnneeCompta is char(2), so it sorts as text; for two-digit values that is the
      ' same as numeric order.
      Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                         "       @CdOrganisme char(5)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM dbo.FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                         "     WHERE CdOrganisme=@CdOrganisme" & Environment.NewLine &
                         "     ORDER BY AnneeCompta DESC, NumOrdre DESC" & Environment.NewLine &
                         "END"
                        )

      ' Same listing limited to one accounting year, highest NumOrdre first. It is created without
      ' a prior drop, so the name must be new at version 49.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TRANSFERT_DETTE_ATM_OrganismeAnnee" & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @AnneeCompta char(2)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM dbo.FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                         "     WHERE ((CdOrganisme=@CdOrganisme) AND (AnneeCompta=@AnneeCompta))" & Environment.NewLine &
                         "     ORDER BY NumOrdre DESC" & Environment.NewLine &
                         "END"
                        )

      ' Lists the transfers of every organisme linked to the given accounting code for one year,
      ' highest NumOrdre first. Rows from different organismes can therefore be interleaved. The
      ' join to REF_ORGANISME is used only for filtering; only the transfer columns are returned.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TRANSFERT_DETTE_ATM_ComptaAnnee" & Environment.NewLine &
                         "       @CdComptabilite char(3)," & Environment.NewLine &
                         "       @AnneeCompta char(2)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT b.*" & Environment.NewLine &
                         "     FROM dbo.FAC_TRANSFERT_DETTE_ATM b" & Environment.NewLine &
                         "     INNER JOIN dbo.REF_ORGANISME o" & Environment.NewLine &
                         "     ON b.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                         "     WHERE ((b.AnneeCompta=@AnneeCompta) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                         "     ORDER BY NumOrdre DESC" & Environment.NewLine &
                         "END"
                        )

      ' Counts the cotisations linked to one transfer and returns the number as NbUsed, following
      ' the pattern of the other getUsed procedures. Zero means no cotisation references the
      ' transfer.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getUsed_FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                         "       @CdTransfertDetteAtm int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "  DECLARE @Nb AS int;" & Environment.NewLine &
                         Environment.NewLine &
                         "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine &
                         "           FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                         "           WHERE CdTransfertDetteAtm=@CdTransfertDetteAtm);" & Environment.NewLine &
                         Environment.NewLine &
                         "  SELECT @Nb AS NbUsed;" & Environment.NewLine &
                         Environment.NewLine &
                         "END"
                        )

      ' Returns the invoices behind the cotisations of one transfer, joined through
      ' CdComplCotisation and ordered by invoice NumOrdre. A cotisation with several invoices
      ' contributes several rows, and one with no invoice contributes none.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_BordereauTransDetteATM" & Environment.NewLine &
                         "       @CdTransfertDetteAtm int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT f.*" & Environment.NewLine &
                         "     FROM dbo.FAC_COMPL_COTISATION cot" & Environment.NewLine &
                         "     INNER JOIN dbo.FAC_FACTURE f" & Environment.NewLine &
                         "     ON cot.IdComplCotisation = f.CdComplCotisation" & Environment.NewLine &
                         "     WHERE cot.CdTransfertDetteAtm=@CdTransfertDetteAtm" & Environment.NewLine &
                         "     ORDER BY f.NumOrdre ASC" & Environment.NewLine &
                         "END"
                        )

      ' Lists the organismes that carry one accounting code, by ascending IdOrganisme. It is the
      ' same code that the ComptaAnnee and getmax procedures filter on.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_REF_ORGANISME_Comptabilite" & Environment.NewLine &
                         "       @CodeComptabilite varchar(3)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "  SELECT *" & Environment.NewLine &
                         "  FROM dbo.REF_ORGANISME" & Environment.NewLine &
                         "  WHERE CodeComptabilite=@CodeComptabilite ORDER BY IdOrganisme ASC" & Environment.NewLine &
                         "END"
                        )

    End Sub
  End Class

End Namespace
