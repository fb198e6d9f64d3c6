Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    Friend NotInheritable Class Version0055To0056Updater
        Inherits BaseSqlServerUpdater

        ' **** CONSTRUCTEUR **** 
        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 55, 56)
        End Sub

        ' **** REMPLISSAGE DE LA FILE **** 
        Protected Overrides Sub FillSqlCommands()

            ' **** MODIFICATION VUE V_TECH_ECO_ASSOLEMENT ****
            ' *** Suppression cascade des vues avec binding sur V_TECH_ECO_ASSOLEMENT

            EnqueueDropView("ede.V_TECH_ECO_ASSOLEMENT", True)
            ' Schema-bound to belterex.CL_FE_FICELV, so the listed columns cannot be altered or
            ' dropped while this view exists; the drop above is needed because CREATE fails on an
            ' existing view.
            EnqueueWithInfo(
"CREATE VIEW ede.V_TECH_ECO_ASSOLEMENT" & Environment.NewLine &
"WITH SCHEMABINDING" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT Cheptel," & Environment.NewLine &
"  		 DATEFI," & Environment.NewLine &
"         SPSAU," & Environment.NewLine &
"         SPSCOP," & Environment.NewLine &
"         SPSFP," & Environment.NewLine &
"         SPSFPP," & Environment.NewLine &
"         SPSFPT," & Environment.NewLine &
"         SPSFPM" & Environment.NewLine &
"  FROM belterex.CL_FE_FICELV")

        End Sub

    End Class

End Namespace
