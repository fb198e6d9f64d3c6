' Moves the schema from version 4 to 5 by queuing a single ALTER PROCEDURE that redefines
' sp_ElementsAFacturerParComptePourAnneeOrganismeType. The base class receives versions 4 and 5
' and runs the queued statement.
Imports GallaTor.Data.SqlServer


Namespace Lordaren.InterServices.Data.Updates

    Friend NotInheritable Class Version0004To0005Updater
        Inherits BaseSqlServerUpdater

#Region "  Public subs  "
        'Mise à jour de la dba de 0004 à 0005

        ' Modification de la proc : sp_ElementsAFacturerParComptePourAnneeOrganismeType

        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker, 4, 5)
        End Sub

#End Region


#Region "  Private subs  "

        ''' <summary>
        ''' Only one statement is queued, so this step's whole change is the procedure body below.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            Dim sql As String

            ' Modification de la proc 
            sql = "ALTER PROCEDURE dbo.sp_ElementsAFacturerParComptePourAnneeOrganismeType" & Environment.NewLine & _
                  "       @Annee char(2)," & Environment.NewLine & _
                  "       @TypeFacture char(1)," & Environment.NewLine & _
                  "       @CdOrganisme char(5)" & Environment.NewLine & _
                  "AS" & Environment.NewLine & _
                  "BEGIN" & Environment.NewLine & _
                  Environment.NewLine & _
                  "     SELECT co.*," & Environment.NewLine & _
                  "            RqNb.NbFactures," & Environment.NewLine & _
                  "            @TypeFacture AS TypeFact," & Environment.NewLine & _
                  "            @Annee AS CdAnnee" & Environment.NewLine & _
                  "     FROM" & Environment.NewLine & _
                  "         (SELECT IdCompte," & Environment.NewLine & _
                  "                 Count(IDFacture) AS NbFactures" & Environment.NewLine & _
                  "          FROM dbo.V_FAC_A_FACTURER" & Environment.NewLine & _
                  "          WHERE ((Annee=@Annee)" & Environment.NewLine & _
                  "             AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine & _
                  "             AND (TypeFacture=@TypeFacture)" & Environment.NewLine & _
                  "             AND (DtFinRatt IS NULL))" & Environment.NewLine & _
                  "          GROUP BY IdCompte" & Environment.NewLine & _
                  "         ) AS RqNb" & Environment.NewLine & _
                  "     RIGHT JOIN" & Environment.NewLine & _
                  "         (SELECT *" & Environment.NewLine & _
                  "          FROM dbo.FAC_COMPTES" & Environment.NewLine & _
                  "          WHERE CdOrganisme=@CdOrganisme" & Environment.NewLine & _
                  "         ) AS co" & Environment.NewLine & _
                  "     ON RqNb.IdCompte = co.IdCompte;" & Environment.NewLine & _
                  Environment.NewLine & _
                  "END"
            Me.EnqueueWithInfo(sql)

        End Sub

#End Region

    End Class

End Namespace
