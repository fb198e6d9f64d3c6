' Moves the database schema from version 3 to 4. It first creates the FAC_INTERLOCUTEUR table with
' its maintenance and lookup procedures. It then links FAC_PRESTATIONS to that table through two
' new reference columns and rewrites that table's action procedure. The SQL is only queued here,
' in the order it is enqueued. FillSqlCommands queues the interlocuteur part first because the
' later foreign keys name the new table. Running the queue is left to the BaseSqlServerUpdater
' base, which gets the version pair, a worker and a checker in the constructor.
Imports GallaTor.Data.SqlServer


Namespace Lordaren.InterServices.Data.Updates

    Friend NotInheritable Class Version0003To0004Updater
        Inherits BaseSqlServerUpdater

#Region "  Public subs  "
        'Mise à jour de la dba de 0003 à 0004

        ' Création de la table FAC_INTERLOCUTEUR
        ' Mise à jour de la table FAC_PRESTATIONS (3)

        Public Sub New()
            ' The two numbers are the schema versions this step goes from and to. The worker comes
            ' from the shared NewInstance factory, while each updater builds its own
            ' InterServicesDataChecker.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker, 3, 4)
        End Sub

#End Region


#Region "  Private subs  "

        ''' <summary>
        ''' The call order matters: FAC_PRESTATIONS_fk3 and fk4 reference dbo.FAC_INTERLOCUTEUR, so
        ''' its CREATE TABLE must be queued before them.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            Creation_Interlocuteur()
            Maj_FAC_PRESTATIONS()
        End Sub

        ''' <summary>
        ''' Queues the table, then four procedures over it: a mode-driven writer, a fetch by id, a
        ''' full ordered list and an existence count.
        ''' </summary>
        Private Sub Creation_Interlocuteur()
            Dim sql As String

            ' IdInterlocuteur is the clustered primary key. Under French_CI_AS, comparisons ignore
            ' case but not accents, so 'abc' and 'ABC' collide as duplicate keys while 'é' and 'e'
            ' do not.
            sql = "CREATE TABLE [dbo].[FAC_INTERLOCUTEUR] (" & Environment.NewLine & _
                  "  [IdInterlocuteur] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                  "  [DenominationPersonne] varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                  "  [DenominationOrganisme] varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                  "  [Adresse1] varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                  "  [Adresse2] varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                  "  [CPostal] varchar(5) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                  "  [Ville] varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                  "  [Telephone] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                  "  [Fax] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                  "  [Mail] varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                  "  CONSTRAINT [FAC_INTERLOCUTEUR_pk] PRIMARY KEY CLUSTERED ([IdInterlocuteur])" & Environment.NewLine & _
                  ")" & Environment.NewLine & _
                  "ON [PRIMARY]"
            Me.EnqueueWithInfo(sql)

            ' One procedure serves insert, update and delete, chosen by @MODE 'I', 'U' or 'D'. Any
            ' other value matches none of the IF blocks, so the call changes nothing. Update and
            ' delete match on IdInterlocuteur, so an unknown id affects zero rows without error.
            ' Inserting an id that already exists fails on the primary key.
            sql = "CREATE PROCEDURE dbo.Action_FAC_INTERLOCUTEUR" & Environment.NewLine & _
                  "       @MODE char(1)," & Environment.NewLine & _
                  "       @IdInterlocuteur varchar(10)," & Environment.NewLine & _
                  "       @DenominationPersonne varchar(50)," & Environment.NewLine & _
                  "       @DenominationOrganisme varchar(50)," & Environment.NewLine & _
                  "       @Adresse1 varchar(100)," & Environment.NewLine & _
                  "       @Adresse2 varchar(100)," & Environment.NewLine & _
                  "       @CPostal varchar(5)," & Environment.NewLine & _
                  "       @Ville varchar(50)," & Environment.NewLine & _
                  "       @Telephone varchar(20)," & Environment.NewLine & _
                  "       @Fax varchar(20)," & Environment.NewLine & _
                  "       @Mail varchar(50)" & Environment.NewLine & _
                  "AS" & Environment.NewLine & _
                  "BEGIN" & Environment.NewLine & _
                  "     IF (@MODE='I')" & Environment.NewLine & _
                  "            BEGIN" & Environment.NewLine & _
                  "            INSERT INTO dbo.FAC_INTERLOCUTEUR" & Environment.NewLine & _
                  "                   (IdInterlocuteur," & Environment.NewLine & _
                  "                    DenominationPersonne," & Environment.NewLine & _
                  "                    DenominationOrganisme," & Environment.NewLine & _
                  "                    Adresse1," & Environment.NewLine & _
                  "                    Adresse2," & Environment.NewLine & _
                  "                    CPostal," & Environment.NewLine & _
                  "                    Ville," & Environment.NewLine & _
                  "                    Telephone," & Environment.NewLine & _
                  "                    Fax," & Environment.NewLine & _
                  "                    Mail)" & Environment.NewLine & _
                  "            VALUES" & Environment.NewLine & _
                  "                   (@IdInterlocuteur," & Environment.NewLine & _
                  "                    @DenominationPersonne," & Environment.NewLine & _
                  "                    @DenominationOrganisme," & Environment.NewLine & _
                  "                    @Adresse1," & Environment.NewLine & _
                  "                    @Adresse2," & Environment.NewLine & _
                  "                    @CPostal," & Environment.NewLine & _
                  "                    @Ville," & Environment.NewLine & _
                  "                    @Telephone," & Environment.NewLine & _
                  "                    @Fax," & Environment.NewLine & _
                  "                    @Mail);" & Environment.NewLine & _
                  "            END" & Environment.NewLine & _
                  Environment.NewLine & _
                  "     IF (@MODE='U')" & Environment.NewLine & _
                  "            UPDATE dbo.FAC_INTERLOCUTEUR" & Environment.NewLine & _
                  "            SET DenominationPersonne=@DenominationPersonne," & Environment.NewLine & _
                  "                DenominationOrganisme=@DenominationOrganisme," & Environment.NewLine & _
                  "                Adresse1=@Adresse1," & Environment.NewLine & _
                  "                Adresse2=@Adresse2," & Environment.NewLine & _
                  "                CPostal=@CPostal," & Environment.NewLine & _
                  "                Ville=@Ville," & Environment.NewLine & _
                  "                Telephone=@Telephone," & Environment.NewLine & _
                  "                Fax=@Fax," & Environment.NewLine & _
                  "                Mail=@Mail" & Environment.NewLine & _
                  "            WHERE (IdInterlocuteur=@IdInterlocuteur);" & Environment.NewLine & _
                  Environment.NewLine & _
                  "     IF (@MODE='D')" & Environment.NewLine & _
                  "            DELETE FROM dbo.FAC_INTERLOCUTEUR" & Environment.NewLine & _
                  "            WHERE (IdInterlocuteur=@IdInterlocuteur);" & Environment.NewLine & _
                  Environment.NewLine & _
                  "END"
            Me.EnqueueWithInfo(sql)

            ' Returns the row for one id, or an empty result set when the id is absent.
            sql = "CREATE PROCEDURE dbo.sp_get_FAC_INTERLOCUTEUR" & Environment.NewLine & _
                  "       @IdInterlocuteur varchar(10)" & Environment.NewLine & _
                  "AS" & Environment.NewLine & _
                  "BEGIN" & Environment.NewLine & _
                  "     SELECT *" & Environment.NewLine & _
                  "     FROM dbo.FAC_INTERLOCUTEUR" & Environment.NewLine & _
                  "     WHERE (IdInterlocuteur=@IdInterlocuteur)" & Environment.NewLine & _
                  "END"
            Me.EnqueueWithInfo(sql)

            ' Sorting is on the varchar key, so the order is textual: '10' comes before '9'.
            sql = "CREATE PROCEDURE dbo.sp_getcol_FAC_INTERLOCUTEUR_All" & Environment.NewLine & _
                  "AS" & Environment.NewLine & _
                  "BEGIN" & Environment.NewLine & _
                  "     SELECT *" & Environment.NewLine & _
                  "     FROM dbo.FAC_INTERLOCUTEUR" & Environment.NewLine & _
                  "     ORDER BY IdInterlocuteur ASC;" & Environment.NewLine & _
                  "END"
            Me.EnqueueWithInfo(sql)

            ' Because IdInterlocuteur is the primary key, the count returned is either 0 or 1.
            sql = "CREATE PROCEDURE dbo.sp_getexists_FAC_INTERLOCUTEUR" & Environment.NewLine & _
                  "       @IdInterlocuteur varchar(10)" & Environment.NewLine & _
                  "AS" & Environment.NewLine & _
                  "BEGIN" & Environment.NewLine & _
                  "     SELECT COUNT(*)" & Environment.NewLine & _
                  "     FROM dbo.FAC_INTERLOCUTEUR" & Environment.NewLine & _
                  "     WHERE (IdInterlocuteur=@IdInterlocuteur)" & Environment.NewLine & _
                  "END"
            Me.EnqueueWithInfo(sql)

        End Sub

        ''' <summary>
        ''' Statements are queued in dependency order: new columns, indexes, backfill and NOT NULL
        ''' change, foreign keys, then the procedures that use the new columns.
        ''' </summary>
        Private Sub Maj_FAC_PRESTATIONS()
            Dim sql As String

            ' LibForPrint is added as nullable first, because adding a NOT NULL column without a
            ' default to a table that already has rows would fail. It is filled and tightened
            ' further down.
            sql = "ALTER TABLE [dbo].[FAC_PRESTATIONS] ADD [LibForPrint] varchar(100) NULL"
            Me.Enqueue(sql)

            ' Two optional interlocuteur references, both varchar(10) to match IdInterlocuteur so
            ' the foreign keys below can be declared on them.
            sql = "ALTER TABLE [dbo].[FAC_PRESTATIONS] ADD [CdInterlocuteur67] varchar(10) NULL"
            Me.Enqueue(sql)
            sql = "ALTER TABLE [dbo].[FAC_PRESTATIONS] ADD [CdInterlocuteur68] varchar(10) NULL"
            Me.Enqueue(sql)

            ' One index per reference column, serving the lookups in sp_getused_FAC_INTERLOCUTEUR
            ' and the key checks made when an interlocuteur row is deleted.
            Me.EnqueueCreateIndex("[dbo].[FAC_PRESTATIONS]", "FAC_PRESTATIONS_idx", "CdInterlocuteur67", "PRIMARY")
            Me.EnqueueCreateIndex("[dbo].[FAC_PRESTATIONS]", "FAC_PRESTATIONS_idx2", "CdInterlocuteur68", "PRIMARY")

            ' Each existing row copies its LibPrestation into LibForPrint before the NOT NULL
            ' change. Any row whose LibPrestation is NULL would still hold NULL afterwards and
            ' make the ALTER COLUMN fail.
            Me.Enqueue("UPDATE dbo.FAC_PRESTATIONS SET LibForPrint=LibPrestation;")
            Me.Enqueue("ALTER TABLE [dbo].[FAC_PRESTATIONS] ALTER COLUMN [LibForPrint] varchar(100) NOT NULL")

            ' With NO ACTION on delete and update, deleting an interlocuteur that either column
            ' still references is rejected. Setting a reference to an id missing from
            ' FAC_INTERLOCUTEUR also fails, while NULL references stay allowed.
            Me.EnqueueCreateForeignKey("[dbo].[FAC_PRESTATIONS]", "FAC_PRESTATIONS_fk3", "CdInterlocuteur67", "dbo.FAC_INTERLOCUTEUR", "IdInterlocuteur", "NO ACTION", "NO ACTION")
            Me.EnqueueCreateForeignKey("[dbo].[FAC_PRESTATIONS]", "FAC_PRESTATIONS_fk4", "CdInterlocuteur68", "dbo.FAC_INTERLOCUTEUR", "IdInterlocuteur", "NO ACTION", "NO ACTION")

            ' The action procedure is rewritten to carry the three new columns, so it must come
            ' after they are added, since its statements name them. @IdPrestation is an output
            ' only on insert, where SCOPE_IDENTITY gives the new row's key. For 'U' and 'D' it is
            ' the input that selects the row.
            sql = "ALTER PROCEDURE dbo.Action_FAC_PRESTATIONS" & Environment.NewLine & _
                  "       @MODE char(1)," & Environment.NewLine & _
                  "       @IdPrestation int OUTPUT," & Environment.NewLine & _
                  "       @CodePrestation varchar(10)," & Environment.NewLine & _
                  "       @CdOrganisme char(5)," & Environment.NewLine & _
                  "       @CdCategorie varchar(5)," & Environment.NewLine & _
                  "       @LibPrestation varchar(100)," & Environment.NewLine & _
                  "       @LibForPrint varchar(100)," & Environment.NewLine & _
                  "       @CdInterlocuteur67 varchar(10)," & Environment.NewLine & _
                  "       @CdInterlocuteur68 varchar(10)" & Environment.NewLine & _
                  "AS" & Environment.NewLine & _
                  "BEGIN" & Environment.NewLine & _
                  "     IF (@MODE='I')" & Environment.NewLine & _
                  "            BEGIN" & Environment.NewLine & _
                  "            INSERT INTO dbo.FAC_PRESTATIONS" & Environment.NewLine & _
                  "                   (CodePrestation," & Environment.NewLine & _
                  "                    CdOrganisme," & Environment.NewLine & _
                  "                    CdCategorie," & Environment.NewLine & _
                  "                    LibPrestation," & Environment.NewLine & _
                  "                    LibForPrint," & Environment.NewLine & _
                  "                    CdInterlocuteur67," & Environment.NewLine & _
                  "                    CdInterlocuteur68)" & Environment.NewLine & _
                  "            VALUES" & Environment.NewLine & _
                  "                   (@CodePrestation," & Environment.NewLine & _
                  "                    @CdOrganisme," & Environment.NewLine & _
                  "                    @CdCategorie," & Environment.NewLine & _
                  "                    @LibPrestation," & Environment.NewLine & _
                  "                    @LibForPrint," & Environment.NewLine & _
                  "                    @CdInterlocuteur67," & Environment.NewLine & _
                  "                    @CdInterlocuteur68);" & Environment.NewLine & _
                  "            SET @IdPrestation = SCOPE_IDENTITY();" & Environment.NewLine & _
                  "            END" & Environment.NewLine & _
                  Environment.NewLine & _
                  "     IF (@MODE='U')" & Environment.NewLine & _
                  "            UPDATE dbo.FAC_PRESTATIONS" & Environment.NewLine & _
                  "            SET CodePrestation=@CodePrestation," & Environment.NewLine & _
                  "                CdOrganisme=@CdOrganisme," & Environment.NewLine & _
                  "                CdCategorie=@CdCategorie," & Environment.NewLine & _
                  "                LibPrestation=@LibPrestation," & Environment.NewLine & _
                  "                LibForPrint=@LibForPrint," & Environment.NewLine & _
                  "                CdInterlocuteur67=@CdInterlocuteur67," & Environment.NewLine & _
                  "                CdInterlocuteur68=@CdInterlocuteur68" & Environment.NewLine & _
                  "            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine & _
                  Environment.NewLine & _
                  "     IF (@MODE='D')" & Environment.NewLine & _
                  "            DELETE FROM dbo.FAC_PRESTATIONS" & Environment.NewLine & _
                  "            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine & _
                  Environment.NewLine & _
                  "END"
            Me.EnqueueWithInfo(sql)

            ' Counts the prestations that point to an interlocuteur through either column. A row
            ' naming the same id in both columns is counted once. A result of 0 means the two
            ' foreign keys above will not block deleting that interlocuteur.
            sql = "CREATE PROCEDURE dbo.sp_getused_FAC_INTERLOCUTEUR" & Environment.NewLine & _
                  "       @IdInterlocuteur varchar(10)" & Environment.NewLine & _
                  "AS" & Environment.NewLine & _
                  "BEGIN" & Environment.NewLine & _
                  "     SELECT COUNT(*)" & Environment.NewLine & _
                  "     FROM dbo.FAC_PRESTATIONS" & Environment.NewLine & _
                  "     WHERE ((CdInterlocuteur67=@IdInterlocuteur) OR (CdInterlocuteur68=@IdInterlocuteur))" & Environment.NewLine & _
                  "END"
            Me.EnqueueWithInfo(sql)

        End Sub

#End Region

    End Class

End Namespace
