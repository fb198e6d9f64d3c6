' Registers one database upgrade step for the InterServices data, built on the base SQL Server
' updater. The constructor gives the base class a data worker, a checker and the pair 85, 86, and
' FillSqlCommands supplies the SQL that the step queues. Only one statement is queued, and it
' creates a stored procedure without running it.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates


    Friend NotInheritable Class Version0085To0086Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' A new worker and checker are created for each updater instance, and the two integers
            ' go to the base class unchanged.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       85, 86)

        End Sub

        ''' <summary>
        ''' Override through which the base class collects its SQL; EnqueueWithInfo adds the whole
        ''' procedure text as a single command.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' The procedure first clears IdentifiantTechnique on every tariff row, so rows with no
            ' matching product stay NULL after a refresh. It rebuilds the product code by trimming
            ' the category, padding it with underscores, keeping five characters and appending the
            ' reference: category 'AB' and reference 'X12' give 'AB___X12'. Only rows whose
            ' organisme has the given accounting code, and whose validity ends on or after the
            ' start date or has no end, are updated.
            EnqueueWithInfo(
               "CREATE PROCEDURE dbo.sp_Refresh_TARIF_IdentifiantTechnique" & Environment.NewLine &
               "AS" & Environment.NewLine &
               "BEGIN" & Environment.NewLine & Environment.NewLine &
               "    /* Desactivation du comptage */" & Environment.NewLine &
               "    SET NOCOUNT ON;" & Environment.NewLine & Environment.NewLine &
               "	/* Effacement du champ sur tout la table */" & Environment.NewLine &
               "	UPDATE dbo.FAC_TARIF_ARTICLE SET IdentifiantTechnique=NULL;" & Environment.NewLine & Environment.NewLine &
               "	/* Initialisation des paramètres */" & Environment.NewLine &
               "    DECLARE @Compta char(3);" & Environment.NewLine &
               "    SET @Compta='CAR';" & Environment.NewLine &
               "    DECLARE @DtDebOctave datetime;" & Environment.NewLine &
               "    SET @DtDebOctave='01/01/2014';" & Environment.NewLine & Environment.NewLine &
               "	/* Execution de la requête de mise à jour */" & Environment.NewLine &
               "	UPDATE dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
               "    SET IdentifiantTechnique=rq.PrdIdentifiantTechnique" & Environment.NewLine &
               "    FROM dbo.FAC_TARIF_ARTICLE ta" & Environment.NewLine &
               "    INNER JOIN (SELECT tar.IdTarifArticle," & Environment.NewLine &
               "                       tar.CodeProduit," & Environment.NewLine &
               "                       prd.PrdIdentifiantTechnique" & Environment.NewLine &
               "	            FROM (SELECT t.IdTarifArticle," & Environment.NewLine &
               "	                         o.CodeComptabilite," & Environment.NewLine &
               "                             t.DtDebValidite," & Environment.NewLine &
               "                             t.DtFinValidite," & Environment.NewLine &
               "                		     (LEFT((RTRIM(t.CdCategorie)+'_____'), 5) + t.CdReference) AS CodeProduit" & Environment.NewLine &
               "          			  FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
               "          			  INNER JOIN dbo.REF_ORGANISME o ON (t.CdOrganisme=o.IdOrganisme)) AS tar" & Environment.NewLine &
               "          		INNER JOIN octave.PRODUCT prd ON (tar.CodeProduit=prd.PrdCodeProduit)" & Environment.NewLine &
               "         		WHERE tar.CodeComptabilite=@Compta AND ((tar.DtFinValidite>=@DtDebOctave) OR (tar.DtFinValidite IS NULL))" & Environment.NewLine &
               "         	   ) AS rq" & Environment.NewLine &
               "	ON (ta.IdTarifArticle=rq.IdTarifArticle);" & Environment.NewLine & Environment.NewLine &
               "     /* Activation du comptage */" & Environment.NewLine &
               "     SET NOCOUNT OFF;" & Environment.NewLine & Environment.NewLine &
               "END")

        End Sub

    End Class


End Namespace
