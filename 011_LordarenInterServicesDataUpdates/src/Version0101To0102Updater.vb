Imports GallaTor.Data.SqlServer
Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Creates dbo.sp_ElementsAFacturerFindOld. The 101 and 102 given to the base constructor must
    ''' match the Case 101 entry in LoadUpdater.
    ''' </summary>
    Friend NotInheritable Class Version0101To0102Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeur"
        ''' <summary>
        ''' Takes no arguments, so LoadUpdater can create it with a bare New; the version pair is
        ''' fixed inside this class, not passed in.
        ''' </summary>
        Public Sub New()
            ' Unlike the upgrader's constructor, no 3600 and no version dictionary are passed; the
            ' base gets only the worker, the checker and the two versions.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 101, 102)
        End Sub
#End Region

        Protected Overrides Sub FillSqlCommands()


            ' CREATE PROCEDURE must be the only statement in its batch, so it is queued as a
            ' single command. It fails if the procedure already exists, so this step runs only
            ' against a database at 101.
            EnqueueWithInfo(
                "CREATE PROCEDURE dbo.sp_ElementsAFacturerFindOld" & Environment.NewLine &
                "       @AnneeActuelle char(2)," & Environment.NewLine &
                "       @TypeFacture varchar(1)," & Environment.NewLine &
                "       @CdOrganisme char(5)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"" & Environment.NewLine &
"     DECLARE @DtFinAnnee AS datetime;" & Environment.NewLine &
"" & Environment.NewLine &
"     SELECT @DtFinAnnee=DATEADD(d,-1,('01/01/20'+@AnneeActuelle));" & Environment.NewLine &
"" & Environment.NewLine &
"     SELECT p.*," & Environment.NewLine &
"            RqNb.NbFactures," & Environment.NewLine &
"            RqNb.TypeFact," & Environment.NewLine &
"            RqNb.CdAnnee" & Environment.NewLine &
"     FROM" & Environment.NewLine &
"         (SELECT IdPrestation," & Environment.NewLine &
"                 Count(IDFacture) AS NbFactures," & Environment.NewLine &
"                 Annee AS CdAnnee," & Environment.NewLine &
"                 TypeFacture AS TypeFact" & Environment.NewLine &
"          FROM dbo.V_FAC_A_FACTURER" & Environment.NewLine &
"          WHERE ((Annee<@AnneeActuelle)" & Environment.NewLine &
"             AND (CdOrganismeFact=@CdOrganisme)" & Environment.NewLine &
"             AND (TypeFacture like @TypeFacture))" & Environment.NewLine &
"          GROUP BY IdPrestation, Annee, TypeFacture" & Environment.NewLine &
"         ) AS RqNb" & Environment.NewLine &
"     RIGHT JOIN" & Environment.NewLine &
"         (SELECT *" & Environment.NewLine &
"          FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
"          WHERE (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
"            AND (DtDebValidite<=@DtFinAnnee)" & Environment.NewLine &
"         ) AS p" & Environment.NewLine &
"     ON RqNb.IdPrestation = p.IdPrestation" & Environment.NewLine &
"     WHERE NbFactures IS NOT NULL" & Environment.NewLine &
"     ORDER BY CdAnnee DESC, p.CdCategorie ASC, p.CodePrestation ASC, TypeFact ASC;" & Environment.NewLine &
"" & Environment.NewLine &
"END")


        End Sub

    End Class
End Namespace
