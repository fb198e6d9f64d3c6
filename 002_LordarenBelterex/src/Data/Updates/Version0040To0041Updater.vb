' Rebuilds the COMOC table and its insert procedure as the schema step from version 40 to 41.
' FillSqlCommands only queues SQL text through the inherited Enqueue methods, in the order it must
' run. The procedure is dropped first, then the table. The table is then recreated on the BELTEREX
' filegroup with seven indexes, and the procedure is created last, against the new column list.
' Dropping the table discards any rows it held, so COMOC is empty after this step. The new
' procedure inserts one row per call, turning its text dates into datetime and deriving the
' TypeCommande and IndicatifFR columns that callers do not pass.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Met à jour le schéma de la base de données pour la version 41 de l'application.
    ''' </summary>
    Friend NotInheritable Class Version0040To0041Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Crée un nouvel environnement de mise à jour du schéma de la base de données entre les
        ''' versions 40 et 41 de l'application.
        ''' </summary>
        Public Sub New()
            ' The base class receives a fresh worker from BelterexDataWorker.NewInstance, a new
            ' BelterexDataChecker and the pair of schema versions this step spans, 40 as the
            ' starting version and 41 as the target. The following updater starts from 41, the
            ' same number given here as the target.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 40, 41)
        End Sub

        ''' <summary>
        ''' Remplit la collection de commandes SQL nécessaires pour passer le schéma de la DB de la
        ''' version 40 à la version 41.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' SP
            EnqueueDropProcedure("belterex.sp_SPTBCH_VS_COMOC", True)
            ' Tables
            EnqueueDropTable("belterex.COMOC", True)

            ' Tables
            EnqueueWithInfo("CREATE TABLE [belterex].[COMOC] (" & vbNewLine &
                            "  [CpCheptel] char(2) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [FicFab] varchar(12) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [TyComm] char(1) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [SsTyCo] char(1) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [CpRep] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [NumRep] varchar(12) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [CpOrig] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [Quanti] int NOT NULL," & vbNewLine &
                            "  [TDSaisie] datetime NOT NULL," & vbNewLine &
                            "  [TDValid] datetime NULL," & vbNewLine &
                            "  [LibPdt] varchar(50) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [CdC] varchar(10) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [TDExp] datetime NULL," & vbNewLine &
                            "  [CodCoul] char(1) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [Paire] bit NOT NULL," & vbNewLine &
                            "  [NomFab] varchar(30) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [TypeCommande] char(2) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [IndicatifFR] varchar(6) COLLATE French_CI_AS NULL" & vbNewLine &
                            ")" & vbNewLine &
                            "ON [BELTEREX]")
            ' Every index of COMOC uses this same option list. DROP_EXISTING = OFF makes the
            ' CREATE fail if an index with that name already exists, which the earlier DROP TABLE
            ' rules out because dropping a table removes its indexes. ONLINE = OFF locks the table
            ' while the index is built, which costs nothing here since the table has no rows yet.
            ' Nonclustered indexes go to the INDEX filegroup, so they are stored apart from the
            ' table data on BELTEREX.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [COMOC_idx] ON [belterex].[COMOC]" & vbNewLine &
                            "  ([FicFab])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")
            ' This is the only clustered index the table may have. It stays on the BELTEREX
            ' filegroup because a clustered index holds the table rows, and putting it elsewhere
            ' would move the whole table. The key is not unique and both columns allow NULL, so
            ' duplicate keys are kept through an internal uniquifier. Nonclustered indexes created
            ' before it are rebuilt to point at this key, which costs nothing here because the
            ' table is still empty.
            EnqueueWithInfo("CREATE CLUSTERED INDEX [COMOC_idx2] ON [belterex].[COMOC]" & vbNewLine &
                            "  ([CpRep], [NumRep])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [BELTEREX]")
            ' A composite key with CpCheptel leading, so it can serve seeks on CpCheptel alone or
            ' on CpCheptel with Cheptel, but not on Cheptel alone. On this table every
            ' nonclustered index row also carries the clustered key CpRep, NumRep plus its
            ' uniquifier, and a lookup through this index uses that key to reach the table row.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [COMOC_idx3] ON [belterex].[COMOC]" & vbNewLine &
                            "  ([CpCheptel], [Cheptel])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")
            ' TyComm is a single NOT NULL character, so this index holds few distinct key values.
            ' Its rows are ordered by TyComm and then by the clustered key that each row carries.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [COMOC_idx4] ON [belterex].[COMOC]" & vbNewLine &
                            "  ([TyComm])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")
            ' SsTyCo is the second character that the procedure below appends to TyComm to fill
            ' TypeCommande. A query can filter on either single column through this index or the
            ' one above, or on the joined pair through COMOC_idx6.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [COMOC_idx5] ON [belterex].[COMOC]" & vbNewLine &
                            "  ([SsTyCo])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")
            ' Callers never pass TypeCommande: the procedure stores RTRIM(@TyComm + @SsTyCo). For
            ' TyComm 'A' and SsTyCo 'B' the value is 'AB'. For SsTyCo ' ' the trim gives 'A',
            ' which the char(2) column pads back to 'A '. Both source parameters also feed NOT
            ' NULL columns, so a NULL in either makes the insert fail rather than store a NULL
            ' here.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [COMOC_idx6] ON [belterex].[COMOC]" & vbNewLine &
                            "  ([TypeCommande])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")
            ' The procedure fills IndicatifFR only when @CpRep equals 'FR', keeping the first six
            ' characters of @NumRep, so NumRep '123456789012' gives '123456'. A shorter NumRep is
            ' padded with spaces by the char(6) variable. For any other CpRep, including NULL, the
            ' variable stays NULL and the column is stored as NULL. The procedure's date
            ' parameters are varchar(10) text converted with style 102, the yyyy.mm.dd form. A
            ' NULL date converts to NULL, which TDValid and TDExp accept but the NOT NULL TDSaisie
            ' rejects.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [COMOC_idx7] ON [belterex].[COMOC]" & vbNewLine &
                            "  ([IndicatifFR])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")

            ' SP
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_COMOC" & vbNewLine &
                            "       @CpCheptel char(2)," & vbNewLine &
                            "       @Cheptel char(8)," & vbNewLine &
                            "       @FicFab varchar(12)," & vbNewLine &
                            "       @TyComm char(1)," & vbNewLine &
                            "       @SsTyCo char(1)," & vbNewLine &
                            "       @CpRep varchar(2)," & vbNewLine &
                            "       @NumRep varchar(12)," & vbNewLine &
                            "       @CpOrig varchar(2)," & vbNewLine &
                            "       @Quanti int," & vbNewLine &
                            "       @TDSaisie varchar(10)," & vbNewLine &
                            "       @TDValid varchar(10)," & vbNewLine &
                            "       @LibPdt varchar(50)," & vbNewLine &
                            "       @CdC varchar(10)," & vbNewLine &
                            "       @TDExp varchar(10)," & vbNewLine &
                            "       @CodCoul char(1)," & vbNewLine &
                            "       @Paire bit," & vbNewLine &
                            "       @NomFab varchar(30)" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "     DECLARE @IndicatifFR char(6);" & vbNewLine &
                            "     IF (@CpRep='FR') SET @IndicatifFR=LEFT(@NumRep,6);" & vbNewLine &
                            vbNewLine &
                            "     INSERT INTO belterex.COMOC" & vbNewLine &
                            "         (CpCheptel," & vbNewLine &
                            "          Cheptel," & vbNewLine &
                            "          FicFab," & vbNewLine &
                            "          TyComm," & vbNewLine &
                            "          SsTyCo," & vbNewLine &
                            "          CpRep," & vbNewLine &
                            "          NumRep," & vbNewLine &
                            "          CpOrig," & vbNewLine &
                            "          Quanti," & vbNewLine &
                            "          TDSaisie," & vbNewLine &
                            "          TDValid," & vbNewLine &
                            "          LibPdt," & vbNewLine &
                            "          CdC," & vbNewLine &
                            "          TDExp," & vbNewLine &
                            "          CodCoul," & vbNewLine &
                            "          Paire," & vbNewLine &
                            "          NomFab," & vbNewLine &
                            "          TypeCommande," & vbNewLine &
                            "          IndicatifFR)" & vbNewLine &
                            "     VALUES" & vbNewLine &
                            "         (@CpCheptel," & vbNewLine &
                            "          @Cheptel," & vbNewLine &
                            "          @FicFab," & vbNewLine &
                            "          @TyComm," & vbNewLine &
                            "          @SsTyCo," & vbNewLine &
                            "          @CpRep," & vbNewLine &
                            "          @NumRep," & vbNewLine &
                            "          @CpOrig," & vbNewLine &
                            "          @Quanti," & vbNewLine &
                            "          CONVERT(datetime, @TDSaisie, 102)," & vbNewLine &
                            "          CONVERT(datetime, @TDValid, 102)," & vbNewLine &
                            "          @LibPdt," & vbNewLine &
                            "          @CdC," & vbNewLine &
                            "          CONVERT(datetime, @TDExp, 102)," & vbNewLine &
                            "          @CodCoul," & vbNewLine &
                            "          @Paire," & vbNewLine &
                            "          @NomFab," & vbNewLine &
                            "          RTRIM(@TyComm+@SsTyCo)," & vbNewLine &
                            "          @IndicatifFR);" & vbNewLine &
                            vbNewLine &
                            "END")

        End Sub

    End Class

End Namespace
