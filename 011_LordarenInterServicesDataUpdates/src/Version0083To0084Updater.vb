Imports Lordaren.InterServices.Data.Updates
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports Microsoft.Data.SqlClient

Namespace Lordaren.InterServices.Data.Updates

  ''' <summary>
  ''' Updates database data version 83 to 84
  ''' </summary>
  Friend NotInheritable Class Version0083To0084Updater

    Inherits BaseSqlServerUpdater

    Public Sub New()
      ' Moves the database from data version 83 to 84.
      MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 83, 84)
    End Sub

    Protected Overrides Sub FillSqlCommands()

      ' Enqueued before the procedure rewrite and the fill statements because both refer to
      ' TypeSecteurTVA. A column added this way lands last in the table, at rank 7.
      EnqueueCreateColumn("dbo", "FAC_SECTEUR_TVA", "TypeSecteurTVA", "varchar(4)", False)

      'Bug: la targordure était en erreur
      'Dans l'entité FacSecteurTva, remise d'un peu d'ordre dans les rangs des indices
      'Le "nouvelle" ordre est
      '  0=IdSecteurTva
      '  1=IdComptabilite
      '  2=CodeTva
      '  3=TauxTva
      '  4=Libelle
      '  5=DtDebValidite
      '  6=DtFinValidite
      '  7=TypeSecteurTVA
      'Comme la targeordure obéit à l'ordre dans lequel les colonnes apparaissent dans la table,
      'il faut re-créater le SP en respectant cette targordure
      'et notament pour ces deux SP qui demanderaient à être désormais refondus
      'afin de respecter nos propres normes
      'ActionAutoIncrement
      'ActionInsertOrUpdateOrDelete
      EnqueueWithInfo(
        "ALTER PROCEDURE dbo.Action_FAC_SECTEUR_TVA
       @MODE char(1),
       @IdSecteurTVA int OUTPUT,
       @CdComptabilite varchar(3),
       @CodeTVA varchar(4),
       @TauxTVA decimal(4,3),
       @Libelle varchar(50),
       @DtDebValidite datetime,
       @DtFinValidite datetime,
       @TypeSecteurTVA varchar(4)
AS
BEGIN
     IF (@MODE='I')
            BEGIN
            INSERT INTO dbo.FAC_SECTEUR_TVA
                   (CdComptabilite,
                    CodeTVA,
                    TauxTVA,
                    Libelle,
                    DtDebValidite,
                    DtFinValidite,
                    TypeSecteurTVA)
            VALUES
                   (@CdComptabilite,
                    @CodeTVA,
                    @TauxTVA,
                    @Libelle,
                    @DtDebValidite,
                    @DtFinValidite,
                    @TypeSecteurTVA);
            SET @IdSecteurTVA = SCOPE_IDENTITY();
            END

     IF (@MODE='U')
            UPDATE dbo.FAC_SECTEUR_TVA
            SET CdComptabilite=@CdComptabilite,
                CodeTVA=@CodeTVA,
                TauxTVA=@TauxTVA,
                Libelle=@Libelle,
                DtDebValidite=@DtDebValidite,
                DtFinValidite=@DtFinValidite,
                TypeSecteurTVA=@TypeSecteurTVA
            WHERE IdSecteurTVA=@IdSecteurTVA;

     IF (@MODE='D')
            DELETE FROM dbo.FAC_SECTEUR_TVA
            WHERE IdSecteurTVA = @IdSecteurTVA;

END")
      'Pour mémoire:
      'Dans les tables "normales" de ce projet
      'la colonne IdSecteuTva (=Id de la table) vient à la targordure 0
      'alors que dans les tables "étendues" ou encore les "vues"
      'la colonne IdSecteuTva (=Id de la table) vient à la targordure n

      'Alimenter
      Enqueue("UPDATE dbo.FAC_SECTEUR_TVA SET TypeSecteurTVA='HC' WHERE TauxTVA=0 AND CdComptabilite IN ('CAB','CRA','CAR');")
      ' Only accounting codes CAB, CRA and CAR are filled; other rows keep whatever the new column
      ' holds. A zero rate gives 'HC' and a positive rate gives 'C'.
      Enqueue("UPDATE dbo.FAC_SECTEUR_TVA SET TypeSecteurTVA='C' WHERE TauxTVA>0 AND CdComptabilite IN ('CAB','CRA','CAR');")


      'Bug: possibilité de facturation dateValeurCotisation en année précédente en intra-exercice

      Dim query As String = "SELECT fa.IdFacture, co.IdComplCotisation, tyco.CdCampagne," & Environment.NewLine & _
          "SUBSTRING(CONVERT(varchar(4),YEAR(fa.DtValeur)),3,2) AS AnDtValFact," & Environment.NewLine & _
          "SUBSTRING(CONVERT(varchar(4),YEAR(co.DtValeur)),3,2) AS AnDtValCot" & Environment.NewLine & _
          "FROM dbo.FAC_FACTURE fa LEFT JOIN (dbo.FAC_COMPL_COTISATION co" & Environment.NewLine & _
          "LEFT JOIN dbo.FAC_TYPE_COTISATION tyco ON co.CdTypeCotisation = tyco.IdTypeCotisation) ON fa.CdComplCotisation = co.IdComplCotisation" & Environment.NewLine & _
          "WHERE SUBSTRING(CONVERT(varchar(4),YEAR(fa.DtValeur)),3,2) <> tyco.CdCampagne;"
      ' This query runs now, while the commands are being built, not later from the queue. The
      ' WHERE clause on tyco drops invoices with no contribution or campaign, since a NULL
      ' comparison is never true. Example: an invoice value date in 2023 gives "23"; with
      ' CdCampagne "24" it is selected.
      Dim table As DataTable = DatabaseWorker.GetDataTable(Nothing, CommandType.Text, query)
      ' For each selected row, the invoice and its contribution both get 31 December of 20 +
      ' CdCampagne. Example: CdCampagne "24" gives 31/12/2024.
      For Each row As DataRow In table.Rows

        'UPDATE FAC_FACTURE
        Enqueue("UPDATE dbo.FAC_FACTURE SET DtValeur='31/12/20{0}' WHERE IdFacture={1};".ToFormatInvariant(row.Item("CdCampagne").ToString, row.Item("IdFacture").ToString))

        'UPDATE FAC_COMPL_COTISATION
        Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET DtValeur='31/12/20{0}' WHERE IdComplCotisation={1};".ToFormatInvariant(row.Item("CdCampagne").ToString, row.Item("IdComplCotisation").ToString))

      Next
    End Sub

  End Class

End Namespace
