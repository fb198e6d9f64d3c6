' Discards and recreates belterex.PRECIRC with its insert procedure, so any rows stored in the
' table before this step are lost. FillSqlCommands queues the two drops first, procedure before
' table. It then queues the CREATE TABLE and both indexes, and finally the new procedure, whose
' INSERT needs the table to exist. Dates reach the procedure as text and are parsed during the
' insert. The constructor passes the 97 to 98 version pair to the base updater.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Schema step that rebuilds the movement pre-control table belterex.PRECIRC, its two indexes
    ''' and its insert procedure from scratch.
    ''' </summary>
    Friend NotInheritable Class Version0097To0098Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"

        ''' <summary>
        ''' Builds its worker and checker the same way as the other steps, with no outside input.
        ''' </summary>
        Public Sub New()

            ' 97 and 98 continue the chain from the 96-to-97 view step.
            MyBase.New(BelterexDataWorker.NewInstance(), _
                       New BelterexDataChecker(), _
                       97, _
                       98)

        End Sub

#End Region

#Region "Overrides"

        ''' <summary>
        ''' The procedure drop comes before the table drop. CREATE PROCEDURE comes last, after the
        ''' table and both indexes, because its INSERT names every PRECIRC column.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            MyBase.EnqueueDropProcedure("belterex.sp_SPTBCH_VS_PRECIRC", True)
            ' Dropping the table also removes PRECIRC_pk, PRECIRC_idx, PRECIRC_idx2 and every
            ' stored row, which is why both indexes are created again below.
            MyBase.EnqueueDropTable("belterex.PRECIRC", True)

            ' IdentPREMV is the clustered primary key. With IGNORE_DUP_KEY OFF, inserting a second
            ' row with the same value raises an error instead of skipping the row. Only IdentCOR,
            ' TDFinPre and NatEchec accept NULL, so the dates TDEvt and TDPre and all NB counts
            ' must be supplied. Text columns use French_CI_AS, so comparisons ignore case but not
            ' accents. The char columns are fixed width, so shorter values are padded with spaces.
            MyBase.EnqueueWithInfo("CREATE TABLE belterex.PRECIRC (" & Environment.NewLine & _
                                       "  IdentPREMV varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                                       "  Identifiant varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                                       "  IdentCOR varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                                       "  NaturePre char(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                                       "  CpCheptel char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                                       "  Cheptel char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                                       "  Typexp char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                                       "  TDEvt datetime NOT NULL," & Environment.NewLine & _
                                       "  NBOVIN int NOT NULL," & Environment.NewLine & _
                                       "  NBCAPR int NOT NULL," & Environment.NewLine & _
                                       "  NBMORT int NOT NULL," & Environment.NewLine & _
                                       "  NBODER int NOT NULL," & Environment.NewLine & _
                                       "  NBONDE int NOT NULL," & Environment.NewLine & _
                                       "  NBCDER int NOT NULL," & Environment.NewLine & _
                                       "  NBCNDE int NOT NULL," & Environment.NewLine & _
                                       "  CpCheptelDP char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                                       "  CheptelDP char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                                       "  TypexpDP char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                                       "  TDPre datetime NOT NULL," & Environment.NewLine & _
                                       "  TemoinPre tinyint NOT NULL," & Environment.NewLine & _
                                       "  TDFinPre datetime NULL," & Environment.NewLine & _
                                       "  NatEchec varchar(6) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                                       "  Departement char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                                       "  CONSTRAINT PRECIRC_pk PRIMARY KEY CLUSTERED (IdentPREMV)" & Environment.NewLine & _
                                       "    WITH (" & Environment.NewLine & _
                                       "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine & _
                                       "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine & _
                                       ")" & Environment.NewLine & _
                                       "ON [PRIMARY]")

            ' Composite index ordered CpCheptel then Cheptel. It helps lookups by CpCheptel alone
            ' or by both columns, but not by Cheptel alone.
            MyBase.EnqueueCreateIndex("belterex.PRECIRC", _
                                           "PRECIRC_idx", _
                                           "CpCheptel, Cheptel", _
                                           "INDEX")

            ' Single-column index on TDEvt, usable for range searches and sorts on that column.
            MyBase.EnqueueCreateIndex("belterex.PRECIRC", _
                                   "PRECIRC_idx2", _
                                   "TDEvt", _
                                   "INDEX")

            ' Takes the three dates as varchar(30) and converts them with CONVERT style 102, the
            ' ANSI 'yyyy.mm.dd' form. Text that cannot be read as a date makes the INSERT fail. A
            ' NULL @TDFinPre converts to NULL and is accepted because TDFinPre is nullable, but
            ' NULL @TDEvt or @TDPre breaks the NOT NULL rule. Every other parameter has its
            ' column's exact type, so no text conversion happens for them. Departement must be
            ' passed explicitly, unlike in the CL_LAITERIE procedure, where it is cut from @UL.
            MyBase.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_PRECIRC" & Environment.NewLine & _
                                "      @IdentPREMV varchar(20)," & Environment.NewLine & _
                                "      @Identifiant varchar(20)," & Environment.NewLine & _
                                "      @IdentCOR varchar(20)," & Environment.NewLine & _
                                "      @NaturePre char(5)," & Environment.NewLine & _
                                "      @CpCheptel char(2)," & Environment.NewLine & _
                                "      @Cheptel char(8)," & Environment.NewLine & _
                                "      @Typexp char(2)," & Environment.NewLine & _
                                "      @TDEvt varchar(30)," & Environment.NewLine & _
                                "      @NBOVIN int," & Environment.NewLine & _
                                "      @NBCAPR int," & Environment.NewLine & _
                                "      @NBMORT int," & Environment.NewLine & _
                                "      @NBODER int," & Environment.NewLine & _
                                "      @NBONDE int," & Environment.NewLine & _
                                "      @NBCDER int," & Environment.NewLine & _
                                "      @NBCNDE int," & Environment.NewLine & _
                                "      @CpCheptelDP char(2)," & Environment.NewLine & _
                                "      @CheptelDP char(8)," & Environment.NewLine & _
                                "      @TypexpDP char(2)," & Environment.NewLine & _
                                "      @TDPre varchar(30)," & Environment.NewLine & _
                                "      @TemoinPre tinyint," & Environment.NewLine & _
                                "      @TDFinPre varchar(30)," & Environment.NewLine & _
                                "      @NatEchec varchar(6)," & Environment.NewLine & _
                                "      @Departement char(2)" & Environment.NewLine & _
                                "AS" & Environment.NewLine & _
                                "BEGIN" & Environment.NewLine & _
                                Environment.NewLine & _
                                "    INSERT INTO belterex.PRECIRC" & Environment.NewLine & _
                                "        (IdentPREMV," & Environment.NewLine & _
                                "         Identifiant," & Environment.NewLine & _
                                "         IdentCOR," & Environment.NewLine & _
                                "         NaturePre," & Environment.NewLine & _
                                "         CpCheptel," & Environment.NewLine & _
                                "         Cheptel," & Environment.NewLine & _
                                "         Typexp," & Environment.NewLine & _
                                "         TDEvt," & Environment.NewLine & _
                                "         NBOVIN," & Environment.NewLine & _
                                "         NBCAPR," & Environment.NewLine & _
                                "         NBMORT," & Environment.NewLine & _
                                "         NBODER," & Environment.NewLine & _
                                "         NBONDE," & Environment.NewLine & _
                                "         NBCDER," & Environment.NewLine & _
                                "         NBCNDE," & Environment.NewLine & _
                                "         CpCheptelDP," & Environment.NewLine & _
                                "         CheptelDP," & Environment.NewLine & _
                                "         TypexpDP," & Environment.NewLine & _
                                "         TDPre," & Environment.NewLine & _
                                "         TemoinPre," & Environment.NewLine & _
                                "         TDFinPre," & Environment.NewLine & _
                                "         NatEchec," & Environment.NewLine & _
                                "         Departement)" & Environment.NewLine & _
                                "     VALUES" & Environment.NewLine & _
                                "        (@IdentPREMV," & Environment.NewLine & _
                                "         @Identifiant," & Environment.NewLine & _
                                "         @IdentCOR," & Environment.NewLine & _
                                "         @NaturePre," & Environment.NewLine & _
                                "         @CpCheptel," & Environment.NewLine & _
                                "         @Cheptel," & Environment.NewLine & _
                                "         @Typexp," & Environment.NewLine & _
                                "         CONVERT(datetime, @TDEvt, 102)," & Environment.NewLine & _
                                "         @NBOVIN," & Environment.NewLine & _
                                "         @NBCAPR," & Environment.NewLine & _
                                "         @NBMORT," & Environment.NewLine & _
                                "         @NBODER," & Environment.NewLine & _
                                "         @NBONDE," & Environment.NewLine & _
                                "         @NBCDER," & Environment.NewLine & _
                                "         @NBCNDE," & Environment.NewLine & _
                                "         @CpCheptelDP," & Environment.NewLine & _
                                "         @CheptelDP," & Environment.NewLine & _
                                "         @TypexpDP," & Environment.NewLine & _
                                "         CONVERT(datetime, @TDPre, 102)," & Environment.NewLine & _
                                "         @TemoinPre," & Environment.NewLine & _
                                "         CONVERT(datetime, @TDFinPre, 102)," & Environment.NewLine & _
                                "         @NatEchec," & Environment.NewLine & _
                                "         @Departement);" & Environment.NewLine & _
                                   Environment.NewLine & _
                                "END")

        End Sub

#End Region

    End Class

End Namespace
