Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Schema step 143 to 144: gives REF_ORGANISME three Bellemex identifiers and extends its write
    ''' procedure to carry them.
    ''' </summary>
    Friend NotInheritable Class Version0143To0144Updater

        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Builds the step with no arguments of its own and gives the base updater a worker from
        ''' InterServicesDataWorker.NewInstance and a new InterServicesDataChecker. The class
        ''' declares no fields, so this constructor call is all the setup an instance gets before
        ''' the base class asks it for SQL.
        ''' </summary>
        Public Sub New()
            ' The numbers 143 and 144 appear in the same order as the "143 to 144" step in the
            ' class summary and must stay in line with it. Every statement queued below assumes a
            ' database at 143, where REF_ORGANISME does not yet have the three Bellemex columns.
            ' Running this SQL against another version would fail when the columns already exist,
            ' or would leave the procedure out of step with the table.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 143, 144)
        End Sub

        ''' <summary>
        ''' Overrides the base hook named for filling the step's SQL commands and only delegates, so
        ''' every command of this step comes from Maj_Organisme. The statements are queued through
        ''' Enqueue calls rather than run on the spot. Their queue order is the order in which they
        ''' are added, which the ordering rules inside Maj_Organisme rely on.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' A further change for this same step would be queued here, after this call, or inside
            ' Maj_Organisme. Anything that reads or writes the Bellemex columns or calls the new
            ' procedure signature must be queued after this point.
            Maj_Organisme()
        End Sub

        Private Sub Maj_Organisme()
            ' The columns are created before the UPDATE and the procedure below, because both
            ' refer to them. Their sizes match the procedure parameters: varchar(5), varchar(5)
            ' and varchar(20).
            EnqueueCreateColumn("dbo", "REF_ORGANISME", "IdentifiantChambreBellemex", "varchar(5)", False)
            ' The UPDATE below stores 'ELE' here for 'CAIAE', which is three characters and within
            ' the five allowed. 'CARA', in the column created just before, uses four of its five.
            ' Resizing this column means resizing @PrefixeServiceBellemex in the ALTER below as
            ' well, since the procedure passes that parameter straight into this column in both
            ' 'I' and 'U' modes.
            EnqueueCreateColumn("dbo", "REF_ORGANISME", "PrefixeServiceBellemex", "varchar(5)", False)
            ' 'S-ELEVAGE' is nine characters, so the UPDATE fits in varchar(20) with eleven to
            ' spare. The procedure's @ServiceBellemex is also varchar(20) and is written unchanged
            ' into this column on insert and update. The column and the parameter therefore have
            ' to be widened or narrowed together.
            EnqueueCreateColumn("dbo", "REF_ORGANISME", "ServiceBellemex", "varchar(20)", False)
            ' Only organisation 'CAIAE' gets values here. Other rows keep whatever the new columns
            ' hold after creation.
            Enqueue("UPDATE dbo.REF_ORGANISME SET IdentifiantChambreBellemex='CARA', PrefixeServiceBellemex='ELE', ServiceBellemex='S-ELEVAGE' WHERE IdOrganisme='CAIAE';")

            ' Dispatches on @MODE: 'I' inserts, 'U' overwrites every column of the row with that
            ' IdOrganisme, and 'D' deletes that row. Any other value does nothing. IdOrganisme is
            ' the key and is never changed by 'U'. The three new parameters have no default, so
            ' every caller must now pass them, NULL included. A string longer than its parameter
            ' is cut to fit without an error, so parameter sizes must follow column sizes. In 'U'
            ' mode a NULL argument clears the stored value; there is no keep-existing option.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_REF_ORGANISME" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdOrganisme char(5)," & Environment.NewLine &
                            "       @LibelleCourt varchar(10)," & Environment.NewLine &
                            "       @LibelleLong varchar(100)," & Environment.NewLine &
                            "       @EstExterne bit," & Environment.NewLine &
                            "       @Denomination varchar(100)," & Environment.NewLine &
                            "       @Adresse1 varchar(100)," & Environment.NewLine &
                            "       @Adresse2 varchar(100)," & Environment.NewLine &
                            "       @CPostal varchar(5)," & Environment.NewLine &
                            "       @Ville varchar(50)," & Environment.NewLine &
                            "       @Telephone varchar(20)," & Environment.NewLine &
                            "       @Fax varchar(20)," & Environment.NewLine &
                            "       @Mail varchar(50)," & Environment.NewLine &
                            "       @DtDebValidite datetime," & Environment.NewLine &
                            "       @DtFinValidite datetime," & Environment.NewLine &
                            "       @CodeComptabilite varchar(3)," & Environment.NewLine &
                            "       @NomService varchar(50)," & Environment.NewLine &
                            "       @IdentifiantChambreBellemex varchar(5)," & Environment.NewLine &
                            "       @PrefixeServiceBellemex varchar(5)," & Environment.NewLine &
                            "       @ServiceBellemex varchar(20)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "     BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.REF_ORGANISME" & Environment.NewLine &
                            "                   (IdOrganisme," & Environment.NewLine &
                            "                    LibelleCourt," & Environment.NewLine &
                            "                    LibelleLong," & Environment.NewLine &
                            "                    EstExterne," & Environment.NewLine &
                            "                    Denomination," & Environment.NewLine &
                            "                    Adresse1," & Environment.NewLine &
                            "                    Adresse2," & Environment.NewLine &
                            "                    CPostal," & Environment.NewLine &
                            "                    Ville," & Environment.NewLine &
                            "                    Telephone," & Environment.NewLine &
                            "                    Fax," & Environment.NewLine &
                            "                    Mail," & Environment.NewLine &
                            "                    DtDebValidite," & Environment.NewLine &
                            "                    DtFinValidite," & Environment.NewLine &
                            "                    CodeComptabilite," & Environment.NewLine &
                            "                    NomService," & Environment.NewLine &
                            "                    IdentifiantChambreBellemex," & Environment.NewLine &
                            "                    PrefixeServiceBellemex," & Environment.NewLine &
                            "                    ServiceBellemex)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@IdOrganisme," & Environment.NewLine &
                            "                    @LibelleCourt," & Environment.NewLine &
                            "                    @LibelleLong," & Environment.NewLine &
                            "                    @EstExterne," & Environment.NewLine &
                            "                    @Denomination," & Environment.NewLine &
                            "                    @Adresse1," & Environment.NewLine &
                            "                    @Adresse2," & Environment.NewLine &
                            "                    @CPostal," & Environment.NewLine &
                            "                    @Ville," & Environment.NewLine &
                            "                    @Telephone," & Environment.NewLine &
                            "                    @Fax," & Environment.NewLine &
                            "                    @Mail," & Environment.NewLine &
                            "                    @DtDebValidite," & Environment.NewLine &
                            "                    @DtFinValidite," & Environment.NewLine &
                            "                    @CodeComptabilite," & Environment.NewLine &
                            "                    @NomService," & Environment.NewLine &
                            "                    @IdentifiantChambreBellemex," & Environment.NewLine &
                            "                    @PrefixeServiceBellemex," & Environment.NewLine &
                            "                    @ServiceBellemex);" & Environment.NewLine &
                            "     END" & Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.REF_ORGANISME" & Environment.NewLine &
                            "            SET LibelleCourt=@LibelleCourt," & Environment.NewLine &
                            "                LibelleLong=@LibelleLong," & Environment.NewLine &
                            "                EstExterne=@EstExterne," & Environment.NewLine &
                            "                Denomination=@Denomination," & Environment.NewLine &
                            "                Adresse1=@Adresse1," & Environment.NewLine &
                            "                Adresse2=@Adresse2," & Environment.NewLine &
                            "                CPostal=@CPostal," & Environment.NewLine &
                            "                Ville=@Ville," & Environment.NewLine &
                            "                Telephone=@Telephone," & Environment.NewLine &
                            "                Fax=@Fax," & Environment.NewLine &
                            "                Mail=@Mail," & Environment.NewLine &
                            "                DtDebValidite=@DtDebValidite," & Environment.NewLine &
                            "                DtFinValidite=@DtFinValidite," & Environment.NewLine &
                            "                CodeComptabilite=@CodeComptabilite," & Environment.NewLine &
                            "                NomService=@NomService," & Environment.NewLine &
                            "                IdentifiantChambreBellemex=@IdentifiantChambreBellemex," & Environment.NewLine &
                            "                PrefixeServiceBellemex=@PrefixeServiceBellemex," & Environment.NewLine &
                            "                ServiceBellemex=@ServiceBellemex" & Environment.NewLine &
                            "            WHERE IDOrganisme=@IDOrganisme;" & Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.REF_ORGANISME" & Environment.NewLine &
                            "            WHERE IdOrganisme = @IdOrganisme;" & Environment.NewLine &
                            "END")
        End Sub

    End Class

End Namespace
