' Rebuilds the belterex.CL_ACTIVITE table around a new integer key, IdActivite, and adjusts the
' two stored procedures that use it. The base constructor receives a data worker, a checker and
' the numbers 71 and 72. FillSqlCommands is the override that hands work to the base class, and it
' delegates to Maj_CL_ACTIVITE. That method enqueues the SQL statements in a fixed order: each
' later statement depends on the schema left by the earlier ones. All existing rows of CL_ACTIVITE
' are discarded along the way.
Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Sealed, so its list of statements can only change here. The base class decides when
    ''' FillSqlCommands runs and what happens to the queued statements.
    ''' </summary>
    Friend NotInheritable Class Version0071To0072Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        Public Sub New()
            ' A fresh worker and checker are built for each instance. The numbers 71 and 72 match
            ' the version pair in the class name.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 71, 72)
        End Sub

        ''' <summary>
        ''' Holds no logic of its own. New work for this step belongs in Maj_CL_ACTIVITE or in
        ''' another private method called from here.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            Me.Maj_CL_ACTIVITE()
        End Sub

        ''' <summary>
        ''' The order of these statements matters. The table must be empty before the NOT NULL
        ''' column is added. That column must exist before the primary key can use it. The insert
        ''' procedure can only name IdActivite and DonneeCorrigee once both columns exist.
        ''' </summary>
        Private Sub Maj_CL_ACTIVITE()
            ' The getter is dropped up front and recreated with CREATE at the end of this method.
            ' Plain CREATE PROCEDURE fails in SQL Server if a procedure of that name already
            ' exists.
            Me.EnqueueDropProcedure("belterex.sp_get_CL_ACTIVITE", True)
            ' SQL Server refuses to add a NOT NULL column with no default to a table that has
            ' rows. Emptying the table first lets the next statement succeed. It also means no old
            ' row needs an IdActivite value. Every row is lost, so the table has to be reloaded
            ' through the insert procedure.
            Me.Enqueue("TRUNCATE TABLE belterex.CL_ACTIVITE;")
            ' Being NOT NULL lets this column serve as the primary key two statements later.
            Me.Enqueue("ALTER TABLE belterex.CL_ACTIVITE ADD IdActivite int NOT NULL;")
            ' NbMinutes becomes an int, which fits the DATEDIFF result the insert procedure writes
            ' into it.
            Me.Enqueue("ALTER TABLE belterex.CL_ACTIVITE ALTER COLUMN NbMinutes int;")
            ' The key makes IdActivite unique and lets sp_get_CL_ACTIVITE find a single row. The
            ' last argument is passed through unchanged.
            Me.EnqueueCreatePrimaryKey("belterex.CL_ACTIVITE", "CL_ACTIVITE_pk", "IdActivite", "BELTEREX")
            ' Adds the bit column DonneeCorrigee with the default "0". The insert procedure below
            ' also writes 0 into it explicitly.
            Me.EnqueueCreateColumn("belterex", "CL_ACTIVITE", "DonneeCorrigee", "bit", False, False, "0")
            ' ALTER requires the procedure to exist already. It takes every field as text and
            ' normalises it before inserting. A missing OrdreDeMission becomes 0. An NbJour that
            ' casts to zero, such as '0.0', becomes NULL. Underscores in HeureRef become zeros, so
            ' '1_:30' becomes '10:30'. For DIVE rows noted 'Recup Cumul', Note1 is turned into
            ' h:m:s form: '12:' becomes '12:00:00' and ':30' becomes '00:30:00'. IdActivite is the
            ' current row count plus one, so an empty table gets 1. For a 'YYYY.MM.DD' date, which
            ' style 102 parses, Annee, Mois and AnneeMois are 'YYYY', 'MM' and 'YYYY-MM'. A
            ' CalculTemps of '01:30' converts to that time on 1900-01-01, giving NbMinutes 90.
            Me.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_ACTIVITE" & Environment.NewLine &
                               "      @CalculTemps varchar(10)," & Environment.NewLine &
                               "      @Controleur varchar(5)," & Environment.NewLine &
                               "      @Type varchar(4)," & Environment.NewLine &
                               "      @Libelle varchar(255)," & Environment.NewLine &
                               "      @Date varchar(10)," & Environment.NewLine &
                               "      @NbJour varchar(5)," & Environment.NewLine &
                               "      @OrdreDeMission varchar(1)," & Environment.NewLine &
                               "      @Preparation varchar(255)," & Environment.NewLine &
                               "      @Lieu varchar(255)," & Environment.NewLine &
                               "      @Note1 varchar(255)," & Environment.NewLine &
                               "      @Note2 varchar(255)," & Environment.NewLine &
                               "      @Validation varchar(11)," & Environment.NewLine &
                               "      @Km varchar(5)," & Environment.NewLine &
                               "      @HeureDebut varchar(5)," & Environment.NewLine &
                               "      @HeureFin varchar(5)," & Environment.NewLine &
                               "      @Vehicule varchar(8)," & Environment.NewLine &
                               "      @UL varchar(13)," & Environment.NewLine &
                               "      @Nb varchar(5)," & Environment.NewLine &
                               "      @HeureRef varchar(5)," & Environment.NewLine &
                               "      @Cheptel varchar(8)," & Environment.NewLine &
                               "      @FraisForfait varchar(15)," & Environment.NewLine &
                               "      @FraisNombre varchar(10)," & Environment.NewLine &
                               "      @FraisReel varchar(15)," & Environment.NewLine &
                               "      @LP_Nb_Agent int," & Environment.NewLine &
                               "      @LP_Effectif int," & Environment.NewLine &
                               "      @LP_ResponsableMesure varchar(12)," & Environment.NewLine &
                               "      @LP_TraiteObservee varchar(12)" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine & Environment.NewLine &
                               vbTab & " /* Recherche du nombre d'enregistrements déjà chargés */" & Environment.NewLine &
                               "     DECLARE @NbRec int;" & Environment.NewLine &
                               "     SET @NbRec = (SELECT COUNT(*) FROM belterex.CL_ACTIVITE);" & Environment.NewLine & Environment.NewLine &
                               vbTab & " /* Divers correctifs de la vue au chargement */" & Environment.NewLine &
                               "     IF (@OrdreDeMission IS NULL) SET @OrdreDeMission=0;" & Environment.NewLine &
                               "     IF (CAST(@NbJour AS decimal(3,1))=0) SET @NbJour=NULL;" & Environment.NewLine &
                               vbTab & " IF (@HeureRef IS NOT NULL) SET @HeureRef=REPLACE(@HeureRef,'_','0');" & Environment.NewLine &
                               vbTab & " IF ((@Type='DIVE') AND (@Note2='Recup Cumul'))" & Environment.NewLine &
                               "     BEGIN" & Environment.NewLine &
                               "     " & vbTab & "IF (RTRIM(@Note1) LIKE '%:') SET @Note1=RTRIM(@Note1)+'00';" & Environment.NewLine &
                               "        IF (LTRIM(@Note1) LIKE ':%') SET @Note1='00'+LTRIM(@Note1);" & Environment.NewLine &
                               "        IF (@Note1 IS NOT NULL) SET @Note1=LTRIM(@Note1)+':00';" & Environment.NewLine &
                               "     END" & Environment.NewLine & Environment.NewLine &
                               "     INSERT INTO belterex.CL_ACTIVITE" & Environment.NewLine &
                               "           (CalculTemps," & Environment.NewLine &
                               "            Controleur," & Environment.NewLine &
                               "            [Type]," & Environment.NewLine &
                               "            Libelle," & Environment.NewLine &
                               "            [Date]," & Environment.NewLine &
                               "            NbJour," & Environment.NewLine &
                               "            OrdreDeMission," & Environment.NewLine &
                               "            Preparation," & Environment.NewLine &
                               "            Lieu," & Environment.NewLine &
                               "            Note1," & Environment.NewLine &
                               "            Note2," & Environment.NewLine &
                               "            [Validation]," & Environment.NewLine &
                               "            Km," & Environment.NewLine &
                               "            HeureDebut," & Environment.NewLine &
                               "            HeureFin," & Environment.NewLine &
                               "            Vehicule," & Environment.NewLine &
                               "            UL," & Environment.NewLine &
                               "            Nb," & Environment.NewLine &
                               "            HeureRef," & Environment.NewLine &
                               "            Cheptel," & Environment.NewLine &
                               "            FraisForfait," & Environment.NewLine &
                               "            FraisNombre," & Environment.NewLine &
                               "            FraisReel," & Environment.NewLine &
                               "            LP_Nb_Agent," & Environment.NewLine &
                               "            LP_Effectif," & Environment.NewLine &
                               "            LP_ResponsableMesure," & Environment.NewLine &
                               "            LP_TraiteObservee," & Environment.NewLine &
                               "            Annee," & Environment.NewLine &
                               "            Mois," & Environment.NewLine &
                               "            AnneeMois," & Environment.NewLine &
                               "            NbMinutes," & Environment.NewLine &
                               "            IdActivite," & Environment.NewLine &
                               "            DonneeCorrigee)" & Environment.NewLine &
                               "     VALUES" & Environment.NewLine &
                               "           (@CalculTemps," & Environment.NewLine &
                               "            @Controleur," & Environment.NewLine &
                               "            @Type," & Environment.NewLine &
                               "            @Libelle," & Environment.NewLine &
                               "            CONVERT(datetime, @Date, 102)," & Environment.NewLine &
                               "            @NbJour," & Environment.NewLine &
                               "            @OrdreDeMission," & Environment.NewLine &
                               "            @Preparation," & Environment.NewLine &
                               "            @Lieu," & Environment.NewLine &
                               "            @Note1," & Environment.NewLine &
                               "            @Note2," & Environment.NewLine &
                               "            @Validation," & Environment.NewLine &
                               "            @Km," & Environment.NewLine &
                               "            @HeureDebut," & Environment.NewLine &
                               "            @HeureFin," & Environment.NewLine &
                               "            @Vehicule," & Environment.NewLine &
                               "            @UL," & Environment.NewLine &
                               "            @Nb," & Environment.NewLine &
                               "            @HeureRef," & Environment.NewLine &
                               "            @Cheptel," & Environment.NewLine &
                               "            @FraisForfait," & Environment.NewLine &
                               "            @FraisNombre," & Environment.NewLine &
                               "            @FraisReel," & Environment.NewLine &
                               "            @LP_Nb_Agent," & Environment.NewLine &
                               "            @LP_Effectif," & Environment.NewLine &
                               "            @LP_ResponsableMesure," & Environment.NewLine &
                               "            @LP_TraiteObservee," & Environment.NewLine &
                               "            LEFT(@Date,4)," & Environment.NewLine &
                               "            SUBSTRING(@Date,6,2)," & Environment.NewLine &
                               "            LEFT(@Date,4) + '-' + SUBSTRING(@Date,6,2)," & Environment.NewLine &
                               "            DATEDIFF(minute,'1900/01/01 00:00:00',@CalculTemps)," & Environment.NewLine &
                               "            (@NbRec+1)," & Environment.NewLine &
                               "            0);" & Environment.NewLine & Environment.NewLine &
                               "END")
            ' Recreates the getter dropped at the start. It returns every column of the row whose
            ' IdActivite matches the parameter. Because IdActivite is the primary key, the result
            ' is either that single row or nothing.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_CL_ACTIVITE" & Environment.NewLine &
                               "       @IdActivite int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT *" & Environment.NewLine &
                               "  FROM belterex.CL_ACTIVITE" & Environment.NewLine &
                               "  WHERE IdActivite=@IdActivite;" & Environment.NewLine &
                               "END")
        End Sub

    End Class

End Namespace
