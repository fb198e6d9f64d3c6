' Extends belterex.CL_LAITERIE with three columns (Germes as int, Cryo as decimal(4,3) and ASAP as
' tinyint), then replaces the body of the existing insert procedure so that each call also writes
' them. The constructor gives the base updater a data worker, a checker and the version pair.
' FillSqlCommands then queues the statements in order. The column steps are queued ahead of the
' ALTER PROCEDURE, so the columns exist before the procedure's INSERT refers to them.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Schema step that adds three milk quality columns to belterex.CL_LAITERIE and rewrites the
    ''' dairy insert procedure so it fills them.
    ''' </summary>
    Friend NotInheritable Class Version0095To0096Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"

        ''' <summary>
        ''' Takes no arguments. Everything the step needs comes from BelterexDataWorker.NewInstance
        ''' and a new BelterexDataChecker built here.
        ''' </summary>
        Public Sub New()

            ' The pair 95 and 96 matches the class name. The neighbouring steps pass 96/97 and
            ' 97/98, so each step's end number is the next step's start number.
            MyBase.New(BelterexDataWorker.NewInstance(), _
                       New BelterexDataChecker(), _
                       95, _
                       96)

        End Sub

#End Region

#Region "Overrides"

        ''' <summary>
        ''' Only queues statements and does not touch the database here. The order of the Enqueue
        ''' calls below is the order in which the queue holds them.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Germes is an int column, but the procedure receives it as varchar(255). SQL Server
            ' converts the text when inserting, and a non-numeric string makes the INSERT fail.
            MyBase.EnqueueCreateColumn("belterex", _
                                       "CL_LAITERIE", _
                                       "Germes", _
                                       "int", _
                                       True)

            ' decimal(4,3) keeps three digits after the point and one before, so only values from
            ' -9.999 to 9.999 fit. A text such as '12.5' overflows, and the INSERT fails.
            MyBase.EnqueueCreateColumn("belterex", _
                                       "CL_LAITERIE", _
                                       "Cryo", _
                                       "decimal(4,3)", _
                                       True)

            ' tinyint accepts whole numbers from 0 to 255. A negative or larger value passed as
            ' text makes the INSERT fail.
            MyBase.EnqueueCreateColumn("belterex", _
                                       "CL_LAITERIE", _
                                       "ASAP", _
                                       "tinyint", _
                                       True)

            ' ALTER requires the procedure to exist already and keeps its permissions. Every
            ' parameter is varchar(255), so the target column types decide the conversion. A lone
            ' '-' for @Cryo becomes NULL, and '-0.000' is rewritten to '0', so it is stored as
            ' plain zero. Cheptel and Departement have no parameters of their own and are cut from
            ' @UL. For example, @UL 'ABCDEFGHIJ' stores Cheptel 'ABCDEFGH' and Departement 'AB',
            ' and a shorter @UL gives shorter values.
            MyBase.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_LAITERIE" & Environment.NewLine & _
                                      "     @Buty varchar(255)," & Environment.NewLine & _
                                      "     @Cell varchar(255)," & Environment.NewLine & _
                                      "     @CodeLaiterie varchar(255)," & Environment.NewLine & _
                                      "     @LaiTot varchar(255)," & Environment.NewLine & _
                                      "     @UL varchar(255)," & Environment.NewLine & _
                                      "     @NumMois varchar(255)," & Environment.NewLine & _
                                      "     @PxBase varchar(255)," & Environment.NewLine & _
                                      "     @PxReel varchar(255)," & Environment.NewLine & _
                                      "     @SectCL varchar(255)," & Environment.NewLine & _
                                      "     @TB varchar(255)," & Environment.NewLine & _
                                      "     @TOTAL varchar(255)," & Environment.NewLine & _
                                      "     @TP varchar(255)," & Environment.NewLine & _
                                      "     @LaitTrans varchar(255)," & Environment.NewLine & _
                                      "     @VenteDir varchar(255)," & Environment.NewLine & _
                                      "     @AutoConso varchar(255)," & Environment.NewLine & _
                                      "     @LaitVeaux varchar(255)," & Environment.NewLine & _
                                      "     @Germes varchar(255)," & Environment.NewLine & _
                                      "     @Cryo varchar(255)," & Environment.NewLine & _
                                      "     @ASAP varchar(255)" & Environment.NewLine & _
                                      "AS" & Environment.NewLine & _
                                      "BEGIN" & Environment.NewLine & _
                                      Environment.NewLine & _
                                      " " & vbTab & " IF (@Cryo='-') SET @Cryo=NULL;" & Environment.NewLine & _
                                      "     IF (@Cryo='-0.000') SET @Cryo='0';" & Environment.NewLine & _
                                      Environment.NewLine & _
                                      "     INSERT INTO belterex.CL_LAITERIE" & Environment.NewLine & _
                                      "     " & vbTab & "(Buty," & Environment.NewLine & _
                                      "    " & vbTab & " Cell," & Environment.NewLine & _
                                      "    " & vbTab & " CodeLaiterie," & Environment.NewLine & _
                                      "    " & vbTab & " LaiTot," & Environment.NewLine & _
                                      "    " & vbTab & " UL," & Environment.NewLine & _
                                      "    " & vbTab & " NumMois," & Environment.NewLine & _
                                      "    " & vbTab & " PxBase," & Environment.NewLine & _
                                      "         PxReel," & Environment.NewLine & _
                                      "    " & vbTab & " SectCL," & Environment.NewLine & _
                                      "    " & vbTab & " TB," & Environment.NewLine & _
                                      "    " & vbTab & " TOTAL," & Environment.NewLine & _
                                      "    " & vbTab & " TP," & Environment.NewLine & _
                                      "    " & vbTab & " Cheptel," & Environment.NewLine & _
                                      "    " & vbTab & " Departement," & Environment.NewLine & _
                                      "         LaitTrans," & Environment.NewLine & _
                                      "         VenteDir," & Environment.NewLine & _
                                      "         AutoConso," & Environment.NewLine & _
                                      "         LaitVeaux," & Environment.NewLine & _
                                      "         Germes," & Environment.NewLine & _
                                      "         Cryo," & Environment.NewLine & _
                                      "         ASAP)" & Environment.NewLine & _
                                      "     VALUES" & Environment.NewLine & _
                                      "     " & vbTab & "(@Buty," & Environment.NewLine & _
                                      "    " & vbTab & " @Cell," & Environment.NewLine & _
                                      "    " & vbTab & " @CodeLaiterie," & Environment.NewLine & _
                                      "    " & vbTab & " @LaiTot," & Environment.NewLine & _
                                      "    " & vbTab & " @UL," & Environment.NewLine & _
                                      "    " & vbTab & " @NumMois," & Environment.NewLine & _
                                      "    " & vbTab & " @PxBase," & Environment.NewLine & _
                                      "         @PxReel," & Environment.NewLine & _
                                      "    " & vbTab & " @SectCL," & Environment.NewLine & _
                                      "    " & vbTab & " @TB," & Environment.NewLine & _
                                      "    " & vbTab & " @TOTAL," & Environment.NewLine & _
                                      "    " & vbTab & " @TP," & Environment.NewLine & _
                                      "    " & vbTab & " LEFT(@UL, 8)," & Environment.NewLine & _
                                      "    " & vbTab & " LEFT(@UL, 2)," & Environment.NewLine & _
                                      "         @LaitTrans," & Environment.NewLine & _
                                      "         @VenteDir," & Environment.NewLine & _
                                      "         @AutoConso," & Environment.NewLine & _
                                      "         @LaitVeaux," & Environment.NewLine & _
                                      "         @Germes," & Environment.NewLine & _
                                      "         @Cryo," & Environment.NewLine & _
                                      "         @ASAP);" & Environment.NewLine & _
                                      Environment.NewLine & _
                                      "END")

        End Sub

#End Region

    End Class

End Namespace
