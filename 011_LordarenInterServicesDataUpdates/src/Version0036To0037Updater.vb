' Moves the InterServices database schema from version 36 to version 37 by adding a required
' ModeTri column to dbo.FAC_BORDEREAU and carrying it through the objects that read or write that
' table. The constructor hands the base updater a data worker, a checker and the version pair 36
' and 37. FillSqlCommands then queues the SQL statements in the order written. That order matters:
' the column is created, filled and tightened before the reference rows, the stored procedure and
' the view that use it.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Sealed, assembly-internal updater; all its work lives in the base-class constructor
    ''' arguments and the FillSqlCommands override.
    ''' </summary>
    Friend NotInheritable Class Version0036To0037Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so every instance targets the same source and target versions.
        ''' </summary>
        Public Sub New()
            ' Passes a fresh worker from InterServicesDataWorker.NewInstance, a new
            ' InterServicesDataChecker, and the versions 36 (from) and 37 (to) to the base
            ' constructor.
            MyBase.New(InterServicesDataWorker.NewInstance(), _
                       New InterServicesDataChecker(), _
                       36, _
                       37)
        End Sub

        ''' <summary>
        ''' Queues the statements of this step. Each later statement depends on the earlier ones
        ''' having changed the schema, so reordering them would make SQL Server reject the batch.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The column is added as nullable first. Adding a NOT NULL column with no default to a
            ' table that already holds rows would fail.
            Enqueue("ALTER TABLE dbo.FAC_BORDEREAU ADD ModeTri char(1) NULL;")
            ' Has no WHERE clause, so every existing row gets 'N'. That value is one of the ValRef
            ' codes inserted under BOMOTR below.
            Enqueue("UPDATE dbo.FAC_BORDEREAU SET ModeTri='N';")
            ' This succeeds only because the previous UPDATE left no NULLs. From here on, every
            ' insert must supply ModeTri, which is why the procedure below gains a @ModeTri
            ' parameter.
            Enqueue("ALTER TABLE dbo.FAC_BORDEREAU ALTER COLUMN ModeTri char(1) NOT NULL;")

            ' Adds three rows that share CodeRef 'BOMOTR' and differ by ValRef N, C and V. The
            ' doubled apostrophe in 'Numéro d''ordre' escapes a single quote inside the SQL string
            ' literal.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('BOMOTR','N','Numéro d''ordre');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('BOMOTR','C','Numéro de cheptel');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('BOMOTR','V','Date de validation');")

            ' Redefines the existing procedure with @ModeTri added as the last parameter, with no
            ' default. Calls that omit it now fail, and positional callers must append it. @MODE
            ' 'I' inserts and returns the new key through @IdBordereau via SCOPE_IDENTITY. 'U'
            ' overwrites every column, ModeTri included, of the row keyed by @IdBordereau. 'D'
            ' deletes that row. Any other @MODE value changes nothing. Environment.NewLine keeps
            ' the stored procedure text on separate lines.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BORDEREAU" & System.Environment.NewLine &
                            "       @MODE char(1)," & System.Environment.NewLine &
                            "       @IdBordereau int OUTPUT," & System.Environment.NewLine &
                            "       @AnneeCompta char(2)," & System.Environment.NewLine &
                            "       @TypeBordereau char(1)," & System.Environment.NewLine &
                            "       @NumOrdre smallint," & System.Environment.NewLine &
                            "       @DtEmission datetime," & System.Environment.NewLine &
                            "       @DtValidation datetime," & System.Environment.NewLine &
                            "       @CdOrganisme char(5)," & System.Environment.NewLine &
                            "       @CdTypeCotisation int," & System.Environment.NewLine &
                            "       @CdBordereauATM int," & System.Environment.NewLine &
                            "       @ModeTri char(1)" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            "BEGIN" & System.Environment.NewLine &
                            "     IF (@MODE='I')" & System.Environment.NewLine &
                            "            BEGIN" & System.Environment.NewLine &
                            "            INSERT INTO dbo.FAC_BORDEREAU" & System.Environment.NewLine &
                            "                   (AnneeCompta," & System.Environment.NewLine &
                            "                    NumOrdre," & System.Environment.NewLine &
                            "                    TypeBordereau," & System.Environment.NewLine &
                            "                    DtEmission," & System.Environment.NewLine &
                            "                    DtValidation," & System.Environment.NewLine &
                            "                    CdOrganisme," & System.Environment.NewLine &
                            "                    CdTypeCotisation," & System.Environment.NewLine &
                            "                    CdBordereauATM," & System.Environment.NewLine &
                            "                    ModeTri)" & System.Environment.NewLine &
                            "            VALUES" & System.Environment.NewLine &
                            "                   (@AnneeCompta," & System.Environment.NewLine &
                            "                    @NumOrdre," & System.Environment.NewLine &
                            "                    @TypeBordereau," & System.Environment.NewLine &
                            "                    @DtEmission," & System.Environment.NewLine &
                            "                    @DtValidation," & System.Environment.NewLine &
                            "                    @CdOrganisme," & System.Environment.NewLine &
                            "                    @CdTypeCotisation," & System.Environment.NewLine &
                            "                    @CdBordereauATM," & System.Environment.NewLine &
                            "                    @ModeTri);" & System.Environment.NewLine &
                            "            SET @IdBordereau = SCOPE_IDENTITY();" & System.Environment.NewLine &
                            "            END" & System.Environment.NewLine & System.Environment.NewLine &
                            "     IF (@MODE='U')" & System.Environment.NewLine &
                            "            UPDATE dbo.FAC_BORDEREAU" & System.Environment.NewLine &
                            "            SET AnneeCompta=@AnneeCompta," & System.Environment.NewLine &
                            "                NumOrdre=@NumOrdre," & System.Environment.NewLine &
                            "                TypeBordereau=@TypeBordereau," & System.Environment.NewLine &
                            "                DtEmission=@DtEmission," & System.Environment.NewLine &
                            "                DtValidation=@DtValidation," & System.Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
                            "                CdTypeCotisation=@CdTypeCotisation," & System.Environment.NewLine &
                            "                CdBordereauATM=@CdBordereauATM," & System.Environment.NewLine &
                            "                ModeTri=@ModeTri" & System.Environment.NewLine &
                            "            WHERE IdBordereau=@IdBordereau;" & System.Environment.NewLine & System.Environment.NewLine &
                            "     IF (@MODE='D')" & System.Environment.NewLine &
                            "            DELETE FROM dbo.FAC_BORDEREAU" & System.Environment.NewLine &
                            "            WHERE IdBordereau = @IdBordereau;" & System.Environment.NewLine & System.Environment.NewLine &
                            "END")

            ' Redefines the schema-bound view to expose b.ModeTri. SCHEMABINDING requires the
            ' two-part dbo. names and blocks changes to referenced columns while the view depends
            ' on them. ModeTri also has to appear in GROUP BY, because every selected column
            ' except the Sum and Count aggregates is grouped. For example, a bordereau with
            ' payments of 100, 50 and 25 yields one row with MontantTotal 175 and NbPaiements 3.
            ' The INNER JOINs exclude any bordereau that has no payment, no matching type, or no
            ' FATYPA reference row for its TypeBordereau.
            EnqueueWithInfo("ALTER VIEW dbo.V_FAC_BORDEREAU" & System.Environment.NewLine &
                            "WITH SCHEMABINDING" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            "  SELECT b.IdBordereau," & System.Environment.NewLine &
                            "         b.AnneeCompta," & System.Environment.NewLine &
                            "         b.NumOrdre," & System.Environment.NewLine &
                            "         b.CdOrganisme," & System.Environment.NewLine &
                            "         b.TypeBordereau," & System.Environment.NewLine &
                            "         RefFATYPA.LibRef AS LibTypeBordereau," & System.Environment.NewLine &
                            "         b.DtEmission," & System.Environment.NewLine &
                            "         b.DtValidation," & System.Environment.NewLine &
                            "         ty.IdTypeCotisation," & System.Environment.NewLine &
                            "         ty.Libelle," & System.Environment.NewLine &
                            "         ty.CdCampagne," & System.Environment.NewLine &
                            "         b.CdBordereauATM," & System.Environment.NewLine &
                            "         b.ModeTri," & System.Environment.NewLine &
                            "         Sum(pa.MontantPaye) AS MontantTotal," & System.Environment.NewLine &
                            "         Count(pa.IDPaiement) AS NbPaiements" & System.Environment.NewLine &
                            "FROM ((dbo.FAC_BORDEREAU b" & System.Environment.NewLine &
                            "INNER JOIN dbo.FAC_TYPE_COTISATION ty ON b.CdTypeCotisation = ty.IdTypeCotisation)" & System.Environment.NewLine &
                            "INNER JOIN dbo.FAC_PAIEMENT pa ON b.IdBordereau = pa.CdBordereau)" & System.Environment.NewLine &
                            "INNER JOIN (SELECT ValRef, LibRef FROM dbo.REF_DIVERS WHERE CodeRef='FATYPA') AS RefFATYPA ON b.TypeBordereau = RefFATYPA.ValRef" & System.Environment.NewLine &
                            "GROUP BY b.IdBordereau," & System.Environment.NewLine &
                            "         b.AnneeCompta," & System.Environment.NewLine &
                            "         b.NumOrdre," & System.Environment.NewLine &
                            "         b.CdOrganisme," & System.Environment.NewLine &
                            "         b.TypeBordereau," & System.Environment.NewLine &
                            "         RefFATYPA.LibRef," & System.Environment.NewLine &
                            "         b.DtEmission," & System.Environment.NewLine &
                            "         b.DtValidation," & System.Environment.NewLine &
                            "         ty.IdTypeCotisation," & System.Environment.NewLine &
                            "         ty.Libelle," & System.Environment.NewLine &
                            "         ty.CdCampagne," & System.Environment.NewLine &
                            "         b.CdBordereauATM," & System.Environment.NewLine &
                            "         b.ModeTri;")
        End Sub

    End Class

End Namespace
