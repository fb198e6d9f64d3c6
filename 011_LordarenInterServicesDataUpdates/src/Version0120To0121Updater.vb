Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Updates the InterServicesData database from 1.2.0 to 1.2.1
    ''' </summary>
    Friend NotInheritable Class Version0120To0121Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' The numbers 120 and 121 match 1.2.0 and 1.2.1 in the summary. The next step starts at
        ''' 121, so renumbering here must be matched in the neighbouring updaters.
        ''' </summary>
        Public Sub New()
            ' Visual Basic requires this base call to be the constructor's first statement. The
            ' base receives the worker and checker created here along with the from and to
            ' numbers. The statements themselves reach it separately, through the FillSqlCommands
            ' override, so changing what this step runs does not involve this call.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker,
                       120,
                       121)
        End Sub

        ''' <summary>
        ''' The two columns are queued ahead of the procedure text for a reason. The INSERT below
        ''' names FADSCD and PAENLI, and SQL Server resolves the column names of an existing table
        ''' when ALTER PROCEDURE runs. If the order is reversed, the alter fails with an invalid
        ''' column name.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Both flag columns are varchar(1), the same size as @FADSCD and @PAENLI in the
            ' procedure. Widening one means widening the other, because a varchar argument longer
            ' than its parameter is cut to the declared size without an error.
            Me.EnqueueCreateColumn("muse", "MS_TIE", "FADSCD", "varchar(1)", False)
            ' Rows already in MS_TIE get these columns too. The procedure fills them only for rows
            ' it inserts from now on.
            Me.EnqueueCreateColumn("muse", "MS_TIE", "PAENLI", "varchar(1)", False)

            ' ALTER rather than CREATE requires the procedure to exist already, and it keeps the
            ' permissions granted on it.
            Me.EnqueueWithInfo("ALTER PROCEDURE muse.sp_Sync_MS_TIE" & Environment.NewLine &
                                "    @CdComptabilite varchar(3)," & Environment.NewLine &
                                "    @COETAB varchar(5)," & Environment.NewLine &
                                "    @NATIER varchar(1)," & Environment.NewLine &
                                "    @COTIER varchar(15)," & Environment.NewLine &
                                "    @TYTIE1 varchar(1)," & Environment.NewLine &
                                "    @TIREGR varchar(15)," & Environment.NewLine &
                                "    @RASOCI varchar(30)," & Environment.NewLine &
                                "    @MODIRE varchar(30)," & Environment.NewLine &
                                "    @EXRETE varchar(1)," & Environment.NewLine &
                                "    @ADTIE1 varchar(35)," & Environment.NewLine &
                                "    @ADTIE2 varchar(35)," & Environment.NewLine &
                                "    @ADTIE3 varchar(35)," & Environment.NewLine &
                                "    @ADTIE4 varchar(35)," & Environment.NewLine &
                                "    @ADTIE5 varchar(35)," & Environment.NewLine &
                                "    @COPOST varchar(5)," & Environment.NewLine &
                                "    @VITIER varchar(25)," & Environment.NewLine &
                                "    @PATIER varchar(20)," & Environment.NewLine &
                                "    @TELEPH varchar(20)," & Environment.NewLine &
                                "    @TELECO varchar(20)," & Environment.NewLine &
                                "    @TELEXT varchar(15)," & Environment.NewLine &
                                "    @NUSIRN varchar(9)," & Environment.NewLine &
                                "    @NUSIRT varchar(5)," & Environment.NewLine &
                                "    @UNINSE varchar(4)," & Environment.NewLine &
                                "    @ADPAT1 varchar(35)," & Environment.NewLine &
                                "    @ADPAT2 varchar(35)," & Environment.NewLine &
                                "    @ADPAT3 varchar(35)," & Environment.NewLine &
                                "    @ADPAT4 varchar(35)," & Environment.NewLine &
                                "    @ADPAT5 varchar(35)," & Environment.NewLine &
                                "    @COPOPA varchar(5)," & Environment.NewLine &
                                "    @VIPAIE varchar(25)," & Environment.NewLine &
                                "    @TYTIE2 varchar(1)," & Environment.NewLine &
                                "    @COCODE varchar(10)," & Environment.NewLine &
                                "    @COREGU varchar(10)," & Environment.NewLine &
                                "    @COREG1 varchar(10)," & Environment.NewLine &
                                "    @LIUTIL int," & Environment.NewLine &
                                "    @DEUTIL int," & Environment.NewLine &
                                "    @TERELA varchar(5)," & Environment.NewLine &
                                "    @EDRELE varchar(1)," & Environment.NewLine &
                                "    @REGTVA varchar(30)," & Environment.NewLine &
                                "    @VALZU1 varchar(20)," & Environment.NewLine &
                                "    @VALZU2 varchar(20)," & Environment.NewLine &
                                "    @VALZU3 varchar(20)," & Environment.NewLine &
                                "    @DADERE int," & Environment.NewLine &
                                "    @DAPRRE int," & Environment.NewLine &
                                "    @COCLIE varchar(60)," & Environment.NewLine &
                                "    @COCORV varchar(10)," & Environment.NewLine &
                                "    @COCORE varchar(10)," & Environment.NewLine &
                                "    @COCODR varchar(10)," & Environment.NewLine &
                                "    @COCORC varchar(10)," & Environment.NewLine &
                                "    @FASTCL varchar(4)," & Environment.NewLine &
                                "    @FATACL varchar(4)," & Environment.NewLine &
                                "    @TARECL decimal(5, 2)," & Environment.NewLine &
                                "    @FACTTC varchar(1)," & Environment.NewLine &
                                "    @FAMTVA varchar(1)," & Environment.NewLine &
                                "    @CLINEX varchar(1)," & Environment.NewLine &
                                "    @INTERL varchar(40)," & Environment.NewLine &
                                "    @NORRIB int," & Environment.NewLine &
                                "    @DENURI int," & Environment.NewLine &
                                "    @NURIDE int," & Environment.NewLine &
                                "    @DEEDFA varchar(3)," & Environment.NewLine &
                                "    @RASOLO varchar(120)," & Environment.NewLine &
                                "    @NUTVIN varchar(20)," & Environment.NewLine &
                                "    @NUMNIR varchar(13)," & Environment.NewLine &
                                "    @TIHOUE varchar(1)," & Environment.NewLine &
                                "    @TINOCO varchar(1)," & Environment.NewLine &
                                "    @DACREA int," & Environment.NewLine &
                                "    @HECREA int," & Environment.NewLine &
                                "    @ANCOTI varchar(15)," & Environment.NewLine &
                                "    @TIMAIL varchar(100)," & Environment.NewLine &
                                "    @FADSCD varchar(1)," & Environment.NewLine &
                                "    @PAENLI varchar(1)" & Environment.NewLine &
                                "AS" & Environment.NewLine &
                                "BEGIN" & Environment.NewLine &
                                Environment.NewLine &
                                "	INSERT INTO muse.MS_TIE" & Environment.NewLine &
                                "    	(CdComptabilite," & Environment.NewLine &
                                "         COETAB," & Environment.NewLine &
                                "         NATIER," & Environment.NewLine &
                                "         COTIER," & Environment.NewLine &
                                "         TYTIE1," & Environment.NewLine &
                                "         TIREGR," & Environment.NewLine &
                                "         RASOCI," & Environment.NewLine &
                                "         MODIRE," & Environment.NewLine &
                                "         EXRETE," & Environment.NewLine &
                                "         ADTIE1," & Environment.NewLine &
                                "         ADTIE2," & Environment.NewLine &
                                "         ADTIE3," & Environment.NewLine &
                                "         ADTIE4," & Environment.NewLine &
                                "         ADTIE5," & Environment.NewLine &
                                "         COPOST," & Environment.NewLine &
                                "         VITIER," & Environment.NewLine &
                                "         PATIER," & Environment.NewLine &
                                "         TELEPH," & Environment.NewLine &
                                "         TELECO," & Environment.NewLine &
                                "         TELEXT," & Environment.NewLine &
                                "         NUSIRN," & Environment.NewLine &
                                "         NUSIRT," & Environment.NewLine &
                                "         UNINSE," & Environment.NewLine &
                                "         ADPAT1," & Environment.NewLine &
                                "         ADPAT2," & Environment.NewLine &
                                "         ADPAT3," & Environment.NewLine &
                                "         ADPAT4," & Environment.NewLine &
                                "         ADPAT5," & Environment.NewLine &
                                "         COPOPA," & Environment.NewLine &
                                "         VIPAIE," & Environment.NewLine &
                                "         TYTIE2," & Environment.NewLine &
                                "         COCODE," & Environment.NewLine &
                                "         COREGU," & Environment.NewLine &
                                "         COREG1," & Environment.NewLine &
                                "         LIUTIL," & Environment.NewLine &
                                "         DEUTIL," & Environment.NewLine &
                                "         TERELA," & Environment.NewLine &
                                "         EDRELE," & Environment.NewLine &
                                "         REGTVA," & Environment.NewLine &
                                "         VALZU1," & Environment.NewLine &
                                "         VALZU2," & Environment.NewLine &
                                "         VALZU3," & Environment.NewLine &
                                "         DADERE," & Environment.NewLine &
                                "         DAPRRE," & Environment.NewLine &
                                "         COCLIE," & Environment.NewLine &
                                "         COCORV," & Environment.NewLine &
                                "         COCORE," & Environment.NewLine &
                                "         COCODR," & Environment.NewLine &
                                "         COCORC," & Environment.NewLine &
                                "         FASTCL," & Environment.NewLine &
                                "         FATACL," & Environment.NewLine &
                                "         TARECL," & Environment.NewLine &
                                "         FACTTC," & Environment.NewLine &
                                "         FAMTVA," & Environment.NewLine &
                                "         CLINEX," & Environment.NewLine &
                                "         INTERL," & Environment.NewLine &
                                "         NORRIB," & Environment.NewLine &
                                "         DENURI," & Environment.NewLine &
                                "         NURIDE," & Environment.NewLine &
                                "         DEEDFA," & Environment.NewLine &
                                "         RASOLO," & Environment.NewLine &
                                "         NUTVIN," & Environment.NewLine &
                                "         NUMNIR," & Environment.NewLine &
                                "         TIHOUE," & Environment.NewLine &
                                "         TINOCO," & Environment.NewLine &
                                "         DACREA," & Environment.NewLine &
                                "         HECREA," & Environment.NewLine &
                                "         ANCOTI," & Environment.NewLine &
                                "         TIMAIL," & Environment.NewLine &
                                "         FADSCD," & Environment.NewLine &
                                "         PAENLI)" & Environment.NewLine &
                                "   	VALUES" & Environment.NewLine &
                                "    	(@CdComptabilite," & Environment.NewLine &
                                "         @COETAB," & Environment.NewLine &
                                "         @NATIER," & Environment.NewLine &
                                "         @COTIER," & Environment.NewLine &
                                "         @TYTIE1," & Environment.NewLine &
                                "         @TIREGR," & Environment.NewLine &
                                "         @RASOCI," & Environment.NewLine &
                                "         @MODIRE," & Environment.NewLine &
                                "         @EXRETE," & Environment.NewLine &
                                "         @ADTIE1," & Environment.NewLine &
                                "         @ADTIE2," & Environment.NewLine &
                                "         @ADTIE3," & Environment.NewLine &
                                "         @ADTIE4," & Environment.NewLine &
                                "         @ADTIE5," & Environment.NewLine &
                                "         @COPOST," & Environment.NewLine &
                                "         @VITIER," & Environment.NewLine &
                                "         @PATIER," & Environment.NewLine &
                                "         @TELEPH," & Environment.NewLine &
                                "         @TELECO," & Environment.NewLine &
                                "         @TELEXT," & Environment.NewLine &
                                "         @NUSIRN," & Environment.NewLine &
                                "         @NUSIRT," & Environment.NewLine &
                                "         @UNINSE," & Environment.NewLine &
                                "         @ADPAT1," & Environment.NewLine &
                                "         @ADPAT2," & Environment.NewLine &
                                "         @ADPAT3," & Environment.NewLine &
                                "         @ADPAT4," & Environment.NewLine &
                                "         @ADPAT5," & Environment.NewLine &
                                "         @COPOPA," & Environment.NewLine &
                                "         @VIPAIE," & Environment.NewLine &
                                "         @TYTIE2," & Environment.NewLine &
                                "         @COCODE," & Environment.NewLine &
                                "         @COREGU," & Environment.NewLine &
                                "         @COREG1," & Environment.NewLine &
                                "         @LIUTIL," & Environment.NewLine &
                                "         @DEUTIL," & Environment.NewLine &
                                "         @TERELA," & Environment.NewLine &
                                "         @EDRELE," & Environment.NewLine &
                                "         @REGTVA," & Environment.NewLine &
                                "         @VALZU1," & Environment.NewLine &
                                "         @VALZU2," & Environment.NewLine &
                                "         @VALZU3," & Environment.NewLine &
                                "         @DADERE," & Environment.NewLine &
                                "         @DAPRRE," & Environment.NewLine &
                                "         @COCLIE," & Environment.NewLine &
                                "         @COCORV," & Environment.NewLine &
                                "         @COCORE," & Environment.NewLine &
                                "         @COCODR," & Environment.NewLine &
                                "         @COCORC," & Environment.NewLine &
                                "         @FASTCL," & Environment.NewLine &
                                "         @FATACL," & Environment.NewLine &
                                "         @TARECL," & Environment.NewLine &
                                "         @FACTTC," & Environment.NewLine &
                                "         @FAMTVA," & Environment.NewLine &
                                "         @CLINEX," & Environment.NewLine &
                                "         @INTERL," & Environment.NewLine &
                                "         @NORRIB," & Environment.NewLine &
                                "         @DENURI," & Environment.NewLine &
                                "         @NURIDE," & Environment.NewLine &
                                "         @DEEDFA," & Environment.NewLine &
                                "         @RASOLO," & Environment.NewLine &
                                "         @NUTVIN," & Environment.NewLine &
                                "         @NUMNIR," & Environment.NewLine &
                                "         @TIHOUE," & Environment.NewLine &
                                "         @TINOCO," & Environment.NewLine &
                                "         @DACREA," & Environment.NewLine &
                                "         @HECREA," & Environment.NewLine &
                                "         @ANCOTI," & Environment.NewLine &
                                "         @TIMAIL," & Environment.NewLine &
                                "         @FADSCD," & Environment.NewLine &
                                "         @PAENLI);" & Environment.NewLine &
                                Environment.NewLine &
                                "END")
        End Sub

    End Class

End Namespace
