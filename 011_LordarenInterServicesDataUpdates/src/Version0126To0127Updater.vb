Namespace Lordaren.InterServices.Data.Updates
   ''' <summary>
   ''' This class moves the schema from version 126 to 127 in one step. It adds the poultry
   ''' hardship-fund flag and count, a detail table of poultry types per contribution type, and the
   ''' procedures and view that expose them.
   ''' </summary>
   Friend NotInheritable Class Version0126To0127Updater
      Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

      ''' <summary>
      ''' Everything the base class needs is supplied here: a worker from
      ''' InterServicesDataWorker.NewInstance, a newly created InterServicesDataChecker, and the
      ''' version pair. The constructor takes no arguments, so an instance can be created without
      ''' any setup by the caller. It queues no SQL itself. The statements are queued later by
      ''' FillSqlCommands, which this class overrides, so all schema-changing work stays in that
      ''' method and in the three private methods it calls.
      ''' </summary>
      Public Sub New()
         ' The two numbers are the source and target schema versions, and they match the class
         ' name.
         MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 126, 127)
      End Sub

      ''' <summary>
      ''' The order of these calls sets the order in which the statements are queued. Within each
      ''' method, a column is added before any procedure or view that names it.
      ''' </summary>
      Protected Overrides Sub FillSqlCommands()
         ' Each method enqueues its column changes before the procedures or view that name those
         ' columns. The new table's foreign key targets FAC_TYPE_COTISATION, which already exists,
         ' so it does not depend on the two methods before it.
         Maj_FAC_TYPE_COTISATION()
         ' Queues, in this order, the two new FAC_COMPL_COTISATION columns, the rewritten
         ' Action_FAC_COMPL_COTISATION and the rewritten V_FAC_FACTURE_COTISATION. Neither that
         ' procedure nor that view refers to FAC_TYPE_COTISATION, so nothing here depends on the
         ' column added by the call above. The order inside the method is what matters: both the
         ' procedure and the view name AvecCaisseCoupDurVolaille and NbCaisseCoupDurVolaille, so
         ' the two EnqueueCreateColumn calls must stay ahead of them.
         Maj_FAC_COMPL_COTISATION()
         ' Queues the only CREATE statements of this update: the detail table, its unique index
         ' and three procedures. Unlike the ALTER statements queued before it, these fail if their
         ' objects already exist, so a database that already received this part cannot run it
         ' again unchanged. The detail rows are kept consistent by the table itself, not by the
         ' Action procedure, which performs no checks. The foreign key rejects unknown
         ' contribution types, and the unique index rejects repeated pairs. The two REF_DIVERS
         ' rows are queued only after all of this.
         Create_FAC_TYPE_COTISATION_DETAIL_CDVOL()

         ' REF_DIVERS
         Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','CDVO','Volailles - Caisse Coup Dur',NULL);")
         ' Both reference rows use the same ValRef under two different CodeRef lists. Only the
         ' RFARTS row gets an Ordre value, and the COMODE row leaves Ordre NULL. These are plain
         ' inserts with no existence check.
         Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('RFARTS','CDVO','Volailles - Caisse Coup Dur',8);")

      End Sub

      ''' <summary>
      ''' CR_108 : maj FAC_TYPE_COTISATION
      ''' </summary>
      Private Sub Maj_FAC_TYPE_COTISATION()
         ' The column must exist before the ALTER PROCEDURE that follows. SQL Server rejects a
         ' procedure that refers to a missing column of an existing table.
         EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "AvecCaisseCoupDurVolaille", "bit", False, False, "0")

         ' ALTER PROCEDURE replaces the whole body, so the insert and update column lists must
         ' stay aligned with their parameter lists; the new flag is appended last in each. No
         ' parameter declares a default, so every caller must now also pass
         ' @AvecCaisseCoupDurVolaille, or SQL Server rejects the call. The three IF blocks are
         ' independent, but a char(1) mode can match only one of them. Any other mode value does
         ' nothing and raises no error. On insert, SCOPE_IDENTITY returns the identity generated
         ' in this procedure's own scope, not one produced by a trigger. On update or delete, the
         ' OUTPUT id keeps the value that was passed in. An update or delete with an unknown id
         ' affects zero rows without any error. A delete fails while rows in
         ' dbo.FAC_TYPE_COTISATION_DETAIL_CDVOL still reference the type, because that foreign key
         ' uses ON DELETE NO ACTION.
         EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TYPE_COTISATION" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IdTypeCotisation int OUTPUT," & Environment.NewLine &
                         "       @CdCampagne char(2)," & Environment.NewLine &
                         "       @Espece char(2)," & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @CdPrestation int," & Environment.NewLine &
                         "       @TauxMinRemiseNotifElectronique int," & Environment.NewLine &
                         "       @AvecRemiseNotifElectronique bit," & Environment.NewLine &
                         "       @MinNbBovins decimal(8,2)," & Environment.NewLine &
                         "       @MaxNbBovins decimal(8,2)," & Environment.NewLine &
                         "       @Libelle varchar(100)," & Environment.NewLine &
                         "       @ModeSelection varchar(4)," & Environment.NewLine &
                         "       @DepartementSelection varchar(2)," & Environment.NewLine &
                         "       @SousTypeCotisation varchar(4)," & Environment.NewLine &
                         "       @AvecRemboursementN98 bit," & Environment.NewLine &
                         "       @FranchiseRemboursementN98 int," & Environment.NewLine &
                         "       @DtRechActifOC datetime," & Environment.NewLine &
                         "       @OnlyActifsDtJour bit," & Environment.NewLine &
                         "       @AvecForfaitNotifElec bit," & Environment.NewLine &
                         "       @AvecCotisationCPB bit," & Environment.NewLine &
                         "       @AvecDocCircOC bit," & Environment.NewLine &
                         "       @AvecForfaitElevageVolaille bit," & Environment.NewLine &
                         "       @AvecDetailVolaille bit," & Environment.NewLine &
                         "       @AvecFactBouclesN10 bit," & Environment.NewLine &
                         "       @AvecFactBouclesR2Elec bit," & Environment.NewLine &
                         "       @NbBovinsArrondi bit," & Environment.NewLine &
                         "       @AvecArticleFacultatif bit," & Environment.NewLine &
                         "       @CodeBarreVersion int," & Environment.NewLine &
                         "       @TitreArticleFacultatif varchar(30)," & Environment.NewLine &
                         "       @CdTypeCotisTrfAtm int," & Environment.NewLine &
                         "       @CdOrganismePrest char(5)," & Environment.NewLine &
                         "       @ForcerDateValeur bit," & Environment.NewLine &
                         "       @DateValeurForcee datetime," & Environment.NewLine &
                         "       @UseDtMiseFact bit," & Environment.NewLine &
                         "       @AvecCaisseCoupDurVolaille bit" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "            BEGIN" & Environment.NewLine &
                         "            INSERT INTO dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                         "                   (CdCampagne," & Environment.NewLine &
                         "                    Espece," & Environment.NewLine &
                         "                    CdOrganisme," & Environment.NewLine &
                         "                    CdPrestation," & Environment.NewLine &
                         "                    TauxMinRemiseNotifElectronique," & Environment.NewLine &
                         "                    AvecRemiseNotifElectronique," & Environment.NewLine &
                         "                    MinNbBovins," & Environment.NewLine &
                         "                    MaxNbBovins," & Environment.NewLine &
                         "                    Libelle," & Environment.NewLine &
                         "                    ModeSelection," & Environment.NewLine &
                         "                    DepartementSelection," & Environment.NewLine &
                         "                    SousTypeCotisation," & Environment.NewLine &
                         "                    AvecRemboursementN98," & Environment.NewLine &
                         "                    FranchiseRemboursementN98," & Environment.NewLine &
                         "                    DtRechActifOC," & Environment.NewLine &
                         "                    OnlyActifsDtJour," & Environment.NewLine &
                         "                    AvecForfaitNotifElec," & Environment.NewLine &
                         "                    AvecCotisationCPB," & Environment.NewLine &
                         "                    AvecDocCircOC," & Environment.NewLine &
                         "                    AvecForfaitElevageVolaille," & Environment.NewLine &
                         "                    AvecDetailVolaille," & Environment.NewLine &
                         "                    AvecFactBouclesN10," & Environment.NewLine &
                         "                    AvecFactBouclesR2Elec," & Environment.NewLine &
                         "                    NbBovinsArrondi," & Environment.NewLine &
                         "                    AvecArticleFacultatif," & Environment.NewLine &
                         "                    CodeBarreVersion," & Environment.NewLine &
                         "                    TitreArticleFacultatif," & Environment.NewLine &
                         "                    CdTypeCotisTrfAtm," & Environment.NewLine &
                         "                    CdOrganismePrest," & Environment.NewLine &
                         "                    ForcerDateValeur," & Environment.NewLine &
                         "                    DateValeurForcee," & Environment.NewLine &
                         "                    UseDtMiseFact," & Environment.NewLine &
                         "                    AvecCaisseCoupDurVolaille)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@CdCampagne," & Environment.NewLine &
                         "                    @Espece," & Environment.NewLine &
                         "                    @CdOrganisme," & Environment.NewLine &
                         "                    @CdPrestation," & Environment.NewLine &
                         "                    @TauxMinRemiseNotifElectronique," & Environment.NewLine &
                         "                    @AvecRemiseNotifElectronique," & Environment.NewLine &
                         "                    @MinNbBovins," & Environment.NewLine &
                         "                    @MaxNbBovins," & Environment.NewLine &
                         "                    @Libelle," & Environment.NewLine &
                         "                    @ModeSelection," & Environment.NewLine &
                         "                    @DepartementSelection," & Environment.NewLine &
                         "                    @SousTypeCotisation," & Environment.NewLine &
                         "                    @AvecRemboursementN98," & Environment.NewLine &
                         "                    @FranchiseRemboursementN98," & Environment.NewLine &
                         "                    @DtRechActifOC," & Environment.NewLine &
                         "                    @OnlyActifsDtJour," & Environment.NewLine &
                         "                    @AvecForfaitNotifElec," & Environment.NewLine &
                         "                    @AvecCotisationCPB," & Environment.NewLine &
                         "                    @AvecDocCircOC," & Environment.NewLine &
                         "                    @AvecForfaitElevageVolaille," & Environment.NewLine &
                         "                    @AvecDetailVolaille," & Environment.NewLine &
                         "                    @AvecFactBouclesN10," & Environment.NewLine &
                         "                    @AvecFactBouclesR2Elec," & Environment.NewLine &
                         "                    @NbBovinsArrondi," & Environment.NewLine &
                         "                    @AvecArticleFacultatif," & Environment.NewLine &
                         "                    @CodeBarreVersion," & Environment.NewLine &
                         "                    @TitreArticleFacultatif," & Environment.NewLine &
                         "                    @CdTypeCotisTrfAtm," & Environment.NewLine &
                         "                    @CdOrganismePrest," & Environment.NewLine &
                         "                    @ForcerDateValeur," & Environment.NewLine &
                         "                    @DateValeurForcee," & Environment.NewLine &
                         "                    @UseDtMiseFact," & Environment.NewLine &
                         "                    @AvecCaisseCoupDurVolaille);" & Environment.NewLine &
                         "            SET @IdTypeCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
                         "     		END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                         "            SET CdCampagne=@CdCampagne," & Environment.NewLine &
                         "                Espece=@Espece," & Environment.NewLine &
                         "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                         "                CdPrestation=@CdPrestation," & Environment.NewLine &
                         "                TauxMinRemiseNotifElectronique=@TauxMinRemiseNotifElectronique," & Environment.NewLine &
                         "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine &
                         "                MinNbBovins=@MinNbBovins," & Environment.NewLine &
                         "                MaxNbBovins=@MaxNbBovins," & Environment.NewLine &
                         "                Libelle=@Libelle," & Environment.NewLine &
                         "                ModeSelection=@ModeSelection," & Environment.NewLine &
                         "                DepartementSelection=@DepartementSelection," & Environment.NewLine &
                         "                SousTypeCotisation=@SousTypeCotisation," & Environment.NewLine &
                         "                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine &
                         "                FranchiseRemboursementN98=@FranchiseRemboursementN98," & Environment.NewLine &
                         "                DtRechActifOC=@DtRechActifOC," & Environment.NewLine &
                         "                OnlyActifsDtJour=@OnlyActifsDtJour," & Environment.NewLine &
                         "                AvecForfaitNotifElec=@AvecForfaitNotifElec," & Environment.NewLine &
                         "                AvecCotisationCPB=@AvecCotisationCPB," & Environment.NewLine &
                         "                AvecDocCircOC=@AvecDocCircOC," & Environment.NewLine &
                         "                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & Environment.NewLine &
                         "                AvecDetailVolaille=@AvecDetailVolaille," & Environment.NewLine &
                         "                AvecFactBouclesN10=@AvecFactBouclesN10," & Environment.NewLine &
                         "                AvecFactBouclesR2Elec=@AvecFactBouclesR2Elec," & Environment.NewLine &
                         "                NbBovinsArrondi=@NbBovinsArrondi," & Environment.NewLine &
                         "                AvecArticleFacultatif=@AvecArticleFacultatif," & Environment.NewLine &
                         "                CodeBarreVersion=@CodeBarreVersion," & Environment.NewLine &
                         "                TitreArticleFacultatif=@TitreArticleFacultatif," & Environment.NewLine &
                         "                CdTypeCotisTrfAtm=@CdTypeCotisTrfAtm," & Environment.NewLine &
                         "                CdOrganismePrest=@CdOrganismePrest," & Environment.NewLine &
                         "                ForcerDateValeur=@ForcerDateValeur," & Environment.NewLine &
                         "                DateValeurForcee=@DateValeurForcee," & Environment.NewLine &
                         "                UseDtMiseFact=@UseDtMiseFact," & Environment.NewLine &
                         "                AvecCaisseCoupDurVolaille=@AvecCaisseCoupDurVolaille" & Environment.NewLine &
                         "            WHERE IdTypeCotisation=@IdTypeCotisation;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                         "            WHERE IdTypeCotisation = @IdTypeCotisation;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

      End Sub

      ''' <summary>
      ''' CR_108 : maj FAC_COMPL_COTISATION
      ''' </summary>
      Private Sub Maj_FAC_COMPL_COTISATION()
         ' Like 191, this column is added before Action_FAC_COMPL_COTISATION and
         ' V_FAC_FACTURE_COTISATION are altered. Both of them name it.
         EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecCaisseCoupDurVolaille", "bit", False, False, "0")
         ' decimal(9,3) holds up to six integer digits and three decimals, so the largest value is
         ' 999999.999. Storing 1000000 or more raises an arithmetic overflow. The procedure
         ' parameter on 193 uses the same type; if the two ever differ, values are rounded or
         ' overflow when they are saved. The column is added before the procedure and view that
         ' name it.
         EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "NbCaisseCoupDurVolaille", "decimal(9,3)", False)

         ' This must run after 190 and 191, because SQL Server rejects a procedure that names a
         ' missing column of an existing table. Two new parameters are added and neither has a
         ' default, so every caller must pass both @AvecCaisseCoupDurVolaille and
         ' @NbCaisseCoupDurVolaille. @NbCaisseCoupDurVolaille is declared decimal(9,3), the same
         ' as its column, so nothing is lost between parameter and column. A value with more
         ' decimals is rounded when it is bound to the parameter: 1.23456 becomes 1.235.
         ' DtCreation is set from GETDATE() on insert only and is not in the update list, so it
         ' keeps the server time of the first save. Mode handling, SCOPE_IDENTITY and the zero-row
         ' behavior for unknown ids are the same as in Action_FAC_TYPE_COTISATION.
         EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IdComplCotisation int OUTPUT," & Environment.NewLine &
                         "       @TypeTiers int," & Environment.NewLine &
                         "       @CdAnnee char(2)," & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @CdTypeCotisation int," & Environment.NewLine &
                         "       @TypeFacture char(1)," & Environment.NewLine &
                         "       @Commentaire varchar(255)," & Environment.NewLine &
                         "       @Categorie varchar(4)," & Environment.NewLine &
                         "       @AdhNotifElectronique bit," & Environment.NewLine &
                         "       @SectCL varchar(3)," & Environment.NewLine &
                         "       @DtEditLivreBovin datetime," & Environment.NewLine &
                         "       @NbBovins decimal(6,2)," & Environment.NewLine &
                         "       @NbPagesLivreBovin tinyint," & Environment.NewLine &
                         "       @NbMvtPapier int," & Environment.NewLine &
                         "       @NbMvtElectronique int," & Environment.NewLine &
                         "       @NbMvtIgnore int," & Environment.NewLine &
                         "       @AvecRemise bit," & Environment.NewLine &
                         "       @QuantiteRemise decimal(8,2)," & Environment.NewLine &
                         "       @AvecRemiseNotifElectronique bit," & Environment.NewLine &
                         "       @AvecPartASDA bit," & Environment.NewLine &
                         "       @AvecPartGDS bit," & Environment.NewLine &
                         "       @AvecPartFDSEA bit," & Environment.NewLine &
                         "       @AvecPartEDE bit," & Environment.NewLine &
                         "       @AvecPartCaisseSolidarite bit," & Environment.NewLine &
                         "       @AvecRemboursementN98 bit," & Environment.NewLine &
                         "       @NbTotalN98 decimal(3,0)," & Environment.NewLine &
                         "       @NbRemboursementN98 decimal(3,0)," & Environment.NewLine &
                         "       @AvecCvoBovins bit," & Environment.NewLine &
                         "       @UbeVache decimal(6,2)," & Environment.NewLine &
                         "       @UbeAutreBovins decimal(6,2)," & Environment.NewLine &
                         "       @AvecForfaitBovins bit," & Environment.NewLine &
                         "       @AvecNbBovins bit," & Environment.NewLine &
                         "       @AvecForfaitOC bit," & Environment.NewLine &
                         "       @AvecForfaitCvoOC bit," & Environment.NewLine &
                         "       @AvecCvoOvins bit," & Environment.NewLine &
                         "       @AvecCvoCaprins bit," & Environment.NewLine &
                         "       @AnneeRecensementOC varchar(4)," & Environment.NewLine &
                         "       @OvinsLaitReproducteurs decimal(5,0)," & Environment.NewLine &
                         "       @OvinsViandeReproducteurs decimal(5,0)," & Environment.NewLine &
                         "       @CaprinsLaitReproducteurs decimal(5,0)," & Environment.NewLine &
                         "       @CaprinsViandeReproducteurs decimal(5,0)," & Environment.NewLine &
                         "       @OvinsEngraissesAnneePassee decimal(5,0)," & Environment.NewLine &
                         "       @CaprinsEngraissesAnneePassee decimal(5,0)," & Environment.NewLine &
                         "       @DtValeur datetime," & Environment.NewLine &
                         "       @NumDetenteur varchar(12)," & Environment.NewLine &
                         "       @ModeNbBovins varchar(4)," & Environment.NewLine &
                         "       @AvecAboNotifElec bit," & Environment.NewLine &
                         "       @EstAboEstElevageBovin bit," & Environment.NewLine &
                         "       @EstAboEstElevageOvin bit," & Environment.NewLine &
                         "       @EstAboSiteNeutreBovin bit," & Environment.NewLine &
                         "       @EstAboSiteNeutreOvin bit," & Environment.NewLine &
                         "       @EstAboFTP bit," & Environment.NewLine &
                         "       @AvecAboCPB bit," & Environment.NewLine &
                         "       @AvecDocCircOC bit," & Environment.NewLine &
                         "       @NbDocCircOC int," & Environment.NewLine &
                         "       @CdTransfertDetteAtm int," & Environment.NewLine &
                         "       @AvecForfaitElevageBovin bit," & Environment.NewLine &
                         "       @AvecForfaitElevageBovinGDS bit," & Environment.NewLine &
                         "       @AvecForfaitElevageVolaille bit," & Environment.NewLine &
                         "       @AvecCvoVolaille bit," & Environment.NewLine &
                         "       @AvecPartCaisseSolidarite2 bit," & Environment.NewLine &
                         "       @AvecFactBouclesN10 bit," & Environment.NewLine &
                         "       @NbBouclesN10HDX smallint," & Environment.NewLine &
                         "       @NbBouclesN10FDX smallint," & Environment.NewLine &
                         "       @AvecFactBouclesR2Elec bit," & Environment.NewLine &
                         "       @NbBouclesR2HDX smallint," & Environment.NewLine &
                         "       @NbBouclesR2FDX smallint," & Environment.NewLine &
                         "       @NumeroTiers varchar(16)," & Environment.NewLine &
                         "       @CdComplCotisTrfAtm int," & Environment.NewLine &
                         "       @CdOrganismePrest char(5)," & Environment.NewLine &
                         "       @AvecForfaitCvoBovins bit," & Environment.NewLine &
                         "       @AvecPartGdsAsdaRech bit," & Environment.NewLine &
                         "       @AvecPartFMSE bit," & Environment.NewLine &
                         "       @AvecPartCaisseCoupDur bit," & Environment.NewLine &
                         "       @AvecForfaitElevageOcGds bit," & Environment.NewLine &
                         "       @AvecPartGdsOC bit," & Environment.NewLine &
                         "       @AvecPartFmseOC bit," & Environment.NewLine &
                         "       @AvecNewForfaitCvoOC bit," & Environment.NewLine &
                         "       @OvinsLaitNesAnneePassee decimal(5,0)," & Environment.NewLine &
                         "       @OvinsViandeNesAnneePassee decimal(5,0)," & Environment.NewLine &
                         "       @CaprinsLaitNesAnneePassee decimal(5,0)," & Environment.NewLine &
                         "       @CaprinsViandeNesAnneePassee decimal(5,0)," & Environment.NewLine &
                         "       @AvecCvoOvinsCaprins bit," & Environment.NewLine &
                         "       @AvecPartAsdaVerte bit," & Environment.NewLine &
                         "       @AvecPartAsdaJaune bit," & Environment.NewLine &
                         "       @AvecPartAsdaVerteJaune bit," & Environment.NewLine &
                         "       @AvecCaisseCoupDurVolaille bit," & Environment.NewLine &
                         "       @NbCaisseCoupDurVolaille decimal(9,3)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "            BEGIN" & Environment.NewLine &
                         "            INSERT INTO dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                         "                   (TypeTiers," & Environment.NewLine &
                         "                    CdAnnee," & Environment.NewLine &
                         "                    CdOrganisme," & Environment.NewLine &
                         "                    CdTypeCotisation," & Environment.NewLine &
                         "                    TypeFacture," & Environment.NewLine &
                         "                    DtCreation," & Environment.NewLine &
                         "                    Commentaire," & Environment.NewLine &
                         "                    Categorie," & Environment.NewLine &
                         "                    AdhNotifElectronique," & Environment.NewLine &
                         "                    SectCL," & Environment.NewLine &
                         "                    DtEditLivreBovin," & Environment.NewLine &
                         "                    NbBovins," & Environment.NewLine &
                         "                    NbPagesLivreBovin," & Environment.NewLine &
                         "                    NbMvtPapier," & Environment.NewLine &
                         "                    NbMvtElectronique," & Environment.NewLine &
                         "                    NbMvtIgnore," & Environment.NewLine &
                         "                    AvecRemise," & Environment.NewLine &
                         "                    QuantiteRemise," & Environment.NewLine &
                         "                    AvecRemiseNotifElectronique," & Environment.NewLine &
                         "                    AvecPartASDA," & Environment.NewLine &
                         "                    AvecPartGDS," & Environment.NewLine &
                         "                    AvecPartFDSEA," & Environment.NewLine &
                         "                    AvecPartEDE," & Environment.NewLine &
                         "                    AvecPartCaisseSolidarite," & Environment.NewLine &
                         "                    AvecRemboursementN98," & Environment.NewLine &
                         "                    NbTotalN98," & Environment.NewLine &
                         "                    NbRemboursementN98," & Environment.NewLine &
                         "                    AvecCvoBovins," & Environment.NewLine &
                         "                    UbeVache," & Environment.NewLine &
                         "                    UbeAutreBovins," & Environment.NewLine &
                         "                    AvecForfaitBovins," & Environment.NewLine &
                         "                    AvecNbBovins," & Environment.NewLine &
                         "                    AvecForfaitOC," & Environment.NewLine &
                         "                    AvecForfaitCvoOC," & Environment.NewLine &
                         "                    AvecCvoOvins," & Environment.NewLine &
                         "                    AvecCvoCaprins," & Environment.NewLine &
                         "                    AnneeRecensementOC," & Environment.NewLine &
                         "                    OvinsLaitReproducteurs," & Environment.NewLine &
                         "                    OvinsViandeReproducteurs," & Environment.NewLine &
                         "                    CaprinsLaitReproducteurs," & Environment.NewLine &
                         "                    CaprinsViandeReproducteurs," & Environment.NewLine &
                         "                    OvinsEngraissesAnneePassee," & Environment.NewLine &
                         "                    CaprinsEngraissesAnneePassee," & Environment.NewLine &
                         "                    DtValeur," & Environment.NewLine &
                         "                    NumDetenteur," & Environment.NewLine &
                         "                    ModeNbBovins," & Environment.NewLine &
                         "                    AvecAboNotifElec," & Environment.NewLine &
                         "                    EstAboEstElevageBovin," & Environment.NewLine &
                         "                    EstAboEstElevageOvin," & Environment.NewLine &
                         "                    EstAboSiteNeutreBovin," & Environment.NewLine &
                         "                    EstAboSiteNeutreOvin," & Environment.NewLine &
                         "                    EstAboFTP," & Environment.NewLine &
                         "                    AvecAboCPB," & Environment.NewLine &
                         "                    AvecDocCircOC," & Environment.NewLine &
                         "                    NbDocCircOC," & Environment.NewLine &
                         "                    CdTransfertDetteAtm," & Environment.NewLine &
                         "                    AvecForfaitElevageBovin," & Environment.NewLine &
                         "                    AvecForfaitElevageBovinGDS," & Environment.NewLine &
                         "                    AvecForfaitElevageVolaille," & Environment.NewLine &
                         "                    AvecCvoVolaille," & Environment.NewLine &
                         "                    AvecPartCaisseSolidarite2," & Environment.NewLine &
                         "                    AvecFactBouclesN10," & Environment.NewLine &
                         "                    NbBouclesN10HDX," & Environment.NewLine &
                         "                    NbBouclesN10FDX," & Environment.NewLine &
                         "                    AvecFactBouclesR2Elec," & Environment.NewLine &
                         "                    NbBouclesR2HDX," & Environment.NewLine &
                         "                    NbBouclesR2FDX," & Environment.NewLine &
                         "                    NumeroTiers," & Environment.NewLine &
                         "                    CdComplCotisTrfAtm," & Environment.NewLine &
                         "                    CdOrganismePrest," & Environment.NewLine &
                         "                    AvecForfaitCvoBovins," & Environment.NewLine &
                         "                    AvecPartGdsAsdaRech," & Environment.NewLine &
                         "                    AvecPartFMSE," & Environment.NewLine &
                         "                    AvecPartCaisseCoupDur," & Environment.NewLine &
                         "                    AvecForfaitElevageOcGds," & Environment.NewLine &
                         "                    AvecPartGdsOC," & Environment.NewLine &
                         "                    AvecPartFmseOC," & Environment.NewLine &
                         "                    AvecNewForfaitCvoOC," & Environment.NewLine &
                         "                    OvinsLaitNesAnneePassee," & Environment.NewLine &
                         "                    OvinsViandeNesAnneePassee," & Environment.NewLine &
                         "                    CaprinsLaitNesAnneePassee," & Environment.NewLine &
                         "                    CaprinsViandeNesAnneePassee," & Environment.NewLine &
                         "                    AvecCvoOvinsCaprins," & Environment.NewLine &
                         "                    AvecPartAsdaVerte," & Environment.NewLine &
                         "                    AvecPartAsdaJaune," & Environment.NewLine &
                         "                    AvecPartAsdaVerteJaune," & Environment.NewLine &
                         "                    AvecCaisseCoupDurVolaille," & Environment.NewLine &
                         "                    NbCaisseCoupDurVolaille)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@TypeTiers," & Environment.NewLine &
                         "                    @CdAnnee," & Environment.NewLine &
                         "                    @CdOrganisme," & Environment.NewLine &
                         "                    @CdTypeCotisation," & Environment.NewLine &
                         "                    @TypeFacture," & Environment.NewLine &
                         "                    GETDATE()," & Environment.NewLine &
                         "                    @Commentaire," & Environment.NewLine &
                         "                    @Categorie," & Environment.NewLine &
                         "                    @AdhNotifElectronique," & Environment.NewLine &
                         "                    @SectCL," & Environment.NewLine &
                         "                    @DtEditLivreBovin," & Environment.NewLine &
                         "                    @NbBovins," & Environment.NewLine &
                         "                    @NbPagesLivreBovin," & Environment.NewLine &
                         "                    @NbMvtPapier," & Environment.NewLine &
                         "                    @NbMvtElectronique," & Environment.NewLine &
                         "                    @NbMvtIgnore," & Environment.NewLine &
                         "                    @AvecRemise," & Environment.NewLine &
                         "                    @QuantiteRemise," & Environment.NewLine &
                         "                    @AvecRemiseNotifElectronique," & Environment.NewLine &
                         "                    @AvecPartASDA," & Environment.NewLine &
                         "                    @AvecPartGDS," & Environment.NewLine &
                         "                    @AvecPartFDSEA," & Environment.NewLine &
                         "                    @AvecPartEDE," & Environment.NewLine &
                         "                    @AvecPartCaisseSolidarite," & Environment.NewLine &
                         "                    @AvecRemboursementN98," & Environment.NewLine &
                         "                    @NbTotalN98," & Environment.NewLine &
                         "                    @NbRemboursementN98," & Environment.NewLine &
                         "                    @AvecCvoBovins," & Environment.NewLine &
                         "                    @UbeVache," & Environment.NewLine &
                         "                    @UbeAutreBovins," & Environment.NewLine &
                         "                    @AvecForfaitBovins," & Environment.NewLine &
                         "                    @AvecNbBovins," & Environment.NewLine &
                         "                    @AvecForfaitOC," & Environment.NewLine &
                         "                    @AvecForfaitCvoOC," & Environment.NewLine &
                         "                    @AvecCvoOvins," & Environment.NewLine &
                         "                    @AvecCvoCaprins," & Environment.NewLine &
                         "                    @AnneeRecensementOC," & Environment.NewLine &
                         "                    @OvinsLaitReproducteurs," & Environment.NewLine &
                         "                    @OvinsViandeReproducteurs," & Environment.NewLine &
                         "                    @CaprinsLaitReproducteurs," & Environment.NewLine &
                         "                    @CaprinsViandeReproducteurs," & Environment.NewLine &
                         "                    @OvinsEngraissesAnneePassee," & Environment.NewLine &
                         "                    @CaprinsEngraissesAnneePassee," & Environment.NewLine &
                         "                    @DtValeur," & Environment.NewLine &
                         "                    @NumDetenteur," & Environment.NewLine &
                         "                    @ModeNbBovins," & Environment.NewLine &
                         "                    @AvecAboNotifElec," & Environment.NewLine &
                         "                    @EstAboEstElevageBovin," & Environment.NewLine &
                         "                    @EstAboEstElevageOvin," & Environment.NewLine &
                         "                    @EstAboSiteNeutreBovin," & Environment.NewLine &
                         "                    @EstAboSiteNeutreOvin," & Environment.NewLine &
                         "                    @EstAboFTP," & Environment.NewLine &
                         "                    @AvecAboCPB," & Environment.NewLine &
                         "                    @AvecDocCircOC," & Environment.NewLine &
                         "                    @NbDocCircOC," & Environment.NewLine &
                         "                    @CdTransfertDetteAtm," & Environment.NewLine &
                         "                    @AvecForfaitElevageBovin," & Environment.NewLine &
                         "                    @AvecForfaitElevageBovinGDS," & Environment.NewLine &
                         "                    @AvecForfaitElevageVolaille," & Environment.NewLine &
                         "                    @AvecCvoVolaille," & Environment.NewLine &
                         "                    @AvecPartCaisseSolidarite2," & Environment.NewLine &
                         "                    @AvecFactBouclesN10," & Environment.NewLine &
                         "                    @NbBouclesN10HDX," & Environment.NewLine &
                         "                    @NbBouclesN10FDX," & Environment.NewLine &
                         "                    @AvecFactBouclesR2Elec," & Environment.NewLine &
                         "                    @NbBouclesR2HDX," & Environment.NewLine &
                         "                    @NbBouclesR2FDX," & Environment.NewLine &
                         "                    @NumeroTiers," & Environment.NewLine &
                         "                    @CdComplCotisTrfAtm," & Environment.NewLine &
                         "                    @CdOrganismePrest," & Environment.NewLine &
                         "                    @AvecForfaitCvoBovins," & Environment.NewLine &
                         "                    @AvecPartGdsAsdaRech," & Environment.NewLine &
                         "                    @AvecPartFMSE," & Environment.NewLine &
                         "                    @AvecPartCaisseCoupDur," & Environment.NewLine &
                         "                    @AvecForfaitElevageOcGds," & Environment.NewLine &
                         "                    @AvecPartGdsOC," & Environment.NewLine &
                         "                    @AvecPartFmseOC," & Environment.NewLine &
                         "                    @AvecNewForfaitCvoOC," & Environment.NewLine &
                         "                    @OvinsLaitNesAnneePassee," & Environment.NewLine &
                         "                    @OvinsViandeNesAnneePassee," & Environment.NewLine &
                         "                    @CaprinsLaitNesAnneePassee," & Environment.NewLine &
                         "                    @CaprinsViandeNesAnneePassee," & Environment.NewLine &
                         "                    @AvecCvoOvinsCaprins," & Environment.NewLine &
                         "                    @AvecPartAsdaVerte," & Environment.NewLine &
                         "                    @AvecPartAsdaJaune," & Environment.NewLine &
                         "                    @AvecPartAsdaVerteJaune," & Environment.NewLine &
                         "                    @AvecCaisseCoupDurVolaille," & Environment.NewLine &
                         "                    @NbCaisseCoupDurVolaille);" & Environment.NewLine &
                         "            SET @IdComplCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
                         "            END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                         "            SET TypeTiers=@TypeTiers," & Environment.NewLine &
                         "                CdAnnee=@CdAnnee," & Environment.NewLine &
                         "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                         "                CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
                         "                TypeFacture=@TypeFacture," & Environment.NewLine &
                         "                Commentaire=@Commentaire," & Environment.NewLine &
                         "                Categorie=@Categorie," & Environment.NewLine &
                         "                AdhNotifElectronique=@AdhNotifElectronique," & Environment.NewLine &
                         "                SectCL=@SectCL," & Environment.NewLine &
                         "                DtEditLivreBovin=@DtEditLivreBovin," & Environment.NewLine &
                         "                NbBovins=@NbBovins," & Environment.NewLine &
                         "                NbPagesLivreBovin=@NbPagesLivreBovin," & Environment.NewLine &
                         "                NbMvtPapier=@NbMvtPapier," & Environment.NewLine &
                         "                NbMvtElectronique=@NbMvtElectronique," & Environment.NewLine &
                         "                NbMvtIgnore=@NbMvtIgnore," & Environment.NewLine &
                         "                AvecRemise=@AvecRemise," & Environment.NewLine &
                         "                QuantiteRemise=@QuantiteRemise," & Environment.NewLine &
                         "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine &
                         "                AvecPartASDA=@AvecPartASDA," & Environment.NewLine &
                         "                AvecPartGDS=@AvecPartGDS," & Environment.NewLine &
                         "                AvecPartFDSEA=@AvecPartFDSEA," & Environment.NewLine &
                         "                AvecPartEDE=@AvecPartEDE," & Environment.NewLine &
                         "                AvecPartCaisseSolidarite=@AvecPartCaisseSolidarite," & Environment.NewLine &
                         "                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine &
                         "                NbTotalN98=@NbTotalN98," & Environment.NewLine &
                         "                NbRemboursementN98=@NbRemboursementN98," & Environment.NewLine &
                         "                AvecCvoBovins=@AvecCvoBovins," & Environment.NewLine &
                         "                UbeVache=@UbeVache," & Environment.NewLine &
                         "                UbeAutreBovins=@UbeAutreBovins," & Environment.NewLine &
                         "                AvecForfaitBovins=@AvecForfaitBovins," & Environment.NewLine &
                         "                AvecNbBovins=@AvecNbBovins," & Environment.NewLine &
                         "                AvecForfaitOC=@AvecForfaitOC," & Environment.NewLine &
                         "                AvecForfaitCvoOC=@AvecForfaitCvoOC," & Environment.NewLine &
                         "                AvecCvoOvins=@AvecCvoOvins," & Environment.NewLine &
                         "                AvecCvoCaprins=@AvecCvoCaprins," & Environment.NewLine &
                         "                AnneeRecensementOC=@AnneeRecensementOC," & Environment.NewLine &
                         "                OvinsLaitReproducteurs=@OvinsLaitReproducteurs," & Environment.NewLine &
                         "                OvinsViandeReproducteurs=@OvinsViandeReproducteurs," & Environment.NewLine &
                         "                CaprinsLaitReproducteurs=@CaprinsLaitReproducteurs," & Environment.NewLine &
                         "                CaprinsViandeReproducteurs=@CaprinsViandeReproducteurs," & Environment.NewLine &
                         "                OvinsEngraissesAnneePassee=@OvinsEngraissesAnneePassee," & Environment.NewLine &
                         "                CaprinsEngraissesAnneePassee=@CaprinsEngraissesAnneePassee," & Environment.NewLine &
                         "                DtValeur=@DtValeur," & Environment.NewLine &
                         "                NumDetenteur=@NumDetenteur," & Environment.NewLine &
                         "                ModeNbBovins=@ModeNbBovins," & Environment.NewLine &
                         "                AvecAboNotifElec=@AvecAboNotifElec," & Environment.NewLine &
                         "                EstAboEstElevageBovin=@EstAboEstElevageBovin," & Environment.NewLine &
                         "                EstAboEstElevageOvin=@EstAboEstElevageOvin," & Environment.NewLine &
                         "                EstAboSiteNeutreBovin=@EstAboSiteNeutreBovin," & Environment.NewLine &
                         "                EstAboSiteNeutreOvin=@EstAboSiteNeutreOvin," & Environment.NewLine &
                         "                EstAboFTP=@EstAboFTP," & Environment.NewLine &
                         "                AvecAboCPB=@AvecAboCPB," & Environment.NewLine &
                         "                AvecDocCircOC=@AvecDocCircOC," & Environment.NewLine &
                         "                NbDocCircOC=@NbDocCircOC," & Environment.NewLine &
                         "                CdTransfertDetteAtm=@CdTransfertDetteAtm," & Environment.NewLine &
                         "                AvecForfaitElevageBovin=@AvecForfaitElevageBovin," & Environment.NewLine &
                         "                AvecForfaitElevageBovinGDS=@AvecForfaitElevageBovinGDS," & Environment.NewLine &
                         "                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & Environment.NewLine &
                         "                AvecCvoVolaille=@AvecCvoVolaille," & Environment.NewLine &
                         "                AvecPartCaisseSolidarite2=@AvecPartCaisseSolidarite2," & Environment.NewLine &
                         "                AvecFactBouclesN10=@AvecFactBouclesN10," & Environment.NewLine &
                         "                NbBouclesN10HDX=@NbBouclesN10HDX," & Environment.NewLine &
                         "                NbBouclesN10FDX=@NbBouclesN10FDX," & Environment.NewLine &
                         "                AvecFactBouclesR2Elec=@AvecFactBouclesR2Elec," & Environment.NewLine &
                         "                NbBouclesR2HDX=@NbBouclesR2HDX," & Environment.NewLine &
                         "                NbBouclesR2FDX=@NbBouclesR2FDX," & Environment.NewLine &
                         "                NumeroTiers=@NumeroTiers," & Environment.NewLine &
                         "                CdComplCotisTrfAtm=@CdComplCotisTrfAtm," & Environment.NewLine &
                         "                CdOrganismePrest=@CdOrganismePrest," & Environment.NewLine &
                         "                AvecForfaitCvoBovins=@AvecForfaitCvoBovins," & Environment.NewLine &
                         "                AvecPartGdsAsdaRech=@AvecPartGdsAsdaRech," & Environment.NewLine &
                         "                AvecPartFMSE=@AvecPartFMSE," & Environment.NewLine &
                         "                AvecPartCaisseCoupDur=@AvecPartCaisseCoupDur," & Environment.NewLine &
                         "                AvecForfaitElevageOcGds=@AvecForfaitElevageOcGds," & Environment.NewLine &
                         "                AvecPartGdsOC=@AvecPartGdsOC," & Environment.NewLine &
                         "                AvecPartFmseOC=@AvecPartFmseOC," & Environment.NewLine &
                         "                AvecNewForfaitCvoOC=@AvecNewForfaitCvoOC," & Environment.NewLine &
                         "                OvinsLaitNesAnneePassee=@OvinsLaitNesAnneePassee," & Environment.NewLine &
                         "                OvinsViandeNesAnneePassee=@OvinsViandeNesAnneePassee," & Environment.NewLine &
                         "                CaprinsLaitNesAnneePassee=@CaprinsLaitNesAnneePassee," & Environment.NewLine &
                         "                CaprinsViandeNesAnneePassee=@CaprinsViandeNesAnneePassee," & Environment.NewLine &
                         "                AvecCvoOvinsCaprins=@AvecCvoOvinsCaprins," & Environment.NewLine &
                         "                AvecPartAsdaVerte=@AvecPartAsdaVerte," & Environment.NewLine &
                         "                AvecPartAsdaJaune=@AvecPartAsdaJaune," & Environment.NewLine &
                         "                AvecPartAsdaVerteJaune=@AvecPartAsdaVerteJaune," & Environment.NewLine &
                         "                AvecCaisseCoupDurVolaille=@AvecCaisseCoupDurVolaille," & Environment.NewLine &
                         "                NbCaisseCoupDurVolaille=@NbCaisseCoupDurVolaille" & Environment.NewLine &
                         "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                         "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' The view is altered only after both new columns exist, because it selects them by name.
         ' WITH SCHEMABINDING requires the two-part dbo. names used here and an explicit column
         ' list. While the binding stands, the objects the view reads cannot be changed in ways
         ' that affect it. TauxNotifElectronique divides electronic movements by total movements:
         ' 1 electronic and 3 paper give 1/4 = 0.250000. When both counts are zero or NULL, the
         ' CASE returns 0 and no division takes place. NbElementsVolaille counts the matching
         ' FAC_COMPL_COTISATION_VOLAILLES rows, and ISNULL turns the case with none into 0.
         EnqueueWithInfo("ALTER VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
                         "WITH SCHEMABINDING" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "  SELECT f.IdFacture," & Environment.NewLine &
                         "         f.TypeTiers," & Environment.NewLine &
                         "         f.NumeroTiers," & Environment.NewLine &
                         "         f.NumDetenteur," & Environment.NewLine &
                         "         f.TypeFacture," & Environment.NewLine &
                         "         f.Annee," & Environment.NewLine &
                         "         f.NumOrdre," & Environment.NewLine &
                         "         f.CdOrganisme," & Environment.NewLine &
                         "         f.Destinataire1," & Environment.NewLine &
                         "         f.Destinataire2," & Environment.NewLine &
                         "         f.ComplAdresse," & Environment.NewLine &
                         "         f.AdresseVoie," & Environment.NewLine &
                         "         f.DistribSpeciale," & Environment.NewLine &
                         "         f.CPostal," & Environment.NewLine &
                         "         f.Commune," & Environment.NewLine &
                         "         f.Pays," & Environment.NewLine &
                         "         f.DtCreation," & Environment.NewLine &
                         "         f.UserCreation," & Environment.NewLine &
                         "         f.OrigineCreation," & Environment.NewLine &
                         "         f.DtMiseEnFact," & Environment.NewLine &
                         "         f.CdDemandeFact," & Environment.NewLine &
                         "         f.DtLimitePaiement," & Environment.NewLine &
                         "         f.Annule," & Environment.NewLine &
                         "         f.DtValeur," & Environment.NewLine &
                         "         f.Statut," & Environment.NewLine &
                         "         f.DtAnnulation," & Environment.NewLine &
                         "         f.MotifAnnulation," & Environment.NewLine &
                         "         f.UserAnnulation," & Environment.NewLine &
                         "         f.Observations," & Environment.NewLine &
                         "         f.SectCL," & Environment.NewLine &
                         "         f.MoisCL," & Environment.NewLine &
                         "         f.DtRealisationPrestation," & Environment.NewLine &
                         "         f.CdCommande," & Environment.NewLine &
                         "         f.CdComplCotisation," & Environment.NewLine &
                         "         f.CdPrestation," & Environment.NewLine &
                         "         f.CdLotPaiements," & Environment.NewLine &
                         "         f.OrdreLotPaiements," & Environment.NewLine &
                         "         f.CodePrestation," & Environment.NewLine &
                         "         f.CategoriePrestation," & Environment.NewLine &
                         "         f.LibPrestation," & Environment.NewLine &
                         "         f.LibTypeFacture," & Environment.NewLine &
                         "         f.LibOrigineCreation," & Environment.NewLine &
                         "         f.LibStatutLong," & Environment.NewLine &
                         "         f.LibStatutCourt," & Environment.NewLine &
                         "         f.CodeComptabilite," & Environment.NewLine &
                         "         f.LibOrganismeNomCourt," & Environment.NewLine &
                         "         f.LibOrganismeNomLong," & Environment.NewLine &
                         "         f.NbArticles," & Environment.NewLine &
                         "         f.BrutHT," & Environment.NewLine &
                         "         f.BrutTVA," & Environment.NewLine &
                         "         f.BrutTTC," & Environment.NewLine &
                         "         f.RemiseHT," & Environment.NewLine &
                         "         f.RemiseTVA," & Environment.NewLine &
                         "         f.RemiseTTC," & Environment.NewLine &
                         "         f.NetHT," & Environment.NewLine &
                         "         f.NetTVA," & Environment.NewLine &
                         "         f.NetTTC," & Environment.NewLine &
                         "         f.NbPaiements," & Environment.NewLine &
                         "         f.DerniereDatePaiement," & Environment.NewLine &
                         "         f.TotalPaye," & Environment.NewLine &
                         "         f.ResteAPayer," & Environment.NewLine &
                         "         f.CdBordereauATM," & Environment.NewLine &
                         "         f.CdMuseTitre," & Environment.NewLine &
                         "         f.AjustementSuiteTitre," & Environment.NewLine &
                         "         f.CdComptabilite," & Environment.NewLine &
                         "         f.Exercice," & Environment.NewLine &
                         "         f.DtTitre," & Environment.NewLine &
                         "         f.NumTitre," & Environment.NewLine &
                         "         f.TotalTtcTitre," & Environment.NewLine &
                         "         f.ResteAPayerTitre," & Environment.NewLine &
                         "         f.DtDerniereRelance," & Environment.NewLine &
                         "         f.NiveauRelance," & Environment.NewLine &
                         "         c.CdTypeCotisation," & Environment.NewLine &
                         "         c.Commentaire," & Environment.NewLine &
                         "         c.Categorie," & Environment.NewLine &
                         "         c.AdhNotifElectronique," & Environment.NewLine &
                         "         c.DtEditLivreBovin," & Environment.NewLine &
                         "         c.NbBovins," & Environment.NewLine &
                         "         c.NbPagesLivreBovin," & Environment.NewLine &
                         "         c.NbMvtPapier," & Environment.NewLine &
                         "         c.NbMvtElectronique," & Environment.NewLine &
                         "         c.NbMvtIgnore," & Environment.NewLine &
                         "         (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)) AS NbMvtTotal," & Environment.NewLine &
                         "         (CASE (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0))" & Environment.NewLine &
                         "          WHEN 0" & Environment.NewLine &
                         "          THEN 0" & Environment.NewLine &
                         "          ELSE CONVERT(decimal(5,0),ISNULL(c.NbMvtElectronique,0)) / CONVERT(decimal(5,0),(ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)))" & Environment.NewLine &
                         "          END) AS TauxNotifElectronique," & Environment.NewLine &
                         "         c.AvecRemise," & Environment.NewLine &
                         "         c.QuantiteRemise," & Environment.NewLine &
                         "         c.AvecRemiseNotifElectronique," & Environment.NewLine &
                         "         c.AvecPartASDA," & Environment.NewLine &
                         "         c.AvecPartGDS," & Environment.NewLine &
                         "         c.AvecPartFDSEA," & Environment.NewLine &
                         "         c.AvecPartEDE," & Environment.NewLine &
                         "         c.AvecPartCaisseSolidarite," & Environment.NewLine &
                         "         c.AvecRemboursementN98," & Environment.NewLine &
                         "         c.NbTotalN98," & Environment.NewLine &
                         "         c.NbRemboursementN98," & Environment.NewLine &
                         "         c.AvecCvoBovins," & Environment.NewLine &
                         "         c.UbeVache," & Environment.NewLine &
                         "         c.UbeAutreBovins," & Environment.NewLine &
                         "         c.AvecForfaitBovins," & Environment.NewLine &
                         "         c.AvecNbBovins," & Environment.NewLine &
                         "         c.AvecForfaitOC," & Environment.NewLine &
                         "         c.AvecForfaitCvoOC," & Environment.NewLine &
                         "         c.AvecCvoOvins," & Environment.NewLine &
                         "         c.AvecCvoCaprins," & Environment.NewLine &
                         "         c.AnneeRecensementOC," & Environment.NewLine &
                         "         c.OvinsLaitReproducteurs," & Environment.NewLine &
                         "         c.OvinsViandeReproducteurs," & Environment.NewLine &
                         "         c.CaprinsLaitReproducteurs," & Environment.NewLine &
                         "         c.CaprinsViandeReproducteurs," & Environment.NewLine &
                         "         c.OvinsEngraissesAnneePassee," & Environment.NewLine &
                         "         c.CaprinsEngraissesAnneePassee," & Environment.NewLine &
                         "         c.ModeNbBovins," & Environment.NewLine &
                         "         c.AvecAboNotifElec," & Environment.NewLine &
                         "         c.EstAboEstElevageBovin," & Environment.NewLine &
                         "         c.EstAboEstElevageOvin," & Environment.NewLine &
                         "         c.EstAboSiteNeutreBovin," & Environment.NewLine &
                         "         c.EstAboSiteNeutreOvin," & Environment.NewLine &
                         "         c.EstAboFTP," & Environment.NewLine &
                         "         c.AvecAboCPB," & Environment.NewLine &
                         "         c.AvecDocCircOC," & Environment.NewLine &
                         "         c.NbDocCircOC," & Environment.NewLine &
                         "         c.CdTransfertDetteAtm," & Environment.NewLine &
                         "         c.AvecForfaitElevageBovin," & Environment.NewLine &
                         "         c.AvecForfaitElevageBovinGDS," & Environment.NewLine &
                         "         c.AvecForfaitElevageVolaille," & Environment.NewLine &
                         "         c.AvecCvoVolaille," & Environment.NewLine &
                         "         c.AvecPartCaisseSolidarite2," & Environment.NewLine &
                         "         c.AvecFactBouclesN10," & Environment.NewLine &
                         "         c.NbBouclesN10HDX," & Environment.NewLine &
                         "         c.NbBouclesN10FDX," & Environment.NewLine &
                         "         c.AvecFactBouclesR2Elec," & Environment.NewLine &
                         "         c.NbBouclesR2HDX," & Environment.NewLine &
                         "         c.NbBouclesR2FDX," & Environment.NewLine &
                         "         ISNULL(vol.NbElements, 0) AS NbElementsVolaille," & Environment.NewLine &
                         "         c.CdComplCotisTrfAtm," & Environment.NewLine &
                         "         c.CdOrganismePrest," & Environment.NewLine &
                         "         c.AvecForfaitCvoBovins," & Environment.NewLine &
                         "         c.AvecPartGdsAsdaRech," & Environment.NewLine &
                         "         c.AvecPartFMSE," & Environment.NewLine &
                         "         c.AvecPartCaisseCoupDur," & Environment.NewLine &
                         "         c.AvecForfaitElevageOcGds," & Environment.NewLine &
                         "         c.AvecPartGdsOC," & Environment.NewLine &
                         "         c.AvecPartFmseOC," & Environment.NewLine &
                         "         c.AvecNewForfaitCvoOC," & Environment.NewLine &
                         "         c.OvinsLaitNesAnneePassee," & Environment.NewLine &
                         "         c.OvinsViandeNesAnneePassee," & Environment.NewLine &
                         "         c.CaprinsLaitNesAnneePassee," & Environment.NewLine &
                         "         c.CaprinsViandeNesAnneePassee," & Environment.NewLine &
                         "         c.AvecCvoOvinsCaprins," & Environment.NewLine &
                         "         c.AvecCaisseCoupDurVolaille," & Environment.NewLine &
                         "         c.NbCaisseCoupDurVolaille" & Environment.NewLine &
                         "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                         "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
                         "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & Environment.NewLine &
                         "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                         "             GROUP BY CdComplCotisation) vol" & Environment.NewLine &
                         "  ON vol.CdComplCotisation = c.IdComplCotisation;")

      End Sub

      ''' <summary>
      ''' CR_108 : Nouvelle table FAC_TYPE_COTISATION_DETAIL_CDVOL
      ''' </summary>
      Private Sub Create_FAC_TYPE_COTISATION_DETAIL_CDVOL()
         ' The table holds the poultry types attached to one contribution type, one row per
         ' (CdTypeCotisation, TypeVolaille), as enforced by the unique index on 751. The foreign
         ' key uses NO ACTION on both update and delete. Detail rows therefore block deletion of
         ' their contribution type and must be deleted first. TypeVolaille uses French_CI_AS,
         ' which is case-insensitive and accent-sensitive: 'ab' and 'AB' compare equal, both in
         ' lookups and in the unique index. CREATE TABLE fails if the table already exists, so
         ' this step cannot be replayed on a database that already has it.
         EnqueueWithInfo("CREATE TABLE dbo.FAC_TYPE_COTISATION_DETAIL_CDVOL (" & Environment.NewLine &
                         "  IdTypeCotisationDetailCoupDurVolaille int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
                         "  CdTypeCotisation int NOT NULL," & Environment.NewLine &
                         "  TypeVolaille varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                         "  CONSTRAINT FAC_TYPE_COTISATION_DETAIL_CDVOL_pk PRIMARY KEY CLUSTERED (IdTypeCotisationDetailCoupDurVolaille)" & Environment.NewLine &
                         "    WITH (" & Environment.NewLine &
                         "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                         "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine &
                         "  CONSTRAINT FAC_TYPE_COTISATION_DETAIL_CDVOL_fk FOREIGN KEY (CdTypeCotisation)" & Environment.NewLine &
                         "  REFERENCES dbo.FAC_TYPE_COTISATION (IdTypeCotisation)" & Environment.NewLine &
                         "  ON UPDATE NO ACTION" & Environment.NewLine &
                         "  ON DELETE NO ACTION" & Environment.NewLine &
                         ")" & Environment.NewLine &
                         "ON [PRIMARY]")

         ' Only one row per contribution type and poultry type is allowed. An insert or update
         ' through Action_FAC_TYPE_COTISATION_DETAIL_CDVOL that repeats a pair fails with a
         ' duplicate-key error. Because of the case-insensitive collation, values that differ only
         ' in letter case also count as duplicates. The index must be created after the table on
         ' 736 exists.
         EnqueueCreateUniqueIndex("dbo.FAC_TYPE_COTISATION_DETAIL_CDVOL", "FAC_TYPE_COTISATION_DETAIL_CDVOL_uq", "CdTypeCotisation, TypeVolaille", "PRIMARY")

         ' The procedure is created after the table, because a procedure naming columns of an
         ' existing table is checked against them. The mode values I, U and D follow the same
         ' pattern as the other Action_ procedures. Any other mode does nothing. Mode U can move a
         ' row to another contribution type; the foreign key rejects a CdTypeCotisation that does
         ' not exist. The unique index rejects a pair that already exists. An unknown id updates
         ' or deletes nothing and raises no error. Like the table, CREATE PROCEDURE fails if the
         ' procedure already exists.
         EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_TYPE_COTISATION_DETAIL_CDVOL" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IdTypeCotisationDetailCoupDurVolaille int OUTPUT," & Environment.NewLine &
                         "       @CdTypeCotisation int," & Environment.NewLine &
                         "       @TypeVolaille varchar(4)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "            BEGIN" & Environment.NewLine &
                         "            INSERT INTO dbo.FAC_TYPE_COTISATION_DETAIL_CDVOL" & Environment.NewLine &
                         "                   (CdTypeCotisation," & Environment.NewLine &
                         "                    TypeVolaille)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@CdTypeCotisation," & Environment.NewLine &
                         "                    @TypeVolaille);" & Environment.NewLine &
                         "            SET @IdTypeCotisationDetailCoupDurVolaille = SCOPE_IDENTITY();" & Environment.NewLine &
                         "            END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE dbo.FAC_TYPE_COTISATION_DETAIL_CDVOL" & Environment.NewLine &
                         "            SET CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
                         "                TypeVolaille=@TypeVolaille" & Environment.NewLine &
                         "            WHERE IdTypeCotisationDetailCoupDurVolaille = @IdTypeCotisationDetailCoupDurVolaille;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.FAC_TYPE_COTISATION_DETAIL_CDVOL" & Environment.NewLine &
                         "            WHERE IdTypeCotisationDetailCoupDurVolaille = @IdTypeCotisationDetailCoupDurVolaille;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' This returns at most one row, because the filter is on the primary key. It returns an
         ' empty result for an unknown id or a NULL id. SELECT * follows the table's column order,
         ' so adding a column to the table changes the shape of the result.
         EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_TYPE_COTISATION_DETAIL_CDVOL" & Environment.NewLine &
                         "       @IdTypeCotisationDetailCoupDurVolaille int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM dbo.FAC_TYPE_COTISATION_DETAIL_CDVOL" & Environment.NewLine &
                         "     WHERE IdTypeCotisationDetailCoupDurVolaille=@IdTypeCotisationDetailCoupDurVolaille" & Environment.NewLine &
                         "END")

         ' This returns every poultry row for one contribution type, or an empty result if there
         ' are none. With no ORDER BY, the row order is not guaranteed. SELECT * follows the
         ' table's column order.
         EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TYPE_COTISATION_DETAIL_CDVOL" & Environment.NewLine &
                         "       @CdTypeCotisation int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM dbo.FAC_TYPE_COTISATION_DETAIL_CDVOL" & Environment.NewLine &
                         "     WHERE CdTypeCotisation=@CdTypeCotisation" & Environment.NewLine &
                         "END")

      End Sub

   End Class
End Namespace
