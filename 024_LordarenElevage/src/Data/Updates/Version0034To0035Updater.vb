' Copies the complement types and open complements whose codes start with FACL from one
' organisation code to another, then closes every complement still open under the old code.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

  Friend NotInheritable Class Version0034To0035Updater : Inherits BaseSqlServerUpdater

#Region "Constructor"

    Public Sub New()
      MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker, 34, 35)
    End Sub

#End Region

#Region "Methods"

    Protected Overrides Sub FillSqlCommands()

      '
      ' Déplacement du complément des facturations Légales chez CaraE
      '

      MyBase.EnqueueWithInfo("INSERT INTO ref.CHEP_TYPE_COMPLEMENT (IdTypeComplement, CdOrganisme, LibTypeComplement)" + Environment.NewLine +
                             "SELECT res.IdTypeComplement, 'CARAE', res.LibTypeComplement" + Environment.NewLine +
                             "FROM (SELECT * FROM ref.CHEP_TYPE_COMPLEMENT comp WHERE comp.CdOrganisme='CRAEL' and comp.IdTypeComplement like 'FACL%') res;")


      ' This copy selects only rows with a NULL DtFinValidite, so it must run before the UPDATE
      ' below fills that column. If the two were swapped, nothing would be copied.
      MyBase.EnqueueWithInfo("INSERT INTO ede.CHEP_COMPLEMENTS (Cheptel, CdOrganisme, CdTypeComplement, DtDebutValidite)" + Environment.NewLine +
                             "SELECT res.Cheptel, 'CARAE', res.CdTypeComplement, '20130701'" + Environment.NewLine +
                             "FROM (SELECT * FROM ede.CHEP_COMPLEMENTS comp WHERE comp.CdOrganisme='CRAEL' and comp.CdTypeComplement like 'FACL%' and comp.DtFinValidite Is NULL) res;")

      ' Closes all open rows of the old organisation, not only the FACL ones. The end date is the
      ' day before the copies' start date, so the two periods don't overlap.
      MyBase.EnqueueWithInfo("UPDATE ede.CHEP_COMPLEMENTS" + Environment.NewLine +
                             "SET DtFinValidite='20130630'" + Environment.NewLine +
                             "WHERE ((DtFinValidite IS NULL) and (CdOrganisme='CRAEL'));")

    End Sub

#End Region

  End Class

End Namespace
