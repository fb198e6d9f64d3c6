' Moves the ede schema from version 66 to 67 by redefining ede.sp_getcol_MANELV_Exposant_Event.
' The procedure keeps its single @CdEvenement parameter. It returns one row per holder found among
' that event's bovins.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    Friend NotInheritable Class Version0066To0067Updater

        Inherits BaseSqlServerUpdater


        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 66, 67)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' GROUP BY over all seven selected columns acts like DISTINCT. If two bovins share a
            ' NumChepDet but have different spelling in any of the name or address fields, they
            ' still produce two rows. Results are sorted on NumChepDet only, so rows with equal
            ' numbers come back in no set order among themselves.
            EnqueueWithInfo("ALTER PROCEDURE ede.sp_getcol_MANELV_Exposant_Event" & Environment.NewLine &
                            "       @CdEvenement int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  SELECT bov.NomChepDet, bov.Adr1ChepDet, bov.Adr2ChepDet, bov.CPostChepDet, bov.VilleChepDet, bov.CpChepDet, bov.NumChepDet" & Environment.NewLine &
                            "  FROM ede.MANELV_BOVINS bov" & Environment.NewLine &
                            "  WHERE bov.CdEvenement = @CdEvenement" & Environment.NewLine &
                            "  GROUP BY bov.NomChepDet, bov.Adr1ChepDet,bov.Adr2ChepDet, bov.CPostChepDet, bov.VilleChepDet, bov.CpChepDet, bov.NumChepDet" & Environment.NewLine &
                            "  ORDER BY bov.NumChepDet;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

        End Sub

    End Class

End Namespace
