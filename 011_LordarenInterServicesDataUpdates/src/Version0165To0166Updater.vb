' Moves an accounting reference table and its parameter table from schema version 165 to 166 by
' queuing SQL text that the base updater is left to run. FillSqlCommands drives two private steps:
' one adds a bit column to REF_COMPTABILITE, rewrites the insert/update/delete procedure around it
' and sets the flag for a fixed list of rows, and the other inserts two numeric packaging
' parameters into REF_PARAM. All statements are built as literal strings with no runtime values.
' Within the accounting step the queuing order matters, because the later statements name the new
' column.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

  ''' <summary>
  ''' Schema step from version 165 to 166. It adds the UsesBellemex flag to REF_COMPTABILITE and adds
  ''' the packaging parameters for circulation documents.
  ''' </summary>
  Friend NotInheritable Class Version0165To0166Updater
    Inherits BaseSqlServerUpdater

#Region "Shared methods"

#Region "Constructors"

    ''' <summary>
    ''' The updater takes no arguments, so the data worker, the checker and the version pair 165 to
    ''' 166 are fixed here rather than chosen by the caller.
    ''' </summary>
    Public Sub New()
      ' The two integers are the schema versions this step leaves and reaches, and they must chain
      ' with the neighbouring updaters so each one starts where the previous one stopped.
      MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 165, 166)
    End Sub

#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' Builds the whole command list for this version step, and it adds commands only through the
    ''' queuing calls in the two helpers below.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' Runs first so the column, the rewritten procedure and the flag update are queued ahead of
      ' the parameter inserts.
      Me.Maj_REF_COMPTABILITE()
      ' The parameter inserts do not touch REF_COMPTABILITE, so placing them second puts no extra
      ' constraint on the accounting statements.
      Me.AddParams()
    End Sub

    ''' <summary>
    ''' Queues three statements whose order is a dependency chain: the column must exist before the
    ''' procedure body that reads and writes it, and before the UPDATE that sets it.
    ''' </summary>
    Private Sub Maj_REF_COMPTABILITE()
      ' Adds UsesBellemex as a bit column and passes "0" as the default value text, so the column
      ' exists before the ALTER PROCEDURE that follows refers to it by name.
      Me.EnqueueCreateColumn("dbo", "REF_COMPTABILITE", "UsesBellemex", "bit", True, False, "0")
      ' The full parameter list and body are replaced, not extended. @UsesBellemex has no default,
      ' so every caller of Action_REF_COMPTABILITE must now pass it or the call fails. Update mode
      ' never changes IdComptabilite, which is the key it filters on.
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
                         "       @UsesBellemex bit" & Environment.NewLine &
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
                         "                    UsesBellemex)" & Environment.NewLine &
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
                         "                    @UsesBellemex);" & Environment.NewLine &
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
                         "                UsesBellemex=@UsesBellemex" & Environment.NewLine &
                         "            WHERE IdComptabilite=@IdComptabilite;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.REF_COMPTABILITE" & Environment.NewLine &
                         "            WHERE IdComptabilite = @IdComptabilite;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")
      ' Turns the flag on only for the five listed accounting codes. Every other row keeps
      ' whatever value the column got when it was created. An id from the list that is missing
      ' from the table is skipped without an error, because the statement just updates fewer rows.
      Me.Enqueue("UPDATE dbo.REF_COMPTABILITE SET UsesBellemex=1 WHERE IDComptabilite IN ('CRA', 'CAR', 'CAI', 'C57', 'C52');")

    End Sub

    ''' <summary>
    ''' Adds two REF_PARAM rows that hold values in RefNombre. Their text and date fields are NULL
    ''' and their boolean field is 0.
    ''' </summary>
    Private Sub AddParams()
      ' Stores 6 as the number of reams per carton for the sheep/goat circulation document, keyed
      ' by CodeRef DOC_OC_NB_RAM_CARTON.
      Me.Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, RefBoolean, Commentaire) VALUES ('DOC_OC_NB_RAM_CARTON',NULL, NULL, 6, 0, 'Document de circulation ovins/caprins : nombre de ramettes par carton');")
      ' Stores 125 as the number of documents per ream. Read together with the previous row, this
      ' describes cartons of 6 × 125 = 750 documents.
      Me.Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, RefBoolean, Commentaire) VALUES ('DOC_OC_NB_DOC_RAM',NULL, NULL, 125, 0, 'Document de circulation ovins/caprins : nombre de documents par ramette');")
    End Sub

#End Region

  End Class

End Namespace
