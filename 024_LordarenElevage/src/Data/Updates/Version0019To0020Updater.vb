' Builds the SQL Server script that moves the schema from version 19 to version 20. It adds an
' authorization model in the progs schema: applications, profiles per application, right types per
' application, rights assigned to a profile, users, and links between users and profiles. The
' constructor passes a data worker, a checker and the pair 19, 20 to BaseSqlServerUpdater, and the
' FillSqlCommands override queues every statement through EnqueueWithInfo. Statements are queued
' in dependency order: tables, then primary keys, unique constraints and indexes, then foreign
' keys, then stored procedures, because a foreign key can only reference columns that already
' carry a primary key or unique constraint. Each CREATE PROCEDURE gets its own call, since SQL
' Server requires that statement to be alone in its batch.
Imports GallaTor.Data

Namespace Lordaren.Elevage.Data.Updates
''' <summary>
''' Contient les instructions nécessaires à la mise à jour de la base de données 
''' de la version 19 à la version 20.
''' </summary>
Friend NotInheritable Class Version0019To0020Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region " Constructeurs "

    ''' <summary>
    ''' Constructeur par défaut.
    ''' </summary>
    Public Sub New()
        ' The base class receives a worker from EdeDataWorker.NewInstance, a new EdeDataChecker
        ' and the numbers 19 and 20. Those two numbers are the only values in this class that tie
        ' the script to a version step, so they must change together with the class name if the
        ' step is ever renumbered.
        MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker, 19, 20)
    End Sub

#End Region ' Constructeurs

#Region " Méthodes d'instance "

    ''' <summary>
    ''' Indique les commandes SQL à exécuter.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' Each table is created bare, with no key, constraint or index, on filegroup [EDE]; keys
        ' and indexes are added by later statements. Because of that, none of the six CREATE TABLE
        ' statements depends on another, and their relative order does not matter. IdApplication
        ' is an IDENTITY column, so callers never supply it, and Action_AUTH_APPLICATION reads the
        ' new value back with SCOPE_IDENTITY. French_CI_AS compares case-insensitively and
        ' accent-sensitively, which governs the unique constraint added later on CodeApplication.
        ' The [EDE] filegroup must already exist in the target database, or every statement
        ' placing data there fails.
        MyBase.EnqueueWithInfo("CREATE TABLE [progs].[AUTH_APPLICATION] (" & Environment.NewLine &
                               "  [IdApplication] int IDENTITY NOT NULL," & Environment.NewLine &
                               "  [Nom] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [CodeApplication] varchar(10) COLLATE French_CI_AS NOT NULL" & Environment.NewLine &
                               ")" & Environment.NewLine &
                               "ON [EDE]")
        ' One row grants one profile a set of permissions for one right type of one application.
        ' CdProfil, CdApplication and CdTypeDroit identify the grant, and the six bit columns are
        ' independent flags. Every column except the identity is NOT NULL, so
        ' Action_AUTH_DROITAFFECTE must receive a value for every flag on both insert and update,
        ' and a NULL flag makes the statement fail. CdTypeDroit has the same varchar(20) type and
        ' collation as AUTH_TYPEDROITS.IdTypeDroit, and the composite foreign key added later
        ' relies on that match.
        MyBase.EnqueueWithInfo("CREATE TABLE [progs].[AUTH_DROITAFFECTE] (" & Environment.NewLine &
                               "  [IdDroitAffecte] int IDENTITY NOT NULL," & Environment.NewLine &
                               "  [CdProfil] int NOT NULL," & Environment.NewLine &
                               "  [CdApplication] int NOT NULL," & Environment.NewLine &
                               "  [CdTypeDroit] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [Acces] bit NOT NULL," & Environment.NewLine &
                               "  [Visualisation] bit NOT NULL," & Environment.NewLine &
                               "  [Execution] bit NOT NULL," & Environment.NewLine &
                               "  [Ajout] bit NOT NULL," & Environment.NewLine &
                               "  [Modification] bit NOT NULL," & Environment.NewLine &
                               "  [Suppression] bit NOT NULL" & Environment.NewLine &
                               ")" & Environment.NewLine &
                               "ON [EDE]")
        ' A profile belongs to exactly one application through CdApplication, and IdProfil is
        ' generated by IDENTITY. NomProfil has no uniqueness rule, so two profiles of the same
        ' application may share a name. A longer name passed through the varchar(20) parameter of
        ' Action_AUTH_PROFILS is silently cut to 20 characters before it reaches the table.
        MyBase.EnqueueWithInfo("CREATE TABLE [progs].[AUTH_PROFILS] (" & Environment.NewLine &
                               "  [IdProfil] int IDENTITY NOT NULL," & Environment.NewLine &
                               "  [CdApplication] int NOT NULL," & Environment.NewLine &
                               "  [NomProfil] varchar(20) COLLATE French_CI_AS NOT NULL" & Environment.NewLine &
                               ")" & Environment.NewLine &
                               "ON [EDE]")
        ' Right types have no IDENTITY column. IdTypeDroit is a code chosen by the caller, up to
        ' 20 characters, and it is unique only within one application, because the primary key
        ' added later covers IdTypeDroit and CdApplication together. For example, code 'A1' may
        ' exist once for application 1 and once for application 2, but not twice for application
        ' 1.
        MyBase.EnqueueWithInfo("CREATE TABLE [progs].[AUTH_TYPEDROITS] (" & Environment.NewLine &
                               "  [IdTypeDroit] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [CdApplication] int NOT NULL," & Environment.NewLine &
                               "  [Libelle] varchar(50) COLLATE French_CI_AS NOT NULL" & Environment.NewLine &
                               ")" & Environment.NewLine &
                               "ON [EDE]")
        ' Link table between users and profiles, with one row per pair once the unique constraint
        ' further down is in place. It stores no application of its own, so a user reaches an
        ' application only through the CdApplication of each linked profile.
        MyBase.EnqueueWithInfo("CREATE TABLE [progs].[AUTH_USERPROFILS] (" & Environment.NewLine &
                               "  [IdUserProfil] int IDENTITY NOT NULL," & Environment.NewLine &
                               "  [CdUser] int NOT NULL," & Environment.NewLine &
                               "  [CdProfil] int NOT NULL" & Environment.NewLine &
                               ")" & Environment.NewLine &
                               "ON [EDE]")
        ' Domaine and AllowedOrganismes are the only nullable columns across the six tables, so
        ' they are the only values a caller may leave NULL when writing a user. CdOrganisme is
        ' char(5): shorter codes are padded with spaces to five characters, and SQL Server
        ' comparisons ignore trailing spaces, so 'AB' matches 'AB   '. WindowsIdentity and
        ' NomCourt receive unique constraints below. Active is bit here, even though
        ' Action_AUTH_USERS takes it as char(1).
        MyBase.EnqueueWithInfo("CREATE TABLE [progs].[AUTH_USERS] (" & Environment.NewLine &
                               "  [IdUser] int IDENTITY NOT NULL," & Environment.NewLine &
                               "  [Active] bit NOT NULL," & Environment.NewLine &
                               "  [WindowsIdentity] varchar(50) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [Domaine] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  [NomCourt] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [Nom] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [Prenom] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [CdOrganisme] char(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [AllowedOrganismes] varchar(100) COLLATE French_CI_AS NULL" & Environment.NewLine &
                               ")" & Environment.NewLine &
                               "ON [EDE]")
        ' Primary keys are added with separate ALTER TABLE statements once all tables exist. The
        ' clustered key on IdApplication orders the rows by their identity value. The WITH options
        ' spell out SQL Server's defaults; IGNORE_DUP_KEY = OFF means a duplicate key raises an
        ' error instead of being dropped silently.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_APPLICATION]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_APPLICATION_pk]" & Environment.NewLine &
                               "PRIMARY KEY CLUSTERED ([IdApplication])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  IGNORE_DUP_KEY = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [EDE]")
        ' CodeApplication is unique under French_CI_AS, so 'abc' and 'ABC' count as the same code
        ' and the second insert fails, while 'e' and 'é' stay distinct.
        ' sp_getexists_AUTH_APPLICATION counts on this same column, so its result is 0 or 1, and
        ' callers can run it before an insert to avoid the constraint error.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_APPLICATION]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_APPLICATION_uq]" & Environment.NewLine &
                               "UNIQUE NONCLUSTERED ([CodeApplication])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  IGNORE_DUP_KEY = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [EDE]")
        ' Non-clustered indexes go to filegroup [INDEX], kept apart from the data on [EDE], and
        ' that filegroup must also exist before this runs. This index on CdProfil serves
        ' sp_getcol_AUTH_DROITAFFECTE_Profil, which filters on that column alone. The table was
        ' created empty earlier in the same script, so ONLINE = OFF and SORT_IN_TEMPDB = OFF cost
        ' nothing at this point.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [AUTH_DROITAFFECTE_idx] ON [progs].[AUTH_DROITAFFECTE]" & Environment.NewLine &
                               "  ([CdProfil])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  DROP_EXISTING = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  SORT_IN_TEMPDB = OFF," & Environment.NewLine &
                               "  ONLINE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [INDEX]")
        ' Index on CdApplication alone. It matches the first count in sp_getused_AUTH_APPLICATION,
        ' which filters AUTH_DROITAFFECTE by application without any profile or type. The
        ' composite indexes on this table lead with other columns, so they would not serve that
        ' filter in the same way.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [AUTH_DROITAFFECTE_idx2] ON [progs].[AUTH_DROITAFFECTE]" & Environment.NewLine &
                               "  ([CdApplication])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  DROP_EXISTING = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  SORT_IN_TEMPDB = OFF," & Environment.NewLine &
                               "  ONLINE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [INDEX]")
        ' Index on CdTypeDroit. It serves sp_getcol_AUTH_DROITAFFECTE_TypeDroit and
        ' sp_getused_AUTH_TYPEDROITS, which both filter on the type code together with
        ' CdApplication. Comparisons on this column follow French_CI_AS, so a code passed in a
        ' different letter case still finds the rows.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [AUTH_DROITAFFECTE_idx3] ON [progs].[AUTH_DROITAFFECTE]" & Environment.NewLine &
                               "  ([CdTypeDroit])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  DROP_EXISTING = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  SORT_IN_TEMPDB = OFF," & Environment.NewLine &
                               "  ONLINE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [INDEX]")
        ' Clustered primary key on the IDENTITY column IdDroitAffecte. Action_AUTH_DROITAFFECTE
        ' uses this key to locate rows for update and delete, and sp_get_AUTH_DROITAFFECTE uses it
        ' for single-row reads.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_DROITAFFECTE]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_DROITAFFECTE_pk]" & Environment.NewLine &
                               "PRIMARY KEY CLUSTERED ([IdDroitAffecte])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  IGNORE_DUP_KEY = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [EDE]")
        ' The triple CdProfil, CdApplication, CdTypeDroit is unique, so a profile holds at most
        ' one row of flags per right type and application. Inserting a second row for profile 5,
        ' application 2, type 'A1' fails, and the existing row must be changed through mode 'U'
        ' instead. The same rule rejects an update that would move a row onto a triple already in
        ' use.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_DROITAFFECTE]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_DROITAFFECTE_uq]" & Environment.NewLine &
                               "UNIQUE NONCLUSTERED ([CdProfil], [CdApplication], [CdTypeDroit])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  IGNORE_DUP_KEY = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [EDE]")
        ' Clustered primary key on IdProfil. It must exist before AUTH_USERPROFILS_fk, which
        ' references IdProfil alone.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_PROFILS]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_PROFILS_pk]" & Environment.NewLine &
                               "PRIMARY KEY CLUSTERED ([IdProfil])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  IGNORE_DUP_KEY = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [EDE]")
        ' IdProfil is already the primary key, so this pair adds no restriction by itself. It
        ' gives AUTH_DROITAFFECTE_fk a legal target, because SQL Server only lets a foreign key
        ' reference columns covered by a primary key or unique constraint. Unlike the other unique
        ' constraints here, its index is placed on [INDEX].
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_PROFILS]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_PROFILS_uq]" & Environment.NewLine &
                               "UNIQUE NONCLUSTERED ([IdProfil], [CdApplication])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  IGNORE_DUP_KEY = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [INDEX]")
        ' The primary key spans IdTypeDroit and CdApplication, so a code may be reused across
        ' applications but not within one; under French_CI_AS, 'a1' and 'A1' in the same
        ' application collide. For that reason, every procedure that addresses a single right type
        ' takes both values, and AUTH_DROITAFFECTE_fk2 references both.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_TYPEDROITS]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_TYPEDROITS_pk]" & Environment.NewLine &
                               "PRIMARY KEY CLUSTERED ([IdTypeDroit], [CdApplication])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  IGNORE_DUP_KEY = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [EDE]")
        ' Index on CdUser. It serves sp_getcol_AUTH_USERPROFILS_CdUser and sp_getused_AUTH_USERS,
        ' which both look up a user's links by that column alone.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [AUTH_USERPROFILS_idx] ON [progs].[AUTH_USERPROFILS]" & Environment.NewLine &
                               "  ([CdUser])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  DROP_EXISTING = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  SORT_IN_TEMPDB = OFF," & Environment.NewLine &
                               "  ONLINE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [INDEX]")
        ' Index on CdProfil. It serves sp_getcol_AUTH_USERPROFILS_CdProfil and the lookup SQL
        ' Server performs against AUTH_USERPROFILS_fk when a profile row is deleted.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [AUTH_USERPROFILS_idx2] ON [progs].[AUTH_USERPROFILS]" & Environment.NewLine &
                               "  ([CdProfil])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  DROP_EXISTING = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  SORT_IN_TEMPDB = OFF," & Environment.NewLine &
                               "  ONLINE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [INDEX]")
        ' Clustered primary key on the IDENTITY column IdUserProfil. This is the key used by
        ' Action_AUTH_USERPROFILS for update and delete and by sp_get_AUTH_USERPROFILS for reads.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_USERPROFILS]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_USERPROFILS_pk]" & Environment.NewLine &
                               "PRIMARY KEY CLUSTERED ([IdUserProfil])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  IGNORE_DUP_KEY = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [EDE]")
        ' Each user is linked to a given profile at most once. Linking user 7 to profile 5 a
        ' second time fails, whether by insert or by an update that repoints another link onto
        ' that same pair.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_USERPROFILS]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_USERPROFILS_uq]" & Environment.NewLine &
                               "UNIQUE NONCLUSTERED ([CdUser], [CdProfil])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  IGNORE_DUP_KEY = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [EDE]")
        ' Index on CdOrganisme. None of the procedures queued in this script filter on this
        ' column.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [AUTH_USERS_idx] ON [progs].[AUTH_USERS]" & Environment.NewLine &
                               "  ([CdOrganisme])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  DROP_EXISTING = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  SORT_IN_TEMPDB = OFF," & Environment.NewLine &
                               "  ONLINE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [INDEX]")
        ' Index on the bit column Active. As with CdOrganisme, none of the procedures queued here
        ' filter on it.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [AUTH_USERS_idx2] ON [progs].[AUTH_USERS]" & Environment.NewLine &
                               "  ([Active])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  DROP_EXISTING = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  SORT_IN_TEMPDB = OFF," & Environment.NewLine &
                               "  ONLINE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [INDEX]")
        ' Clustered primary key on IdUser. AUTH_USERPROFILS_fk2 needs this key to exist before it
        ' is created.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_USERS]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_USERS_pk]" & Environment.NewLine &
                               "PRIMARY KEY CLUSTERED ([IdUser])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  IGNORE_DUP_KEY = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [EDE]")
        ' WindowsIdentity is unique under French_CI_AS, so two identities that differ only in
        ' letter case are treated as the same user, and the second insert fails.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_USERS]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_USERS_uq]" & Environment.NewLine &
                               "UNIQUE NONCLUSTERED ([WindowsIdentity])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  IGNORE_DUP_KEY = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [EDE]")
        ' NomCourt is unique as well, so a user needs both a free WindowsIdentity and a free
        ' NomCourt. sp_getexists_AUTH_USERS checks both columns in a single count.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_USERS]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_USERS_uq2]" & Environment.NewLine &
                               "UNIQUE NONCLUSTERED ([NomCourt])" & Environment.NewLine &
                               "WITH (" & Environment.NewLine &
                               "  PAD_INDEX = OFF," & Environment.NewLine &
                               "  IGNORE_DUP_KEY = OFF," & Environment.NewLine &
                               "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                               "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               "ON [EDE]")
        ' Foreign keys come after every primary key and unique constraint, because this one
        ' references AUTH_PROFILS_uq. The pair makes a grant's application match its profile's
        ' application. For example, if profile 5 belongs to application 2, a right with CdProfil 5
        ' and CdApplication 3 is rejected. With NO ACTION, deleting that profile, or changing its
        ' CdApplication, fails while such rights exist.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_DROITAFFECTE]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_DROITAFFECTE_fk] FOREIGN KEY ([CdProfil], [CdApplication])" & Environment.NewLine &
                               "  REFERENCES [progs].[AUTH_PROFILS] ([IdProfil], [CdApplication])" & Environment.NewLine &
                               "  ON UPDATE NO ACTION" & Environment.NewLine &
                               "  ON DELETE NO ACTION")
        ' The right type of a grant must be defined for the same application as the grant.
        ' Combined with AUTH_DROITAFFECTE_fk, this means the profile and the right type of one row
        ' share one application. If profile 5 is in application 2 and type 'A1' exists only for
        ' application 1, no CdApplication value satisfies both keys, so that grant cannot be
        ' stored.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_DROITAFFECTE]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_DROITAFFECTE_fk2] FOREIGN KEY ([CdTypeDroit], [CdApplication])" & Environment.NewLine &
                               "  REFERENCES [progs].[AUTH_TYPEDROITS] ([IdTypeDroit], [CdApplication])" & Environment.NewLine &
                               "  ON UPDATE NO ACTION" & Environment.NewLine &
                               "  ON DELETE NO ACTION")
        ' Each right type must point to an existing application. Deleting an application that
        ' still has right types fails under NO ACTION. IdApplication is an IDENTITY column, so SQL
        ' Server does not allow it to be updated, and the ON UPDATE rule is never reached.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_TYPEDROITS]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_TYPEDROITS_fk] FOREIGN KEY ([CdApplication])" & Environment.NewLine &
                               "  REFERENCES [progs].[AUTH_APPLICATION] ([IdApplication])" & Environment.NewLine &
                               "  ON UPDATE NO ACTION" & Environment.NewLine &
                               "  ON DELETE NO ACTION")
        ' Each link must name an existing profile. Deleting a profile that still has user links
        ' fails under NO ACTION.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_USERPROFILS]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_USERPROFILS_fk] FOREIGN KEY ([CdProfil])" & Environment.NewLine &
                               "  REFERENCES [progs].[AUTH_PROFILS] ([IdProfil])" & Environment.NewLine &
                               "  ON UPDATE NO ACTION" & Environment.NewLine &
                               "  ON DELETE NO ACTION")
        ' Each link must name an existing user. Deleting a user that still has profile links fails
        ' under NO ACTION, and sp_getused_AUTH_USERS counts exactly those links.
        MyBase.EnqueueWithInfo("ALTER TABLE [progs].[AUTH_USERPROFILS]" & Environment.NewLine &
                               "ADD CONSTRAINT [AUTH_USERPROFILS_fk2] FOREIGN KEY ([CdUser])" & Environment.NewLine &
                               "  REFERENCES [progs].[AUTH_USERS] ([IdUser])" & Environment.NewLine &
                               "  ON UPDATE NO ACTION" & Environment.NewLine &
                               "  ON DELETE NO ACTION")
        ' Write procedure with one entry point per table. @MODE selects insert 'I', update 'U' or
        ' delete 'D'. The three IF blocks are independent, so any other mode value runs nothing
        ' and returns without error. On 'I', the incoming @IdApplication is ignored and then set
        ' from SCOPE_IDENTITY, which returns the identity created in this scope only. 'U' and 'D'
        ' match on @IdApplication alone and silently affect zero rows when no row has that id.
        ' Deleting an application still referenced by AUTH_TYPEDROITS raises a foreign key error.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.Action_AUTH_APPLICATION" & Environment.NewLine &
                               "       @MODE char(1)," & Environment.NewLine &
                               "       @IdApplication int OUTPUT," & Environment.NewLine &
                               "       @Nom varchar(20)," & Environment.NewLine &
                               "       @CodeApplication varchar(10)" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='I')" & Environment.NewLine &
                               "       BEGIN" & Environment.NewLine &
                               "            INSERT INTO progs.AUTH_APPLICATION" & Environment.NewLine &
                               "                   (Nom," & Environment.NewLine &
                               "                    CodeApplication)" & Environment.NewLine &
                               "            VALUES" & Environment.NewLine &
                               "                   (@Nom," & Environment.NewLine &
                               "                    @CodeApplication);" & Environment.NewLine &
                               "            SET @IdApplication = SCOPE_IDENTITY();" & Environment.NewLine &
                               "       END" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='U')" & Environment.NewLine &
                               "            UPDATE progs.AUTH_APPLICATION" & Environment.NewLine &
                               "            SET Nom=@Nom," & Environment.NewLine &
                               "                CodeApplication=@CodeApplication" & Environment.NewLine &
                               "            WHERE IdApplication=@IdApplication;" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='D')" & Environment.NewLine &
                               "            DELETE FROM progs.AUTH_APPLICATION" & Environment.NewLine &
                               "            WHERE IdApplication=@IdApplication;" & Environment.NewLine & Environment.NewLine &
                               "END")
        ' Same I/U/D dispatch as the other write procedures. 'U' rewrites every column, key
        ' columns included, so the caller must pass the full current row even to change one flag;
        ' passing 0 for the other flags would clear them. Moving a row to another profile,
        ' application or type is allowed, but still subject to the unique triple and both
        ' composite foreign keys. On 'I', @IdDroitAffecte receives the new identity.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.Action_AUTH_DROITAFFECTE" & Environment.NewLine &
                               "       @MODE char(1)," & Environment.NewLine &
                               "       @IdDroitAffecte int OUTPUT," & Environment.NewLine &
                               "       @CdProfil int," & Environment.NewLine &
                               "       @CdApplication int," & Environment.NewLine &
                               "       @CdTypeDroit varchar(20)," & Environment.NewLine &
                               "       @Acces bit," & Environment.NewLine &
                               "       @Visualisation bit," & Environment.NewLine &
                               "       @Execution bit," & Environment.NewLine &
                               "       @Ajout bit," & Environment.NewLine &
                               "       @Modification bit," & Environment.NewLine &
                               "       @Suppression bit" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='I')" & Environment.NewLine &
                               "       BEGIN" & Environment.NewLine &
                               "            INSERT INTO progs.AUTH_DROITAFFECTE" & Environment.NewLine &
                               "                   (CdProfil," & Environment.NewLine &
                               "                    CdApplication," & Environment.NewLine &
                               "                    CdTypeDroit," & Environment.NewLine &
                               "                    Acces," & Environment.NewLine &
                               "                    Visualisation," & Environment.NewLine &
                               "                    Execution," & Environment.NewLine &
                               "                    Ajout," & Environment.NewLine &
                               "                    Modification," & Environment.NewLine &
                               "                    Suppression)" & Environment.NewLine &
                               "            VALUES" & Environment.NewLine &
                               "                   (@CdProfil," & Environment.NewLine &
                               "                    @CdApplication," & Environment.NewLine &
                               "                    @CdTypeDroit," & Environment.NewLine &
                               "                    @Acces," & Environment.NewLine &
                               "                    @Visualisation," & Environment.NewLine &
                               "                    @Execution," & Environment.NewLine &
                               "                    @Ajout," & Environment.NewLine &
                               "                    @Modification," & Environment.NewLine &
                               "                    @Suppression);" & Environment.NewLine &
                               "            SET @IdDroitAffecte = SCOPE_IDENTITY();" & Environment.NewLine &
                               "       END" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='U')" & Environment.NewLine &
                               "            UPDATE progs.AUTH_DROITAFFECTE" & Environment.NewLine &
                               "            SET CdProfil=@CdProfil," & Environment.NewLine &
                               "                CdApplication=@CdApplication," & Environment.NewLine &
                               "                CdTypeDroit=@CdTypeDroit," & Environment.NewLine &
                               "                Acces=@Acces," & Environment.NewLine &
                               "                Visualisation=@Visualisation," & Environment.NewLine &
                               "                Execution=@Execution," & Environment.NewLine &
                               "                Ajout=@Ajout," & Environment.NewLine &
                               "                Modification=@Modification," & Environment.NewLine &
                               "                Suppression=@Suppression" & Environment.NewLine &
                               "            WHERE IdDroitAffecte=@IdDroitAffecte;" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='D')" & Environment.NewLine &
                               "            DELETE FROM progs.AUTH_DROITAFFECTE" & Environment.NewLine &
                               "            WHERE IdDroitAffecte=@IdDroitAffecte;" & Environment.NewLine & Environment.NewLine &
                               "END")
        ' 'U' may change CdApplication. When AUTH_DROITAFFECTE rows reference the profile through
        ' the composite key, that update fails under ON UPDATE NO ACTION, so a profile with
        ' assigned rights stays bound to its application. 'D' fails while rights or user links
        ' still reference the profile. On 'I', @IdProfil receives the new identity.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.Action_AUTH_PROFILS" & Environment.NewLine &
                               "       @MODE char(1)," & Environment.NewLine &
                               "       @IdProfil int OUTPUT," & Environment.NewLine &
                               "       @CdApplication int," & Environment.NewLine &
                               "       @NomProfil varchar(20)" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='I')" & Environment.NewLine &
                               "       BEGIN" & Environment.NewLine &
                               "            INSERT INTO progs.AUTH_PROFILS" & Environment.NewLine &
                               "                   (CdApplication," & Environment.NewLine &
                               "                    NomProfil)" & Environment.NewLine &
                               "            VALUES" & Environment.NewLine &
                               "                   (@CdApplication," & Environment.NewLine &
                               "                    @NomProfil);" & Environment.NewLine &
                               "            SET @IdProfil = SCOPE_IDENTITY();" & Environment.NewLine &
                               "       END" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='U')" & Environment.NewLine &
                               "            UPDATE progs.AUTH_PROFILS" & Environment.NewLine &
                               "            SET CdApplication=@CdApplication," & Environment.NewLine &
                               "                NomProfil=@NomProfil" & Environment.NewLine &
                               "            WHERE IdProfil=@IdProfil;" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='D')" & Environment.NewLine &
                               "            DELETE FROM progs.AUTH_PROFILS" & Environment.NewLine &
                               "            WHERE IdProfil=@IdProfil;" & Environment.NewLine & Environment.NewLine &
                               "END")
        ' There is no OUTPUT parameter, because the caller supplies the code;
        ' sp_getexists_AUTH_TYPEDROITS can check for a clash before insert. The WHERE clause of
        ' 'U' already requires CdApplication=@CdApplication, so the SET writes back the same value
        ' and only Libelle actually changes. 'D' fails while AUTH_DROITAFFECTE rows use the pair,
        ' and sp_getused_AUTH_TYPEDROITS counts those rows beforehand.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.Action_AUTH_TYPEDROITS" & Environment.NewLine &
                               "       @MODE char(1)," & Environment.NewLine &
                               "       @IdTypeDroit varchar(20)," & Environment.NewLine &
                               "       @CdApplication int," & Environment.NewLine &
                               "       @Libelle varchar(50)" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='I')" & Environment.NewLine &
                               "       BEGIN" & Environment.NewLine &
                               "            INSERT INTO progs.AUTH_TYPEDROITS" & Environment.NewLine &
                               "                   (IdTypeDroit," & Environment.NewLine &
                               "                    CdApplication," & Environment.NewLine &
                               "                    Libelle)" & Environment.NewLine &
                               "            VALUES" & Environment.NewLine &
                               "                   (@IdTypeDroit," & Environment.NewLine &
                               "                    @CdApplication," & Environment.NewLine &
                               "                    @Libelle);" & Environment.NewLine &
                               "        END" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='U')" & Environment.NewLine &
                               "            UPDATE progs.AUTH_TYPEDROITS" & Environment.NewLine &
                               "            SET CdApplication=@CdApplication," & Environment.NewLine &
                               "                Libelle=@Libelle" & Environment.NewLine &
                               "            WHERE ((IdTypeDroit=@IdTypeDroit) AND (CdApplication=@CdApplication));" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='D')" & Environment.NewLine &
                               "            DELETE FROM progs.AUTH_TYPEDROITS" & Environment.NewLine &
                               "            WHERE ((IdTypeDroit=@IdTypeDroit) AND (CdApplication=@CdApplication));" & Environment.NewLine & Environment.NewLine &
                               "END")
        ' 'U' can repoint an existing link to another user or profile. The change is still checked
        ' against both foreign keys and the unique pair on CdUser and CdProfil. On 'I',
        ' @IdUserProfil receives the new identity.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.Action_AUTH_USERPROFILS" & Environment.NewLine &
                               "       @MODE char(1)," & Environment.NewLine &
                               "       @IdUserProfil  int OUTPUT," & Environment.NewLine &
                               "       @CdUser int," & Environment.NewLine &
                               "       @CdProfil int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='I')" & Environment.NewLine &
                               "       BEGIN" & Environment.NewLine &
                               "            INSERT INTO progs.AUTH_USERPROFILS" & Environment.NewLine &
                               "                   (CdUser," & Environment.NewLine &
                               "                    CdProfil)" & Environment.NewLine &
                               "            VALUES" & Environment.NewLine &
                               "                   (@CdUser," & Environment.NewLine &
                               "                    @CdProfil);" & Environment.NewLine &
                               "            SET @IdUserProfil = SCOPE_IDENTITY();" & Environment.NewLine &
                               "       END" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='U')" & Environment.NewLine &
                               "            UPDATE progs.AUTH_USERPROFILS" & Environment.NewLine &
                               "            SET CdUser=@CdUser," & Environment.NewLine &
                               "                CdProfil=@CdProfil" & Environment.NewLine &
                               "            WHERE IdUserProfil=@IdUserProfil;" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='D')" & Environment.NewLine &
                               "            DELETE FROM progs.AUTH_USERPROFILS" & Environment.NewLine &
                               "            WHERE IdUserProfil=@IdUserProfil;" & Environment.NewLine & Environment.NewLine &
                               "END")
        ' @Active is char(1) while the column is bit, so SQL Server converts it implicitly: '1'
        ' stores 1 and '0' stores 0. 'U' overwrites every column, including the nullable Domaine
        ' and AllowedOrganismes, so passing NULL for them clears them. WindowsIdentity and
        ' NomCourt must stay unique on both insert and update. 'D' fails while AUTH_USERPROFILS
        ' rows reference the user.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.Action_AUTH_USERS" & Environment.NewLine &
                               "       @MODE char(1)," & Environment.NewLine &
                               "       @IdUser int OUTPUT," & Environment.NewLine &
                               "       @Active char(1)," & Environment.NewLine &
                               "       @WindowsIdentity varchar(50)," & Environment.NewLine &
                               "       @Domaine varchar(20)," & Environment.NewLine &
                               "       @NomCourt varchar(10)," & Environment.NewLine &
                               "       @Nom varchar(30)," & Environment.NewLine &
                               "       @Prenom varchar(30)," & Environment.NewLine &
                               "       @CdOrganisme char(5)," & Environment.NewLine &
                               "       @AllowedOrganismes varchar(100)" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='I')" & Environment.NewLine &
                               "       BEGIN" & Environment.NewLine &
                               "            INSERT INTO progs.AUTH_USERS" & Environment.NewLine &
                               "                   (Active," & Environment.NewLine &
                               "                    WindowsIdentity," & Environment.NewLine &
                               "                    Domaine," & Environment.NewLine &
                               "                    NomCourt," & Environment.NewLine &
                               "                    Nom," & Environment.NewLine &
                               "                    Prenom," & Environment.NewLine &
                               "                    CdOrganisme," & Environment.NewLine &
                               "                    AllowedOrganismes)" & Environment.NewLine &
                               "            VALUES" & Environment.NewLine &
                               "                   (@Active," & Environment.NewLine &
                               "                    @WindowsIdentity," & Environment.NewLine &
                               "                    @Domaine," & Environment.NewLine &
                               "                    @NomCourt," & Environment.NewLine &
                               "                    @Nom," & Environment.NewLine &
                               "                    @Prenom," & Environment.NewLine &
                               "                    @CdOrganisme," & Environment.NewLine &
                               "                    @AllowedOrganismes);" & Environment.NewLine &
                               "            SET @IdUser = SCOPE_IDENTITY();" & Environment.NewLine &
                               "       END" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='U')" & Environment.NewLine &
                               "            UPDATE progs.AUTH_USERS" & Environment.NewLine &
                               "            SET Active=@Active," & Environment.NewLine &
                               "                WindowsIdentity=@WindowsIdentity," & Environment.NewLine &
                               "                Domaine=@Domaine," & Environment.NewLine &
                               "                NomCourt=@NomCourt," & Environment.NewLine &
                               "                Nom=@Nom," & Environment.NewLine &
                               "                Prenom=@Prenom," & Environment.NewLine &
                               "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                               "                AllowedOrganismes=@AllowedOrganismes" & Environment.NewLine &
                               "            WHERE IdUser=@IdUser;" & Environment.NewLine & Environment.NewLine &
                               "       IF (@MODE='D')" & Environment.NewLine &
                               "            DELETE FROM progs.AUTH_USERS" & Environment.NewLine &
                               "            WHERE IdUser=@IdUser;" & Environment.NewLine & Environment.NewLine &
                               "END")
        ' Each single-row reader filters on its table's full key, so it returns zero or one row.
        ' SELECT * returns columns in the order of the CREATE TABLE statements above, so adding a
        ' column to a table changes the shape these procedures return.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_get_AUTH_APPLICATION" & Environment.NewLine &
                               "       @IdApplication int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_APPLICATION" & Environment.NewLine &
                               "  WHERE IdApplication=@IdApplication;" & Environment.NewLine &
                               "END")
        ' Reads one assigned right by IdDroitAffecte, including all six flags. It returns an empty
        ' result when the id does not exist.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_get_AUTH_DROITAFFECTE" & Environment.NewLine &
                               "       @IdDroitAffecte int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_DROITAFFECTE" & Environment.NewLine &
                               "  WHERE IdDroitAffecte=@IdDroitAffecte;" & Environment.NewLine &
                               "END")
        ' Reads one profile by IdProfil. The result includes CdApplication, which callers need
        ' when writing rights for that profile, because the composite foreign key checks it.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_get_AUTH_PROFILS" & Environment.NewLine &
                               "       @IdProfil int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_PROFILS" & Environment.NewLine &
                               "  WHERE IdProfil=@IdProfil;" & Environment.NewLine &
                               "END")
        ' Takes both parts of the right type's primary key. A code alone could match one row per
        ' application, so both values are required to get at most one row back.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_get_AUTH_TYPEDROITS" & Environment.NewLine &
                               "       @IdTypeDroit varchar(20)," & Environment.NewLine &
                               "       @CdApplication int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_TYPEDROITS" & Environment.NewLine &
                               "  WHERE ((IdTypeDroit=@IdTypeDroit) AND (CdApplication=@CdApplication));" & Environment.NewLine &
                               "END")
        ' Reads one user-profile link by its identity IdUserProfil.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_get_AUTH_USERPROFILS" & Environment.NewLine &
                               "       @IdUserProfil int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_USERPROFILS" & Environment.NewLine &
                               "  WHERE IdUserProfil=@IdUserProfil;" & Environment.NewLine &
                               "END")
        ' Reads one user by IdUser. Domaine and AllowedOrganismes may come back NULL, since they
        ' are the nullable columns of AUTH_USERS.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_get_AUTH_USERS" & Environment.NewLine &
                               "       @IdUser int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_USERS" & Environment.NewLine &
                               "  WHERE IdUser=@IdUser;" & Environment.NewLine &
                               "END")
        ' Returns the whole AUTH_APPLICATION table. There is no ORDER BY, so the row order is not
        ' guaranteed, and callers that need an order must sort the rows themselves.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_APPLICATION" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_APPLICATION;" & Environment.NewLine &
                               "END")
        ' Returns every assigned right across all profiles and applications, with no filter and no
        ' guaranteed order.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_DROITAFFECTE_All" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_DROITAFFECTE;" & Environment.NewLine &
                               "END")
        ' Returns all rights held by one profile, with one row per right type. Because of the
        ' unique triple, a profile cannot have two rows for the same type of the same application.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_DROITAFFECTE_Profil" & Environment.NewLine &
                               "       @CdProfil int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_DROITAFFECTE" & Environment.NewLine &
                               "  WHERE CdProfil=@CdProfil;" & Environment.NewLine &
                               "END")
        ' Returns every profile's grant for one right type in one application. Both values are
        ' needed because the same type code may exist in several applications.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_DROITAFFECTE_TypeDroit" & Environment.NewLine &
                               "       @CdTypeDroit varchar(20)," & Environment.NewLine &
                               "       @CdApplication int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_DROITAFFECTE" & Environment.NewLine &
                               "  WHERE ((CdApplication=@CdApplication) AND (CdTypeDroit=@CdTypeDroit));" & Environment.NewLine &
                               "END")
        ' Returns every profile of every application, with no filter and no guaranteed order.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_PROFILS_All" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_PROFILS;" & Environment.NewLine &
                               "END")
        ' Returns the profiles of one application. The result is empty for an application with no
        ' profiles, or for an id that does not exist.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_PROFILS_CdApplication" & Environment.NewLine &
                               "       @CdApplication int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_PROFILS" & Environment.NewLine &
                               "  WHERE CdApplication=@CdApplication;" & Environment.NewLine &
                               "END")
        ' Returns all right types of all applications. The same code may appear once per
        ' application.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_TYPEDROITS_All" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_TYPEDROITS;" & Environment.NewLine &
                               "END")
        ' Returns the right types defined for one application. Within this result, the codes are
        ' unique under French_CI_AS.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_TYPEDROITS_CdApplication" & Environment.NewLine &
                               "       @CdApplication int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_TYPEDROITS" & Environment.NewLine &
                               "  WHERE CdApplication=@CdApplication;" & Environment.NewLine &
                               "END")
        ' Returns every user-profile link, with no filter and no guaranteed order.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_USERPROFILS_All" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_USERPROFILS;" & Environment.NewLine &
                               "END")
        ' Returns the links of one profile, meaning the users assigned to it, as CdUser values
        ' that callers resolve through sp_get_AUTH_USERS.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_USERPROFILS_CdProfil" & Environment.NewLine &
                               "       @CdProfil int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_USERPROFILS" & Environment.NewLine &
                               "  WHERE CdProfil=@CdProfil;" & Environment.NewLine &
                               "END")
        ' Returns the links of one user, meaning the profiles assigned to that user. Each profile
        ' appears at most once because of AUTH_USERPROFILS_uq.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_USERPROFILS_CdUser" & Environment.NewLine &
                               "       @CdUser int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_USERPROFILS" & Environment.NewLine &
                               "  WHERE CdUser=@CdUser;" & Environment.NewLine &
                               "END")
        ' Returns every user, active or not. Filtering on Active is left to the caller.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_AUTH_USERS_All" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "  SELECT * FROM progs.AUTH_USERS;" & Environment.NewLine &
                               "END")
        ' Returns a single count instead of a row. Because CodeApplication is unique, the count is
        ' 0 or 1, and the comparison is case-insensitive, so 'abc' finds an existing 'ABC'. A
        ' result of 1 means inserting that code through Action_AUTH_APPLICATION would fail.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getexists_AUTH_APPLICATION" & Environment.NewLine &
                               "       @CodeApplication varchar(10)" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     SELECT count(*)" & Environment.NewLine &
                               "     FROM progs.AUTH_APPLICATION" & Environment.NewLine &
                               "     WHERE CodeApplication=@CodeApplication;" & Environment.NewLine &
                               "END")
        ' Counts rows on the full primary key of AUTH_TYPEDROITS, so the result is 0 or 1. A
        ' result of 1 means an insert of that code for that application would violate the key.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getexists_AUTH_TYPEDROITS" & Environment.NewLine &
                               "       @IdTypeDroit varchar(20)," & Environment.NewLine &
                               "       @CdApplication int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     SELECT count(*)" & Environment.NewLine &
                               "     FROM progs.AUTH_TYPEDROITS" & Environment.NewLine &
                               "     WHERE ((IdTypeDroit=@IdTypeDroit) AND (CdApplication=@CdApplication));" & Environment.NewLine &
                               "END")
        ' The OR clause checks both unique columns at once. The count can reach 2 when the
        ' identity matches one user and the short name matches another, so callers should test for
        ' a value above zero rather than for 1. A single user matching on both columns counts
        ' once.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getexists_AUTH_USERS" & Environment.NewLine &
                               "       @WindowsIdentity varchar(50)," & Environment.NewLine &
                               "       @NomCourt varchar(10)" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     SELECT count(*)" & Environment.NewLine &
                               "     FROM progs.AUTH_USERS" & Environment.NewLine &
                               "     WHERE ((WindowsIdentity=@WindowsIdentity) OR (NomCourt=@NomCourt));" & Environment.NewLine &
                               "END")
        ' Counts users with a given IdUser; since this is the primary key, the result is 0 or 1.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getexists_AUTH_USERS_From_ID" & Environment.NewLine &
                               "       @IdUser int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     SELECT count(*)" & Environment.NewLine &
                               "     FROM progs.AUTH_USERS" & Environment.NewLine &
                               "     WHERE IdUser=@IdUser;" & Environment.NewLine &
                               "END")
        ' Adds three counts of rows that reference the application. For example, application 3
        ' with 4 assigned rights, 2 profiles and 3 right types returns 9. User links are not
        ' counted, because they reach an application only through profiles, which are already
        ' included. Because count(*) never returns NULL, @Nb stays a number, and the result is one
        ' unnamed column.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getused_AUTH_APPLICATION" & Environment.NewLine &
                               "       @CdApplication int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine & Environment.NewLine &
                               "     DECLARE @Nb int;" & Environment.NewLine &
                               "     SET @Nb = 0;" & Environment.NewLine & Environment.NewLine &
                               "     SET @Nb = @Nb + (SELECT count(*)" & Environment.NewLine &
                               "                      FROM progs.AUTH_DROITAFFECTE" & Environment.NewLine &
                               "                      WHERE CdApplication=@CdApplication);" & Environment.NewLine & Environment.NewLine & Environment.NewLine &
                               "     SET @Nb = @Nb + (SELECT count(*)" & Environment.NewLine &
                               "                      FROM progs.AUTH_PROFILS" & Environment.NewLine &
                               "                      WHERE CdApplication=@CdApplication);" & Environment.NewLine & Environment.NewLine &
                               "     SET @Nb = @Nb + (SELECT count(*)" & Environment.NewLine &
                               "                      FROM progs.AUTH_TYPEDROITS" & Environment.NewLine &
                               "                      WHERE CdApplication=@CdApplication);" & Environment.NewLine & Environment.NewLine &
                               "     SELECT @Nb;" & Environment.NewLine & Environment.NewLine &
                               "END")
        ' Counts assigned rights that use one right type of one application. A nonzero result
        ' means deleting that type through Action_AUTH_TYPEDROITS fails on AUTH_DROITAFFECTE_fk2.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getused_AUTH_TYPEDROITS" & Environment.NewLine &
                               "       @CdTypeDroit varchar(20)," & Environment.NewLine &
                               "       @CdApplication int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     SELECT count(*)" & Environment.NewLine &
                               "     FROM progs.AUTH_DROITAFFECTE" & Environment.NewLine &
                               "     WHERE ((CdTypeDroit=@CdTypeDroit) AND (CdApplication=@CdApplication));" & Environment.NewLine &
                               "END")
        ' Counts the profile links of one user. A nonzero result means deleting that user through
        ' Action_AUTH_USERS fails on AUTH_USERPROFILS_fk2 until the links are removed.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getused_AUTH_USERS" & Environment.NewLine &
                               "       @CdUser int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     SELECT count(*)" & Environment.NewLine &
                               "     FROM progs.AUTH_USERPROFILS" & Environment.NewLine &
                               "     WHERE CdUser=@CdUser;" & Environment.NewLine &
                               "END")
    End Sub

#End Region ' Méthodes d'instance

End Class

End Namespace
