' Changes the collation of belterex.PERSID.DetenteurBDNI to French_CI_AS, which makes comparisons
' on that column case-insensitive and accent-sensitive. SQL Server refuses to alter a column that
' an index or a schema-bound view depends on. So the index PERSID_idx2 and the three schema-bound
' views built on the column are dropped first, then the column is altered, and then the index and
' views are rebuilt. The rebuild order matters: V_PERSID must exist before V_CHEPCO_PERSID, which
' selects from it.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

  ''' <summary>
  ''' Changement du collate de la colonne DetenteurBDNI de la table PERSID en French_CI_AS
  ''' </summary>
  Friend NotInheritable Class Version0110To0111Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Instancie une nouvelle instance de Version0110To0111Updater
    ''' </summary>
    Public Sub New()
      ' Passes the version step 110 to 111 along with the shared worker and checker.
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 110, 111)
    End Sub

    ''' <summary>
    ''' V_CHEPCO_PERSID is dropped before V_PERSID because a view referenced by another schema-bound
    ''' view cannot be dropped while that dependent view still exists. dbo.V_SITES reads PERSID
    ''' directly, so its drop only has to come before the ALTER.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

      ' Modif 2024-06-03
      ' Modif du Collate en French_CI_AS

      MyBase.EnqueueDropIndex("belterex.PERSID", "PERSID_idx2", True)

      '-- View: belterex.V_CHEPCO_PERSID
      MyBase.EnqueueDropView("belterex.V_CHEPCO_PERSID", True)

      '-- View: dbo.V_SITES
      MyBase.EnqueueDropView("dbo.V_SITES", True)

      '-- View: belterex.V_PERSID
      MyBase.EnqueueDropView("belterex.V_PERSID", True)

      ' ALTER COLUMN takes the full column definition, so varchar(12) and NOT NULL are both
      ' restated; leaving out NOT NULL could make the column nullable. Under the new collation, a
      ' lookup such as DetenteurBDNI = 'fr123' matches a stored 'FR123'.
      MyBase.Enqueue("ALTER TABLE belterex.PERSID ALTER COLUMN DetenteurBDNI varchar(12) COLLATE French_CI_AS NOT NULL;")

      ' The index is recreated under the same name right after the ALTER, so it is built over the
      ' column's values under the new collation before the views are rebuilt.
      MyBase.EnqueueCreateIndex("belterex.PERSID", "PERSID_idx2", "DetenteurBDNI", "PRIMARY")


      '-- View: belterex.V_PERSID
      Dim sqlCr As String = "CREATE VIEW belterex.V_PERSID" & Environment.NewLine _
        & "WITH SCHEMABINDING" & Environment.NewLine _
        & "AS" & Environment.NewLine _
        & "  SELECT belterex.PERSID.NUPERS," & Environment.NewLine _
        & "         belterex.PERSID.SICIVI," & Environment.NewLine _
        & "         belterex.PERSID.NORASO," & Environment.NewLine _
        & "         belterex.PERSID.ADRES1," & Environment.NewLine _
        & "         belterex.PERSID.ADRES2," & Environment.NewLine _
        & "         belterex.RFCOPO.COPOST," & Environment.NewLine _
        & "         belterex.RFCOPO.LIBELO AS Commune," & Environment.NewLine _
        & "         belterex.PERSID.NUTELE," & Environment.NewLine _
        & "         belterex.PERSID.DetenteurBDNI" & Environment.NewLine _
        & "  FROM belterex.PERSID" & Environment.NewLine _
        & "  INNER JOIN belterex.RFCOPO" & Environment.NewLine _
        & "  ON (belterex.PERSID.NUCOMM = belterex.RFCOPO.NUCOMM)" & Environment.NewLine _
        & "      AND (belterex.PERSID.NUDEPA = belterex.RFCOPO.NUDEPA)" & Environment.NewLine _
        & "      AND (belterex.PERSID.COPOST = belterex.RFCOPO.COPOST);"

      ' V_PERSID joins PERSID to RFCOPO on commune, department and postal code together. A person
      ' whose address has no exact match in RFCOPO is therefore missing from this view, and so
      ' also from V_CHEPCO_PERSID.
      MyBase.EnqueueWithInfo(sqlCr)


      '-- View: belterex.V_CHEPCO_PERSID
      sqlCr = "CREATE VIEW belterex.V_CHEPCO_PERSID" & Environment.NewLine _
        & "WITH SCHEMABINDING" & Environment.NewLine _
        & "AS" & Environment.NewLine _
        & "  SELECT belterex.CHEPCO.COPACH," & Environment.NewLine _
        & "         belterex.CHEPCO.NUCHEP," & Environment.NewLine _
        & "         belterex.CHEPCO.DADECO," & Environment.NewLine _
        & "         belterex.CHEPCO.DAFICO," & Environment.NewLine _
        & "         belterex.V_PERSID.NUPERS," & Environment.NewLine _
        & "         belterex.V_PERSID.SICIVI," & Environment.NewLine _
        & "         belterex.V_PERSID.NORASO," & Environment.NewLine _
        & "         belterex.V_PERSID.ADRES1," & Environment.NewLine _
        & "         belterex.V_PERSID.ADRES2," & Environment.NewLine _
        & "         belterex.V_PERSID.COPOST," & Environment.NewLine _
        & "         belterex.V_PERSID.Commune," & Environment.NewLine _
        & "         belterex.V_PERSID.DetenteurBDNI," & Environment.NewLine _
        & "         belterex.ADR.Tel1," & Environment.NewLine _
        & "         belterex.ADR.Tel2," & Environment.NewLine _
        & "         belterex.ADR.Fax" & Environment.NewLine _
        & "  FROM (belterex.CHEPCO" & Environment.NewLine _
        & "        INNER JOIN belterex.V_PERSID" & Environment.NewLine _
        & "        ON belterex.CHEPCO.NUDETE = belterex.V_PERSID.NUPERS)" & Environment.NewLine _
        & "  INNER JOIN belterex.ADR" & Environment.NewLine _
        & "  ON (belterex.CHEPCO.NUCHEP = belterex.ADR.Cheptel)" & Environment.NewLine _
        & "      AND (belterex.CHEPCO.COPACH = belterex.ADR.CpCheptel);"

      ' Schema binding requires two-part names, such as belterex.V_PERSID, for every referenced
      ' object.
      MyBase.EnqueueWithInfo(sqlCr)


      '-- View: dbo.V_SITES
      sqlCr = "CREATE VIEW dbo.V_SITES" & Environment.NewLine _
        & "WITH SCHEMABINDING" & Environment.NewLine _
        & "AS" & Environment.NewLine _
        & "  SELECT 'FR' AS CpDetenteur," & Environment.NewLine _
        & "         belterex.PERSID.DetenteurBDNI AS NumDetenteur," & Environment.NewLine _
        & "         belterex.PERSID.NUPERS AS ID_Detenteur," & Environment.NewLine _
        & "         belterex.CHEPCO.DADECO AS DtDebutConduite," & Environment.NewLine _
        & "         belterex.CHEPCO.DAFICO AS DtFinConduite," & Environment.NewLine _
        & "         belterex.CHEPID.COPACH AS CpCheptel," & Environment.NewLine _
        & "         belterex.CHEPID.NUCHEP AS NumCheptel," & Environment.NewLine _
        & "         belterex.CHEPID.ADRES1 AS Adresse1," & Environment.NewLine _
        & "         belterex.CHEPID.ADRES2 AS Adresse2," & Environment.NewLine _
        & "         belterex.RFCOPO.COPOST AS CodePostal," & Environment.NewLine _
        & "         belterex.RFCOPO.LIBELO AS Commune" & Environment.NewLine _
        & "FROM belterex.RFCOPO" & Environment.NewLine _
        & "INNER JOIN ((belterex.CHEPID" & Environment.NewLine _
        & "             INNER JOIN belterex.CHEPCO" & Environment.NewLine _
        & "             ON belterex.CHEPID.NUCHEP = belterex.CHEPCO.NUCHEP" & Environment.NewLine _
        & "            ) INNER JOIN belterex.PERSID" & Environment.NewLine _
        & "            ON belterex.CHEPCO.NUDETE = belterex.PERSID.NUPERS)" & Environment.NewLine _
        & "ON (belterex.RFCOPO.COPOST = belterex.CHEPID.COPOST)" & Environment.NewLine _
        & "    AND (belterex.RFCOPO.NUCOMM = belterex.CHEPID.NUCOMM)" & Environment.NewLine _
        & "    AND (belterex.RFCOPO.NUDEPA = belterex.CHEPID.NUDEPA);"

      ' V_SITES is created last because it reads only base tables. CpDetenteur is the constant
      ' 'FR' on every row, and a cheptel gives one row for each matching CHEPCO record, each
      ' paired with that holder's DetenteurBDNI.
      MyBase.EnqueueWithInfo(sqlCr)

      ' Fin modif 2024-06-03

    End Sub

  End Class

End Namespace
