' Creates the parameter table REF_PARAM, with two procedures to read it, and then seeds it with
' its first rows. Each row is keyed by a code and holds one text, date or integer value plus a
' description. The constructor hands the base updater a data worker, a new checker and the pair
' 148, 149. FillSqlCommands queues the table creation ahead of the inserts, because the inserts
' need the table to exist. Later steps in this document add a RefBoolean column and further rows
' to the same table.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0148To0149Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 148, 149)
        End Sub
#End Region

#Region "Méthodes surchargées"
        ''' <summary>
        ''' Remplissage de la liste de commandes SQL à exécuter pour mettre à jour la base de données
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Must stay ahead of Fill_REF_PARAM, since every INSERT there targets a table that
            ' only exists once the statements queued here have run.
            Create_REF_PARAM()
            Fill_REF_PARAM()
        End Sub
#End Region

#Region "Création de la table REF_PARAM et ses procédures"
        Private Sub Create_REF_PARAM()
            ' CodeRef is the clustered primary key, so each code appears at most once and an
            ' insert repeating an existing code fails. French_CI_AS makes text comparisons
            ' case-insensitive, so 'prel_auto_min_jours' finds the same row as
            ' 'PREL_AUTO_MIN_JOURS'.
            EnqueueWithInfo("CREATE TABLE dbo.REF_PARAM (" & Environment.NewLine &
                            "  CodeRef varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  RefTexte varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  RefDate datetime NULL," & Environment.NewLine &
                            "  RefNombre int NULL," & Environment.NewLine &
                            "  Commentaire varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  CONSTRAINT REF_PARAM_pk PRIMARY KEY CLUSTERED (CodeRef)" & Environment.NewLine &
                            "    WITH (" & Environment.NewLine &
                            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [PRIMARY]")

            ' Each CREATE PROCEDURE is queued as a separate statement because SQL Server requires
            ' it to start its batch. This one returns every row sorted by CodeRef, or an empty
            ' result set when the table is empty.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_REF_PARAM_All" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM dbo.REF_PARAM" & Environment.NewLine &
                            "  ORDER BY CodeRef" & Environment.NewLine &
                            "END")

            ' Returns zero or one row, since CodeRef is the primary key, and the case-insensitive
            ' collation makes the lookup ignore letter case.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_REF_PARAM" & Environment.NewLine &
                           "       @CodeRef varchar(20)" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "  SELECT *" & Environment.NewLine &
                           "  FROM dbo.REF_PARAM" & Environment.NewLine &
                           "  WHERE (CodeRef=@CodeRef)" & Environment.NewLine &
                           "END")
        End Sub
#End Region

#Region "Remplissage de la table REF_PARAM"
        Private Sub Fill_REF_PARAM()
            ' Doubled quotes such as d''adresses are the T-SQL escape for an apostrophe inside a
            ' literal. Each row fills only the value column its kind needs and leaves the others
            ' NULL.
            Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, Commentaire) " &
                    "VALUES ('MAJ_RESTE_MAIL_DEST','contact@billing-office.example', NULL, NULL, 'Liste d''adresses mail pour les destinataires de la mises à jour de l''état des restes.');")
            ' The minimum and maximum day counts are a pair stored in RefNombre, 15 here and 90 in
            ' the next row, with RefTexte left NULL.
            Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, Commentaire) " &
                    "VALUES ('PREL_AUTO_MIN_JOURS',NULL, NULL, 15, 'Nombre de jour minimum pour proposer l''échéance du prélèvement automatique.');")
            Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, Commentaire) " &
                    "VALUES ('PREL_AUTO_MAX_JOURS',NULL, NULL, 90, 'Nombre de jour maximum pour proposer l''échéance du prélèvement automatique.');")
            ' RefTexte holds several recipients in one string separated by semicolons, so the
            ' whole list must fit the column's 250 characters.
            Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, Commentaire) " &
                    "VALUES ('COMPTA_DEST_MAIL','agent.un@billing-office.example;agent.deux@billing-office.example;agent.trois@billing-office.example', NULL, NULL, 'Liste d''adresses mail pour les destinataire des envois de fichiers à la comptabilité.');")
            ' The switch is stored as the text '1' in RefTexte, and the 149 to 150 step below
            ' converts it into the RefBoolean column.
            Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, Commentaire) " &
                    "VALUES ('EXP_MUSE_FILL_PX_HT','1', NULL, NULL, 'Export MUSE - Remplissage du prix unitaire HT : 0 = Zone non remplie (sauf anciens tarifs) ; 1 = Zone toujours remplie');")
            ' The four mention rows, L1 to L4, each hold one line of text, so each line must fit
            ' within RefTexte's 250 characters.
            Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, Commentaire) " &
                    "VALUES ('MENTION_ATM_L1','Facturé au nom et pour le compte de l''ATM Ruminants', NULL, NULL, 'Ligne n°1 de la mention obligatoire sur les factures avec C.I.E pour l''A.T.M');")
            Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, Commentaire) " &
                    "VALUES ('MENTION_ATM_L2','sise Tour Mattei - 207 rue de Bercy - 75012 PARIS', NULL, NULL, 'Ligne n°2 de la mention obligatoire sur les factures avec C.I.E pour l''A.T.M');")
            Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, Commentaire) " &
                    "VALUES ('MENTION_ATM_L3','N° TVA ATM RUMINANTS : FR41798936274', NULL, NULL, 'Ligne n°3 de la mention obligatoire sur les factures avec C.I.E pour l''A.T.M');")
            Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, Commentaire) " &
                    "VALUES ('MENTION_ATM_L4','Option pour les débits autorisant les éleveurs à déduire la TVA', NULL, NULL, 'Ligne n°4 de la mention obligatoire sur les factures avec C.I.E pour l''A.T.M');")
        End Sub
#End Region

    End Class
End Namespace
