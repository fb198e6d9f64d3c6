Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

  ''' <summary>
  ''' Schema step from version 166 to 167. It adds the per-entity code prefix BellemexPrefixeCdExt to
  ''' REF_COMPTABILITE.
  ''' </summary>
  Friend NotInheritable Class Version0166To0167Updater
    Inherits BaseSqlServerUpdater

#Region "Shared methods"

#Region "Constructors"

    ''' <summary>
    ''' The worker comes from InterServicesDataWorker.NewInstance and a new InterServicesDataChecker
    ''' is built for each updater. Both go to the base class along with the version pair. The class
    ''' declares no fields, so any state this step uses is held by BaseSqlServerUpdater.
    ''' </summary>
    Public Sub New()
      ' 166 and 167 are the versions this step goes from and to; they must follow the 165-to-166
      ' step.
      MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 166, 167)
    End Sub

#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' The column is created before the procedure is altered, for the same reason as in the
    ''' previous step: the procedure body names it.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' All of this step's commands come from this one call. Any further 167 change that reads
      ' BellemexPrefixeCdExt has to be queued after it, so that the column already exists when
      ' that command runs.
      Me.Maj_REF_COMPTABILITE()
    End Sub

    Private Sub Maj_REF_COMPTABILITE()
      ' varchar(3) leaves room for exactly three characters, as in the prefixes set below.
      Me.EnqueueCreateColumn("dbo", "REF_COMPTABILITE", "BellemexPrefixeCdExt", "varchar(3)", True)
      ' This replaces the 166 version in full, so it repeats @UsesBellemex alongside the new
      ' parameter. @BellemexPrefixeCdExt has no default, so every caller must now pass both.
      Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_REF_COMPTABILITE" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IdComptabilite varchar(3)," & Environment.NewLine &
                         "       @Libelle varchar(100)," & Environment.NewLine &
                         "       @CodeLogiciel varchar(4)," & Environment.NewLine &
                         "       @NumEmetteurPrelAuto varchar(6)," & Environment.NewLine &
                         "       @Rib varchar(100)," & Environment.NewLine &
                         "       @Iban varchar(100)," & Environment.NewLine &
                         "       @Bic varchar(100)," & Environment.NewLine &
                         "       @DomiciliationRib varchar(100)," & Environment.NewLine &
                         "       @OrdreCheque varchar(100)," & Environment.NewLine &
                         "       @DtMajEtatRestes datetime," & Environment.NewLine &
                         "       @UserMajEtatRestes varchar(50)," & Environment.NewLine &
                         "       @NumEmetteurSepa varchar(20)," & Environment.NewLine &
                         "       @MuseCodeEtablissement varchar(5)," & Environment.NewLine &
                         "       @UsesBellemex bit," & Environment.NewLine &
                         "       @BellemexPrefixeCdExt varchar(3)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "     BEGIN" & Environment.NewLine &
                         "            INSERT INTO dbo.REF_COMPTABILITE" & Environment.NewLine &
                         "                   (IdComptabilite," & Environment.NewLine &
                         "                    Libelle," & Environment.NewLine &
                         "                    CodeLogiciel," & Environment.NewLine &
                         "                    NumEmetteurPrelAuto," & Environment.NewLine &
                         "                    Rib," & Environment.NewLine &
                         "                    Iban," & Environment.NewLine &
                         "                    Bic," & Environment.NewLine &
                         "                    DomiciliationRib," & Environment.NewLine &
                         "                    OrdreCheque," & Environment.NewLine &
                         "                    DtMajEtatRestes," & Environment.NewLine &
                         "                    UserMajEtatRestes," & Environment.NewLine &
                         "                    NumEmetteurSepa," & Environment.NewLine &
                         "                    MuseCodeEtablissement," & Environment.NewLine &
                         "                    UsesBellemex," & Environment.NewLine &
                         "                    BellemexPrefixeCdExt)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@IdComptabilite," & Environment.NewLine &
                         "                    @Libelle," & Environment.NewLine &
                         "                    @CodeLogiciel," & Environment.NewLine &
                         "                    @NumEmetteurPrelAuto," & Environment.NewLine &
                         "                    @Rib," & Environment.NewLine &
                         "                    @Iban," & Environment.NewLine &
                         "                    @Bic," & Environment.NewLine &
                         "                    @DomiciliationRib," & Environment.NewLine &
                         "                    @OrdreCheque," & Environment.NewLine &
                         "                    @DtMajEtatRestes," & Environment.NewLine &
                         "                    @UserMajEtatRestes," & Environment.NewLine &
                         "                    @NumEmetteurSepa," & Environment.NewLine &
                         "                    @MuseCodeEtablissement," & Environment.NewLine &
                         "                    @UsesBellemex," & Environment.NewLine &
                         "                    @BellemexPrefixeCdExt);" & Environment.NewLine &
                         "     END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE dbo.REF_COMPTABILITE" & Environment.NewLine &
                         "            SET CodeLogiciel=@CodeLogiciel," & Environment.NewLine &
                         "                Libelle=@Libelle," & Environment.NewLine &
                         "                NumEmetteurPrelAuto=@NumEmetteurPrelAuto," & Environment.NewLine &
                         "                Rib=@Rib," & Environment.NewLine &
                         "                Iban=@Iban," & Environment.NewLine &
                         "                Bic=@Bic," & Environment.NewLine &
                         "                DomiciliationRib=@DomiciliationRib," & Environment.NewLine &
                         "                OrdreCheque=@OrdreCheque," & Environment.NewLine &
                         "                DtMajEtatRestes=@DtMajEtatRestes," & Environment.NewLine &
                         "                UserMajEtatRestes=@UserMajEtatRestes," & Environment.NewLine &
                         "                NumEmetteurSepa=@NumEmetteurSepa," & Environment.NewLine &
                         "                MuseCodeEtablissement=@MuseCodeEtablissement," & Environment.NewLine &
                         "                UsesBellemex=@UsesBellemex," & Environment.NewLine &
                         "                BellemexPrefixeCdExt=@BellemexPrefixeCdExt" & Environment.NewLine &
                         "            WHERE IdComptabilite=@IdComptabilite;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.REF_COMPTABILITE" & Environment.NewLine &
                         "            WHERE IdComptabilite = @IdComptabilite;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")
      ' Only three entities get a prefix. CRA and CAR, which have UsesBellemex set in the previous
      ' step, are not assigned one here, and an id that does not exist updates nothing.
      Me.Enqueue("UPDATE dbo.REF_COMPTABILITE SET BellemexPrefixeCdExt='42_' WHERE IDComptabilite='CAI';")
      ' Each UPDATE is queued as its own command and filters on a different id. None of them
      ' depends on another, so their order among the three does not matter; they only need to come
      ' after the column creation. The prefix for C52 repeats the digits of its id followed by an
      ' underscore.
      Me.Enqueue("UPDATE dbo.REF_COMPTABILITE SET BellemexPrefixeCdExt='52_' WHERE IDComptabilite='C52';")
      ' Each statement writes a fixed literal, so running it again leaves the same value. It would
      ' also overwrite any prefix that a caller had set for C57 through the procedure's 'U' mode.
      ' Like C52, C57 takes its digits from its id, while CAI is the one id here whose prefix,
      ' 42_, is not drawn from its own name.
      Me.Enqueue("UPDATE dbo.REF_COMPTABILITE SET BellemexPrefixeCdExt='57_' WHERE IDComptabilite='C57';")
    End Sub

#End Region

  End Class

End Namespace
