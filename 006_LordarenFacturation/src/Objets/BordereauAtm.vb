' Loads, edits, validates and persists an ATM remittance slip, and keeps four related sets in step
' with it: the CVO bordereaux and factures attached to it, its CVO bilan, and one detail row per
' imputation year. Each relation is loaded lazily on first read and tracked by a loaded flag;
' clearing a flag makes the next read go back to the database, and reloading bordereaux or
' factures also clears the bilan flag. TraiterConstitution saves changed elements inside a
' transaction, then CalculerTotaux reloads both collections, rebuilds the bilan and syncs the
' yearly details before the header is saved. The header save runs the DependanceUpdate hooks,
' which persist the relations after an insert, before an update or before a delete. Every
' IEntityCvo member and every Libelle display property reads its figure from the bilan.
Imports GallaTor.Extensions
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports GallaTor.UI.Core
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Core.Objets
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Objets
''' <summary>
''' Bordereau de reversement des redevances des factures collectées par le réseau A.T.M.
''' </summary>
''' <remarks>Ce bordereau joue un rôle équivalent au Bordereau Facture mais pour les factures collectées par A.T.M.
''' Les bordereaux ATM peuvent collecter un CVO.</remarks>
<Serializable()> _
Public NotInheritable Class BordereauAtm
    Inherits BaseLordarenUpdatableDataEntity
    Implements ICopyable(Of BordereauAtm)
    Implements IEntityCvo

#Region " Shared " ' ============================================================================================================================

    ''' <summary>
    ''' Ids of zero or less return Nothing without touching the database. Otherwise the row comes
    ''' from ReadData and is handed to the private row constructor at position 1. When the procedure
    ''' finds no row the result is also Nothing, so callers must test for Nothing.
    ''' </summary>
    Public Shared Function Load(ByVal idBordereauAtm As Integer) As BordereauAtm
        If idBordereauAtm <= 0 Then
            Return Nothing
        End If
        Dim dr As DataRow = ReadData(idBordereauAtm)
        If dr Is Nothing Then
            Return Nothing
        Else
            Return New BordereauAtm(dr, 1)
        End If
    End Function

    ''' <summary>
    ''' The stored procedure returns a count of uses for this slip's id, and any count above zero
    ''' means the slip is in use. EstUtilise calls this on every read, and Delete relies on it to
    ''' refuse the deletion.
    ''' </summary>
    Public Shared Function IsUsed(ByVal bordAtm As BordereauAtm) As Boolean
        If bordAtm Is Nothing Then
            Throw New ArgumentNullException("bordAtm")
        End If
        Dim count As Integer = CInt(InterServicesDataWorker.NewInstance().ExecuteScalar(CommandType.StoredProcedure, "dbo.sp_getUsed_FAC_BORDERAU_ATM", _
                                     New SqlParameter("@CdBordereauATM", bordAtm.IdBordereauAtm)))
        Return count > 0
    End Function
#End Region

#Region " Constructeurs " ' =================================================================================================================

    ''' <summary>
    ''' Builds an unsaved slip with the same four authorization rules the row constructor uses. The
    ''' validation date stays at Date.MinValue, which HasValidation reads as not validated.
    ''' </summary>
    Public Sub New()
        MyBase.New(RegleAutorisationEntite.SismaAnneeEncours, _
                   RegleAutorisationEntite.SiAnneeComptaOuverte, _
                   RegleAutorisationEntite.SiAnneeComptaOuverte, _
                   RegleAutorisationEntite.SiAnneeComptaOuverte)
        '  Bordereau ATM non validé par défaut
        _DtCreation = Date.Now
        ' Only the date part is kept. A slip created at 14:35 therefore gets a closing date of
        ' that same day at 00:00, while the creation stamp keeps 14:35.
        _DtClotureCompte = Date.Now.Date
    End Sub
    ''' <summary>
    ''' Used by Load; the row and its position go to the base entity constructor.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        MyBase.New(RegleAutorisationEntite.SismaAnneeEncours, _
                   RegleAutorisationEntite.SiAnneeComptaOuverte, _
                   RegleAutorisationEntite.SiAnneeComptaOuverte, _
                   RegleAutorisationEntite.SiAnneeComptaOuverte, _
                   dRow, _
                   rowPosition)
    End Sub

#Region " Gestion de la sérialisation et de la copie "
    ''' <summary>
    ''' Deserialization constructor for runtime serialization; the base restores the state.
    ''' </summary>
    Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
    ''' <summary>
    ''' Adds nothing of its own to the SerializationInfo. The fields specific to this class travel
    ''' through InternalSerializeOwnedData.
    ''' </summary>
    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub
    ''' <summary>
    ''' Base data is written first, then this class's fields, then each relation as a loaded flag
    ''' followed by its object. The reader must consume exactly the same sequence with matching
    ''' types. A new field therefore has to be added at the same position in both methods, or every
    ''' later value is read out of place.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        MyBase.InternalSerializeOwnedData(writer, context)
        With writer
            .WriteObject(_AnneeCompta)
            .Write(_NumOrdre)
            .WriteOptimized(_DtCreation)
            .WriteOptimized(_DtValidation)
            .WriteOptimized(_Description)
            .WriteOptimized(_DtClotureCompte)
            '  Relations
            .Write(_Loaded_Bordereaux)
            .WriteObject(_Bordereaux)
            .Write(_Loaded_Factures)
            .WriteObject(_Factures)
            .Write(_Loaded_Details)
            .WriteObject(_Details)
            .Write(_Loaded_BilanCvo)
            .WriteObject(_BilanCvo)
        End With
    End Sub
    ''' <summary>
    ''' Reads back in the writer's order. Each WriteOptimized date pairs with ReadOptimizedDateTime,
    ''' the description with ReadOptimizedString, and the Byte order number with ReadByte. The
    ''' DirectCast calls assume the written objects had the relation types declared on the fields.
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
        If reader Is Nothing Then Throw New ArgumentNullException("reader")
        MyBase.InternalDeserializeOwnedData(reader, context)
        With reader
            _AnneeCompta = DirectCast(.ReadObject(), Annee)
            _NumOrdre = .ReadByte()
            _DtCreation = .ReadOptimizedDateTime()
            _DtValidation = .ReadOptimizedDateTime()
            _Description = .ReadOptimizedString()
            _DtClotureCompte = .ReadOptimizedDateTime()
            '  Relations
            _Loaded_Bordereaux = .ReadBoolean()
            _Bordereaux = DirectCast(.ReadObject(), BilanCvoBordereauCollection)
            _Loaded_Factures = .ReadBoolean()
            _Factures = DirectCast(.ReadObject(), BilanCvoFactureCollection)
            _Loaded_Details = .ReadBoolean()
            _Details = DirectCast(.ReadObject(), BordereauAtmDetailCollection)
            _Loaded_BilanCvo = .ReadBoolean()
            _BilanCvo = DirectCast(.ReadObject(), BilanCvoBordereauAtm)
        End With
    End Sub
    ''' <summary>
    ''' Relies on the base CopyCore returning an instance of this class; the DirectCast fails
    ''' otherwise.
    ''' </summary>
    Public Function Copy() As BordereauAtm Implements ICopyable(Of BordereauAtm).Copy
        Return DirectCast(CopyCore(), BordereauAtm)
    End Function
#End Region

#Region " Implémentations "

#Region " IEntityCvo "
    ''' <summary>
    ''' Constant tag that tells CVO processing this piece is an ATM slip.
    ''' </summary>
    Public ReadOnly Property TypePiece() As TypeBilanCvo Implements IEntityCvo.TypePiece
        Get
            Return TypeBilanCvo.BordereauAtm
        End Get
    End Property
    Public ReadOnly Property LibelleTypePiece() As String Implements IEntityCvo.LibelleTypePiece
        Get
            Return "Bordereau reversement A.T.M"
        End Get
    End Property
    ''' <summary>
    ''' The piece date is the creation date, not the validation date.
    ''' </summary>
    Public ReadOnly Property DatePiece() As Date Implements IEntityCvo.DatePiece
        Get
            Return DateCreation
        End Get
    End Property
    ''' <summary>
    ''' Uses the full slip number, so the label reads "N/A" until the organisme with a comptabilité,
    ''' the year and a non-zero order number are all set.
    ''' </summary>
    Public ReadOnly Property LibellePiece() As String Implements IEntityCvo.LibellePiece
        Get
            Return LibelleNumeroBordereauAtmComplet
        End Get
    End Property
    ''' <summary>
    ''' This member and every Cvo member below simply forward to BilanCvo. Because of that, the
    ''' first read of any of them can load the bilan from the database, or create one when none is
    ''' stored.
    ''' </summary>
    Public ReadOnly Property HasCvo() As Boolean Implements IEntityCvo.HasCvo
        Get
            Return BilanCvo.HasCvo
        End Get
    End Property
    Public ReadOnly Property CvoBovin() As MontantCvo Implements IEntityCvo.CvoBovin
        Get
            Return BilanCvo.CvoBovin
        End Get
    End Property
    Public ReadOnly Property CvoForfaitBovin() As MontantCvo Implements IEntityCvo.CvoForfaitBovin
        Get
            Return BilanCvo.CvoForfaitBovin
        End Get
    End Property
    Public ReadOnly Property CvoOvin() As MontantCvo Implements IEntityCvo.CvoOvin
        Get
            Return BilanCvo.CvoOvin
        End Get
    End Property
    Public ReadOnly Property CvoCaprin() As MontantCvo Implements IEntityCvo.CvoCaprin
        Get
            Return BilanCvo.CvoCaprin
        End Get
    End Property
    Public ReadOnly Property CvoOvinCaprin() As MontantCvo Implements IEntityCvo.CvoOvinCaprin
        Get
            Return BilanCvo.CvoOvinCaprin
        End Get
    End Property
    Public ReadOnly Property CvoForfaitOC() As MontantCvo Implements IEntityCvo.CvoForfaitOC
        Get
            Return BilanCvo.CvoForfaitOC
        End Get
    End Property
    Public ReadOnly Property CvoEquin() As MontantCvo Implements IEntityCvo.CvoEquin
        Get
            Return BilanCvo.CvoEquin
        End Get
    End Property
    Public ReadOnly Property CvoVolaille() As MontantCvo Implements IEntityCvo.CvoVolaille
        Get
            Return BilanCvo.CvoVolaille
        End Get
    End Property
    Public ReadOnly Property CvoTotal() As MontantCvo Implements IEntityCvo.CvoTotal
        Get
            Return BilanCvo.CvoTotal
        End Get
    End Property
    Public ReadOnly Property CvoNombreEspeces() As Integer Implements IEntityCvo.CvoNombreEspeces
        Get
            Return BilanCvo.CvoNombreEspeces
        End Get
    End Property
    ''' <summary>
    ''' Per-species dictionary, also taken from the bilan.
    ''' </summary>
    Public ReadOnly Property EspeceDictionary() As EspeceCvoDictionary Implements IEntityCvo.EspeceDictionary
        Get
            Return BilanCvo.EspeceDictionary
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Re-reads the current id through the same procedure Load uses.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
        Get
            Return ReadData(IdBordereauAtm)
        End Get
    End Property
    ''' <summary>
    ''' A fresh worker instance is created on each access.
    ''' </summary>
    Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
        Get
            Return InterServicesDataWorker.NewInstance()
        End Get
    End Property
    ''' <summary>
    ''' Copies the row's columns into the fields and sets the primary key. A null DtValidation
    ''' becomes Date.MinValue, meaning not validated, and a null Description becomes an empty
    ''' string. The other columns are converted without a null check, so they must be filled. The
    ''' four loaded flags are cleared at the end, so every relation is reloaded from the database
    ''' after a fill or a reload.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        If dRow Is Nothing Then Throw New ArgumentNullException("dRow")
        SetObjectDatabasePrimaryKeyValue(CInt(dRow("IDBordereauATM")))
        CodeOrganisme = dRow("CdOrganisme").ToString()
        ' The year object is built from the text form of the column.
        _AnneeCompta = New Annee(dRow("AnneeCompta").ToString())
        _NumOrdre = CByte(dRow("NumOrdre"))
        _DtCreation = CDate(dRow("DtCreation"))
        _DtValidation = If(dRow.IsNull("DtValidation"), Date.MinValue, CDate(dRow("DtValidation")))
        _Description = If(dRow.IsNull("Description"), String.Empty, dRow("Description").ToString())
        _DtClotureCompte = CDate(dRow("DtClotureCompte"))
        _Loaded_Bordereaux = False
        _Loaded_Factures = False
        _Loaded_Details = False
        _Loaded_BilanCvo = False
    End Sub

    ''' <summary>
    ''' Le code comptabilité est celui de l'organisme ; la clé créée revient dans IdBordereauAtm.
    ''' </summary>
    Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
        ' The id travels in both directions. On insert it is sent as DBNull and the procedure
        ' hands back the new key; in other modes it carries the current id.
        Dim pIdBordereauAtm As New SqlParameter("@IDBordereauATM", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, CObj(DBNull.Value), CObj(IdBordereauAtm))}
        Dim qr = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_BORDEREAU_ATM",
                                 New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                                 New SqlParameter("@CdComptabilite", SqlDbType.VarChar, 3) With {.Value = FillParameter(CodeComptabilite)},
                                 pIdBordereauAtm,
                                 New SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(CodeOrganisme)},
                                 New SqlParameter("@AnneeCompta", SqlDbType.Char, 2) With {.Value = FillParameter(_AnneeCompta.Notation2Chiffres)},
                                 New SqlParameter("@DtCreation", SqlDbType.DateTime) With {.Value = FillParameter(_DtCreation)},
                                 New SqlParameter("@DtValidation", SqlDbType.DateTime) With {.Value = FillParameter(_DtValidation)},
                                 New SqlParameter("@Description", SqlDbType.VarChar, 255) With {.Value = FillParameter(_Description)},
                                 New SqlParameter("@DtClotureCompte", SqlDbType.DateTime) With {.Value = FillParameter(_DtClotureCompte)})
        ' The new key is applied only when the insert succeeded and the output parameter holds a
        ' real value. A failed insert therefore leaves IdBordereauAtm unchanged.
        Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
        If success AndAlso mode = ModeInsert AndAlso pIdBordereauAtm.Value IsNot Nothing AndAlso pIdBordereauAtm.Value IsNot DBNull.Value Then
            SetObjectDatabasePrimaryKeyValue(CInt(pIdBordereauAtm.Value))
        End If
        Return success
    End Function

    ''' <summary>
    ''' Runs after the header insert, so IdBordereauAtm already holds the new key. Each bordereau
    ''' and facture not marked deleted is linked through ReverserAtm and saved on its own, and the
    ''' first failed save stops the method with False. The bilan and details are then written with
    ''' the new key, and the base hook runs last.
    ''' </summary>
    Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
        '  Enregistrer la relation factures <-> bordereau ATM
        For Each bo As BilanCvoBordereau In Bordereaux
            If bo.DataState <> DataState.Deleted Then
                bo.ReverserAtm(Me)   '  définir la relation
                If Not bo.SaveToDatabase() Then Return False
            End If
        Next
        For Each fa As BilanCvoFacture In Factures
            If fa.DataState <> DataState.Deleted Then
                fa.ReverserAtm(Me)   '  définir la relation
                If Not fa.SaveToDatabase() Then Return False
            End If
        Next
        '  Enregistrer le bilan bordereau ATM (nouvelle instance)
        _BilanCvo = New BilanCvoBordereauAtm(Me)
        If Not _BilanCvo.SaveToDatabase() Then Return False
        '  Recalculer les enregistrements détails condidérés comme persistants
        For Each lstDetail As BordereauAtmDetail In Details
            If lstDetail.DataState <> DataState.Deleted Then
                '  contrôle qui devrait être inutile
                lstDetail.CodeBordereauAtm = IdBordereauAtm
                If Not lstDetail.SaveToDatabase() Then Return False
            End If
        Next
        Return MyBase.DependanceUpdateAfterAdding()
    End Function
    ''' <summary>
    ''' Only relations already loaded and dirty are saved. Testing the loaded flag first means
    ''' untouched relations are not fetched just to be checked. Saves run in the order bordereaux,
    ''' factures, bilan, details, and the first failure returns False.
    ''' </summary>
    Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
        If _Loaded_Bordereaux AndAlso Bordereaux IsNot Nothing AndAlso Bordereaux.IsDirty Then
            If Not Bordereaux.SaveToDatabase() Then Return False
        End If
        If _Loaded_Factures AndAlso Factures IsNot Nothing AndAlso Factures.IsDirty Then
            If Not Factures.SaveToDatabase() Then Return False
        End If
        ' Unlike the others, this check reads the BilanCvo property directly, so it loads or
        ' creates the bilan when it is not loaded yet.
        If BilanCvo IsNot Nothing AndAlso BilanCvo.IsDirty Then
            If Not BilanCvo.SaveToDatabase() Then Return False
        End If
        If _Loaded_Details AndAlso Details IsNot Nothing AndAlso Details.IsDirty Then
            If Not Details.SaveToDatabase() Then Return False
        End If
        Return MyBase.DependanceUpdateBeforeModifying()
    End Function
    ''' <summary>
    ''' Here no loaded flag is tested, so reading each property loads that relation before IsDirty
    ''' is checked. This is how detachments made by Delete through OterReversementAtm reach the
    ''' database before the base hook runs.
    ''' </summary>
    Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
        '  Pas de recalcul du bilan car en suppression
        If Bordereaux IsNot Nothing AndAlso Bordereaux.IsDirty Then
            If Not Bordereaux.SaveToDatabase() Then Return False
        End If
        If Factures IsNot Nothing AndAlso Factures.IsDirty Then
            If Not Factures.SaveToDatabase() Then Return False
        End If
        If BilanCvo IsNot Nothing AndAlso BilanCvo.IsDirty Then
            If Not BilanCvo.SaveToDatabase() Then Return False
        End If
        If Details IsNot Nothing AndAlso Details.IsDirty Then
            If Not Details.SaveToDatabase() Then Return False
        End If
        Return MyBase.DependanceUpdateBeforeDeleting()
    End Function
    ''' <summary>
    ''' The base checks run first. The branches then stop at the first failure, so a single warning
    ''' is shown per attempt, in the order year, organisme, comptabilité, creation date, closing
    ''' date, elements.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
        If e Is Nothing Then Throw New ArgumentNullException("e")
        MyBase.OnValidating(e)
        If _AnneeCompta Is Nothing Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'année comptable de ce bordereau ATM est obligatoire !")
            e.Validated = False
        ElseIf Organisme Is Nothing Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'organisme émetteur de ce bordereau ATM est obligatoire !")
            e.Validated = False
        ElseIf Organisme IsNot Nothing AndAlso Not Organisme.HasComptabilite Then
            UserMessage.MessageWarning(WarnTitleSaisieNonValide, "L'organisme rattaché à ce bordereau ATM n'est pas valide car il n'a pas de comptabilité définie !")
            e.Validated = False
        ElseIf _DtCreation = Date.MinValue Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La date de création de ce bordereau ATM est obligatoire !")
            e.Validated = False
        ElseIf _DtClotureCompte = Date.MinValue Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La date de clôture des comptes en vue de constituer ce bordereau ATM est obligatoire !")
            e.Validated = False
        ElseIf NombreElements = 0 And HasValidation Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Ce bordereau ATM, s'il est validé, doit comporter au moins un bordereau ou une facture !")
            e.Validated = False
        End If
    End Sub

    ''' <summary>
    ''' Deletion is refused when the usage query finds references or when a validation date is set;
    ''' the usage query runs first. Otherwise every bordereau and facture is detached, and the bilan
    ''' is deleted only if it is already stored, since a bilan still in the Added state has no row.
    ''' The header deletion is then left to the base Delete.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        If EstUtilise Then
            UserMessage.MessageCritical(WarnTitleSuppressionImpossible, _
                                        "Le bordereau '{0}' ne peut être supprimé car il est rattaché à des pièces (factures/bordereaux) !", _
                                        LibelleNumeroBordereauAtmComplet)
            Return False
        ElseIf _DtValidation <> Date.MinValue Then
            UserMessage.MessageCritical(WarnTitleSuppressionImpossible, "Ce bordereau ATM ne peut être supprimé car il est validé !")
            Return False
        End If
        '  Ôter les relations factures non effacées physiquement
        '  car non validées au final... et qui risquent de constituer
        '  des rattachements débloqués par mégarde et provoquant une exception
        '  SQL lors du delete.
        For Each bo As BilanCvoBordereau In Bordereaux
            bo.OterReversementAtm()
        Next
        For Each fa As BilanCvoFacture In Factures
            fa.OterReversementAtm()
        Next
        '  Supprimer le bilan bordereau ATM
        If BilanCvo IsNot Nothing AndAlso BilanCvo.DataState <> DataState.Added Then
            If Not BilanCvo.Delete() Then Return False
        End If
        Return MyBase.Delete()
    End Function

    ''' <summary>
    ''' The identity is the primary key written as an invariant number string.
    ''' </summary>
    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            Return IdBordereauAtm.ToNumberInvariantString()
        End Get
    End Property
    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Bordereau de reversement ATM"
        End Get
    End Property

    ''' <summary>
    ''' Every Libelle display property below follows one pattern. It reads a MontantCvo through its
    ''' IEntityCvo property and formats one figure: HT, Tva and Ttc as currency with two decimals,
    ''' NombrePieces with ToNumberFixedString, TotalUbe as a number with two decimals. The result is
    ''' an empty string when the amount is Nothing.
    ''' </summary>
    Public ReadOnly Property LibelleCvoBovinHT() As String
        Get
            If CvoBovin IsNot Nothing Then Return CvoBovin.HT.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoBovinTva() As String
        Get
            If CvoBovin IsNot Nothing Then Return CvoBovin.Tva.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoBovinTtc() As String
        Get
            If CvoBovin IsNot Nothing Then Return CvoBovin.Ttc.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' The piece count uses the fixed format without a decimals argument.
    ''' </summary>
    Public ReadOnly Property LibelleCvoBovinNombrePieces() As String
        Get
            If CvoBovin IsNot Nothing Then Return CvoBovin.NombrePieces.ToNumberFixedString()
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoBovinUbe() As String
        Get
            If CvoBovin IsNot Nothing Then Return CvoBovin.TotalUbe.ToNumberString(2)
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' The bovine forfait amounts come from BilanCvo.CvoForfaitBovin, kept apart from the plain
    ''' bovine amount above.
    ''' </summary>
    Public ReadOnly Property LibelleCvoForfaitBovinHT() As String
        Get
            If CvoForfaitBovin IsNot Nothing Then Return CvoForfaitBovin.HT.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoForfaitBovinTva() As String
        Get
            If CvoForfaitBovin IsNot Nothing Then Return CvoForfaitBovin.Tva.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoForfaitBovinTtc() As String
        Get
            If CvoForfaitBovin IsNot Nothing Then Return CvoForfaitBovin.Ttc.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoForfaitBovinNombrePieces() As String
        Get
            If CvoForfaitBovin IsNot Nothing Then Return CvoForfaitBovin.NombrePieces.ToNumberFixedString()
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoForfaitBovinUbe() As String
        Get
            If CvoForfaitBovin IsNot Nothing Then Return CvoForfaitBovin.TotalUbe.ToNumberString(2)
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Ovine figures; the caprine and combined ovine-caprine groups below are read from their own
    ''' separate bilan members.
    ''' </summary>
    Public ReadOnly Property LibelleCvoOvinHT() As String
        Get
            If CvoOvin IsNot Nothing Then Return CvoOvin.HT.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoOvinTva() As String
        Get
            If CvoOvin IsNot Nothing Then Return CvoOvin.Tva.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoOvinTtc() As String
        Get
            If CvoOvin IsNot Nothing Then Return CvoOvin.Ttc.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoOvinNombrePieces() As String
        Get
            If CvoOvin IsNot Nothing Then Return CvoOvin.NombrePieces.ToNumberFixedString()
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoOvinUbe() As String
        Get
            If CvoOvin IsNot Nothing Then Return CvoOvin.TotalUbe.ToNumberString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoCaprinHT() As String
        Get
            If CvoCaprin IsNot Nothing Then Return CvoCaprin.HT.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoCaprinTva() As String
        Get
            If CvoCaprin IsNot Nothing Then Return CvoCaprin.Tva.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoCaprinTtc() As String
        Get
            If CvoCaprin IsNot Nothing Then Return CvoCaprin.Ttc.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoCaprinNombrePieces() As String
        Get
            If CvoCaprin IsNot Nothing Then Return CvoCaprin.NombrePieces.ToNumberFixedString()
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoCaprinUbe() As String
        Get
            If CvoCaprin IsNot Nothing Then Return CvoCaprin.TotalUbe.ToNumberString(2)
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Figures for the forfait OC member of the bilan.
    ''' </summary>
    Public ReadOnly Property LibelleCvoForfaitOCHT() As String
        Get
            If CvoForfaitOC IsNot Nothing Then Return CvoForfaitOC.HT.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoForfaitOCTva() As String
        Get
            If CvoForfaitOC IsNot Nothing Then Return CvoForfaitOC.Tva.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoForfaitOCTtc() As String
        Get
            If CvoForfaitOC IsNot Nothing Then Return CvoForfaitOC.Ttc.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoForfaitOCNombrePieces() As String
        Get
            If CvoForfaitOC IsNot Nothing Then Return CvoForfaitOC.NombrePieces.ToNumberFixedString()
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoForfaitOCUbe() As String
        Get
            If CvoForfaitOC IsNot Nothing Then Return CvoForfaitOC.TotalUbe.ToNumberString(2)
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Combined ovine-caprine figures, taken from BilanCvo.CvoOvinCaprin rather than added up from
    ''' the ovine and caprine groups.
    ''' </summary>
    Public ReadOnly Property LibelleCvoOvinCaprinHT() As String
        Get
            If CvoOvinCaprin IsNot Nothing Then Return CvoOvinCaprin.HT.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoOvinCaprinTva() As String
        Get
            If CvoOvinCaprin IsNot Nothing Then Return CvoOvinCaprin.Tva.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoOvinCaprinTtc() As String
        Get
            If CvoOvinCaprin IsNot Nothing Then Return CvoOvinCaprin.Ttc.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoOvinCaprinNombrePieces() As String
        Get
            If CvoOvinCaprin IsNot Nothing Then Return CvoOvinCaprin.NombrePieces.ToNumberFixedString()
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoOvinCaprinUbe() As String
        Get
            If CvoOvinCaprin IsNot Nothing Then Return CvoOvinCaprin.TotalUbe.ToNumberString(2)
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Equine figures, same formatting rules.
    ''' </summary>
    Public ReadOnly Property LibelleCvoEquinHT() As String
        Get
            If CvoEquin IsNot Nothing Then Return CvoEquin.HT.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoEquinTva() As String
        Get
            If CvoEquin IsNot Nothing Then Return CvoEquin.Tva.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoEquinTtc() As String
        Get
            If CvoEquin IsNot Nothing Then Return CvoEquin.Ttc.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoEquinNombrePieces() As String
        Get
            If CvoEquin IsNot Nothing Then Return CvoEquin.NombrePieces.ToNumberFixedString()
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoEquinUbe() As String
        Get
            If CvoEquin IsNot Nothing Then Return CvoEquin.TotalUbe.ToNumberString(2)
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Poultry figures, same formatting rules.
    ''' </summary>
    Public ReadOnly Property LibelleCvoVolailleHT() As String
        Get
            If CvoVolaille IsNot Nothing Then Return CvoVolaille.HT.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoVolailleTva() As String
        Get
            If CvoVolaille IsNot Nothing Then Return CvoVolaille.Tva.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoVolailleTtc() As String
        Get
            If CvoVolaille IsNot Nothing Then Return CvoVolaille.Ttc.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoVolailleNombrePieces() As String
        Get
            If CvoVolaille IsNot Nothing Then Return CvoVolaille.NombrePieces.ToNumberFixedString()
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoVolailleUbe() As String
        Get
            If CvoVolaille IsNot Nothing Then Return CvoVolaille.TotalUbe.ToNumberString(2)
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' The totals come as they are from BilanCvo.CvoTotal; nothing is summed in this class.
    ''' </summary>
    Public ReadOnly Property LibelleCvoTotalHT() As String
        Get
            If CvoTotal IsNot Nothing Then Return CvoTotal.HT.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoTotalTva() As String
        Get
            If CvoTotal IsNot Nothing Then Return CvoTotal.Tva.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoTotalTtc() As String
        Get
            If CvoTotal IsNot Nothing Then Return CvoTotal.Ttc.ToCurrencyString(2)
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoTotalNombrePieces() As String
        Get
            If CvoTotal IsNot Nothing Then Return CvoTotal.NombrePieces.ToNumberFixedString()
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property LibelleCvoTotalUbe() As String
        Get
            If CvoTotal IsNot Nothing Then Return CvoTotal.TotalUbe.ToNumberString(2)
            Return String.Empty
        End Get
    End Property

#End Region

#End Region

#Region " Propriétés " ' ====================================================================================================================

    ''' <summary>
    ''' The key is set by SetObjectDatabasePrimaryKeyValue, both in FillEntityFromDataRow and after
    ''' a successful insert.
    ''' </summary>
    Public ReadOnly Property IdBordereauAtm() As Integer
        Get
            Return CInt(DatabasePrimaryKeyValue)
        End Get
    End Property

    ''' <summary>
    ''' Organisme auquel la pièce est rattachée
    ''' </summary>
    Public Shadows Property Organisme() As InterServices.Objets.Organisme
        Get
            ' Shadowing only redeclares the member; reads go straight to the base.
            Return MyBase.Organisme
        End Get
        Set(ByVal value As InterServices.Objets.Organisme)
            MyBase.Organisme = value
        End Set
    End Property
    ''' <summary>
    ''' Code de l'organisme auquel appartient la pièce
    ''' </summary>
    Public Shadows Property CodeOrganisme() As String
        Get
            ' Both accessors go straight to the base; FillEntityFromDataRow sets the code from the
            ' CdOrganisme column.
            Return MyBase.CodeOrganisme
        End Get
        Set(ByVal value As String)
            MyBase.CodeOrganisme = value
        End Set
    End Property

    ''' <summary>
    ''' Année comptable du bordereau ATM : rPk partiel
    ''' </summary>
    Public Property AnneeComptable() As Annee
        Get
            Return _AnneeCompta
        End Get
        Set(ByVal value As Annee)
            ' Change notifications are raised only when the value actually differs.
            If Not Equals(_AnneeCompta, value) Then
                OnPropertyChanging("AnneeComptable")
                _AnneeCompta = value
                OnPropertyChanged("AnneeComptable")
            End If
        End Set
    End Property
    Private _AnneeCompta As Annee
    ''' <summary>
    ''' Numéro d'ordre du bordereau ATM : rPk partiel
    ''' </summary>
    ''' <remarks>Propriété permettant de modifier un numéro d'ordre qui n'a jamais été affecté auparavant</remarks>
    Public Property NumeroOrdre() As Byte
        Get
            Return _NumOrdre
        End Get
        Set(ByVal value As Byte)
            ' Besides the number itself, the two labels derived from it are announced as changing.
            If Not Equals(_NumOrdre, value) Then
                OnPropertyChanging("NumeroOrdre", "LibelleNumeroOrdre", "LibelleNumeroBordereauAtmComplet")
                _NumOrdre = value
                OnPropertyChanged("NumeroOrdre", "LibelleNumeroOrdre", "LibelleNumeroBordereauAtmComplet")
            End If
        End Set
    End Property
    Private _NumOrdre As Byte
    Public ReadOnly Property LibelleNumeroOrdre() As String
        Get
            ' Zero means no order number has been assigned yet, and the label shows "N/A".
            If _NumOrdre <> 0 Then
                Return _NumOrdre.ToNumberFixedString(3)
            Else
                Return "N/A"
            End If
        End Get
    End Property
    Public ReadOnly Property LibelleNumeroBordereauAtmComplet() As String
        Get
            ' All four parts must be present: an organisme, its comptabilité, a year and a
            ' non-zero order number. For example, an order label "012", comptabilité code "ABC"
            ' and year notation "15" produce "ATM012-ABC15".
            If Organisme IsNot Nothing AndAlso Organisme.HasComptabilite AndAlso _AnneeCompta IsNot Nothing AndAlso _NumOrdre <> 0 Then
                Return "ATM{0}-{1}{2}".ToFormatInvariant(LibelleNumeroOrdre, Organisme.CodeComptabilite, _AnneeCompta.Notation2Chiffres)
            Else
                Return "N/A"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Date de création du bordereau ATM
    ''' </summary>
    Public ReadOnly Property DateCreation() As Date
        Get
            Return _DtCreation
        End Get
    End Property
    Private _DtCreation As Date
    ''' <summary>
    ''' Date de validation du bordereau ATM
    ''' </summary>
    Public ReadOnly Property DateValidation() As Date
        Get
            Return _DtValidation
        End Get
    End Property
    Private _DtValidation As Date
    Public ReadOnly Property HasValidation() As Boolean
        Get
            ' Date.MinValue is the single not-validated marker. The fill, Delete,
            ' ValiderBordereauAtm and OterValidationBordereauAtm all test against it.
            Return _DtValidation <> Date.MinValue
        End Get
    End Property
    ''' <summary>
    ''' Description : permet de laisser une note libre d'information du bordereau ATM
    ''' </summary>
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            ' An empty string stands for a missing description, matching what
            ' FillEntityFromDataRow does with a null column.
            If Not Equals(_Description, value) Then
                OnPropertyChanging("Description")
                _Description = value
                OnPropertyChanged("Description")
            End If
        End Set
    End Property
    Private _Description As String
    ''' <summary>
    ''' Date de clôture des comptes
    ''' </summary>
    ''' <remarks>Champ facilitant la création rapide de bordereaux par aide à la sélection (bordereaux X à Y)</remarks>
    Public Property DateClotureCompte() As Date
        Get
            Return _DtClotureCompte
        End Get
        Set(ByVal value As Date)
            ' OnValidating rejects a closing date left at Date.MinValue.
            If Not Equals(_DtClotureCompte, value) Then
                OnPropertyChanging("DateClotureCompte")
                _DtClotureCompte = value
                OnPropertyChanged("DateClotureCompte")
            End If
        End Set
    End Property
    Private _DtClotureCompte As Date


    ''' <summary>
    ''' Each relation pairs a loaded flag with its cached object. The getters load only while the
    ''' flag is False, and CalculerTotaux and TraiterConstitution clear the flags to force a fresh
    ''' read.
    ''' </summary>
    Private _Loaded_Bordereaux As Boolean
    Private _Bordereaux As BilanCvoBordereauCollection
    ''' <summary>
    ''' Collection lazyload (mais BindingList pour assurer le dirty-checking de la collection gérée en lazyload) des bordereaux CVO rattachés à ce bordereau ATM
    ''' </summary>
    Public ReadOnly Property Bordereaux() As BilanCvoBordereauCollection
        Get
            ' Cheap once loaded, since the loader returns at once while the flag is set.
            LoadRelatedBordereaux()
            Return _Bordereaux
        End Get
    End Property
    Public ReadOnly Property NombreBordereaux() As Integer
        Get
            ' Reading the count loads the collection if needed.
            Return Bordereaux.Count
        End Get
    End Property
    Private _Loaded_Factures As Boolean
    Private _Factures As BilanCvoFactureCollection
    ''' <summary>
    ''' Collection lazyload (mais BindingList pour assurer le dirty-checking de la collection gérée en lazyload) des factures CVO rattachées à ce bordereau ATM
    ''' </summary>
    Public ReadOnly Property Factures() As BilanCvoFactureCollection
        Get
            LoadRelatedFactures()
            Return _Factures
        End Get
    End Property
    Public ReadOnly Property NombreFactures() As Integer
        Get
            Return Factures.Count
        End Get
    End Property
    ''' <summary>
    ''' Nombre d'éléments rattachés à ce bordereau ATM (bordereaux et factures confondus)
    ''' </summary>
    Public ReadOnly Property NombreElements() As Integer
        Get
            ' Both collections are loaded to compute the sum.
            Return NombreFactures + NombreBordereaux
        End Get
    End Property
    Public ReadOnly Property EstUtilise() As Boolean
        Get
            ' Runs a database query on every read; the result is not cached.
            Return IsUsed(Me)
        End Get
    End Property
    Private _Loaded_BilanCvo As Boolean
    Private _BilanCvo As BilanCvoBordereauAtm
    ''' <summary>
    ''' Bilan relatif à ce bordereau ATM : information Cvo rattachée à un bordereau ATM
    ''' </summary>
    Public ReadOnly Property BilanCvo() As BilanCvoBordereauAtm
        Get
            ' Loads the bilan without refreshing it. A refresh only happens through
            ' CalculerTotaux.
            LoadRelatedBilanCvo(False)
            Return _BilanCvo
        End Get
    End Property
    Private _Loaded_Details As Boolean
    Private _Details As BordereauAtmDetailCollection
    ''' <summary>
    ''' Détail des totaux des bordereaux ATM par année d'imputation Cvo
    ''' </summary>
    Public ReadOnly Property Details() As BordereauAtmDetailCollection
        Get
            ' The per-year details are loaded lazily like the other relations.
            LoadRelatedDetails()
            Return _Details
        End Get
    End Property
#End Region

#Region " Méthodes Publiques " ' ============================================================================================================
    ''' <summary>
    ''' Saves each changed element inside one transaction, and the first failure jumps to the
    ''' rollback. After the element saves, totals are recomputed inside the same transaction, so
    ''' values changed by database triggers are read back before the header is saved and committed.
    ''' On any failure the transaction is rolled back and the collections and totals are reloaded,
    ''' so memory again matches the rolled-back database. Returns True only after a commit.
    ''' </summary>
    Public Function TraiterConstitution(ByVal dirtyElements As IEnumerable(Of BaseBilanCvoElementAtm)) As Boolean
        If dirtyElements Is Nothing Then Throw New ArgumentNullException("dirtyElements")
        '  Valider les modifications
        BeginTransaction()
        ' Each element is taken through IEntitySaveSupport so it can be saved on its own.
        For Each ent As IEntitySaveSupport In dirtyElements
            If Not ent.SaveToDatabase Then GoTo Echec_Validation
        Next
        '  Mettre à jour le bilan
        CalculerTotaux()
        '  Mettre à jour l'en-tête du bordereau ATM et fermer
        If SaveToDatabase() Then
            CommitTransaction()
            Return True
        End If
' Reached through the GoTo when an element save fails, or by falling through when the header save
' fails.
Echec_Validation:
        RollbackTransaction()
        _Loaded_Bordereaux = False  '  forcer le recalcul
        _Loaded_Factures = False  '  forcer le recalcul
        CalculerTotaux()
        Return False
    End Function

    ''' <summary>
    ''' Clears each loaded flag and reloads in order: bordereaux, factures, then the bilan with
    ''' refresh, then the details. With refresh set, a stored bilan is passed through
    ''' IntegrerModificationBordereau instead of only being read back. MajDetail then reads the
    ''' reloaded collections to add, refresh or drop detail rows.
    ''' </summary>
    Public Sub CalculerTotaux()
        ' Forcer le recalcul des totaux
        '  : provoque le rafraichissement dès lors que les traitements sont
        '    des triggers
        _Loaded_Bordereaux = False
        LoadRelatedBordereaux()
        _Loaded_Factures = False
        LoadRelatedFactures()
        '  Recalcul forcé du bilan masteur même si celui-ci existe déjà
        _Loaded_BilanCvo = False
        LoadRelatedBilanCvo(True)
        MajDetail()
    End Sub
#End Region

#Region " Méthodes Privées " ' ==============================================================================================================

    ''' <summary>
    ''' The handler is removed from the old collection before it is replaced. This stops the old
    ''' collection from raising changes on this entity and avoids a double subscription. An empty
    ''' collection stands in when Load returns Nothing. The bilan flag is cleared so the next
    ''' BilanCvo read reflects the new set.
    ''' </summary>
    Private Sub LoadRelatedBordereaux()
        If Not _Loaded_Bordereaux Then
            If _Bordereaux IsNot Nothing Then
                RemoveHandler _Bordereaux.ListChanged, AddressOf HandleSubCollectionsListChanged
            End If
            _Bordereaux = BilanCvoBordereauCollection.Load(Me)
            If _Bordereaux Is Nothing Then
                _Bordereaux = BilanCvoBordereauCollection.NewInstance()
            End If
            AddHandler _Bordereaux.ListChanged, AddressOf HandleSubCollectionsListChanged
            _Loaded_Bordereaux = True
            _Loaded_BilanCvo = False
        End If
    End Sub
    ''' <summary>
    ''' Same replacement and subscription pattern as for the bordereaux, and it also clears the
    ''' bilan flag.
    ''' </summary>
    Private Sub LoadRelatedFactures()
        If Not _Loaded_Factures Then
            If _Factures IsNot Nothing Then
                RemoveHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged
            End If
            _Factures = BilanCvoFactureCollection.Load(Me)
            AddHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged
            _Loaded_Factures = True
            _Loaded_BilanCvo = False
        End If
    End Sub
    Private Sub LoadRelatedBilanCvo(ByVal bRefreshBilan As Boolean)
        If Not _Loaded_BilanCvo Then
            ' These are every property whose value comes from the bilan; all of them are announced
            ' together around the swap.
            Dim lstProp = New String() {"BilanCvo", "HasCvo", "CvoTotal", "CvoBovin", "CvoForfaitBovin", "CvoOvin", "CvoCaprin", "CvoForfaitOC", "CvoOvinCaprin", "CvoEquin", "CvoVolaille"}
            OnPropertyChanging(lstProp)
            ' A stored bilan is loaded by id. Without one a new bilan is built, and with refresh
            ' an existing one integrates the slip's current state.
            _BilanCvo = BilanCvoBordereauAtm.Load(IdBordereauAtm)
            If _BilanCvo Is Nothing Then
                _BilanCvo = New BilanCvoBordereauAtm(Me)
            ElseIf bRefreshBilan Then
                _BilanCvo.IntegrerModificationBordereau(Me)
            End If
            ' The flag is set before the calls below, so any read of BilanCvo made during them
            ' returns this instance rather than starting another load.
            _Loaded_BilanCvo = True
            ' A bilan that ends up with no CVO has Delete called on it.
            If Not _BilanCvo.HasCvo Then _
                _BilanCvo.Delete()
            ' The plain changed notification is raised only when the bilan is dirty; otherwise
            ' OnPropertyChangedWithKeepDatastate is raised for the same list.
            If _BilanCvo.IsDirty Then
                OnPropertyChanged(lstProp)
            Else
                OnPropertyChangedWithKeepDatastate(lstProp)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same pattern again, but the bilan flag is left alone because details do not feed the bilan
    ''' here.
    ''' </summary>
    Private Sub LoadRelatedDetails()
        If Not _Loaded_Details Then
            If _Details IsNot Nothing Then
                RemoveHandler _Details.ListChanged, AddressOf HandleSubCollectionsListChanged
            End If
            _Details = BordereauAtmDetailCollection.Load(Me)
            If _Details Is Nothing Then
                _Details = BordereauAtmDetailCollection.NewInstance()
            End If
            AddHandler _Details.ListChanged, AddressOf HandleSubCollectionsListChanged
            _Loaded_Details = True
        End If
    End Sub

    Private Sub SetDateValidation(ByVal value As Date)
        ' The comparison uses the date part of the new value, while the stored value is the one
        ' passed in.
        If Not Equals(_DtValidation, value.Date) Then
            OnPropertyChanging("DateValidation", "HasValidation")
            _DtValidation = value
            OnPropertyChanged("DateValidation", "HasValidation")
        End If
    End Sub

    ''' <summary>
    ''' Refused when already validated. Otherwise today's date at midnight becomes the validation
    ''' date, followed by recalculation, save and reload.
    ''' </summary>
    Public Sub ValiderBordereauAtm()
        If _DtValidation <> Date.MinValue Then
            UserMessage.MessageCritical("Action interdite", "Il n'est pas possible d'enregistrer la validation du bordereau ATM car celui-ci est déjà validé !")
            Exit Sub
        End If
        MajValidationBordereauAtm(Date.Now.Date)
    End Sub
    Public Sub OterValidationBordereauAtm()
        ' Refused when not validated. Otherwise the date goes back to the Date.MinValue marker.
        If _DtValidation = Date.MinValue Then
            UserMessage.MessageCritical("Action interdite", "Il n'est pas possible d'ôter la validation du bordereau ATM car celui-ci n'est pas validé !")
            Exit Sub
        End If
        MajValidationBordereauAtm(Date.MinValue)
    End Sub
    ''' <summary>
    ''' Order matters here. The date changes in memory, totals are rebuilt so the bilan and details
    ''' match, the slip is saved, and then it is reloaded from the database. The reload also clears
    ''' every loaded flag through FillEntityFromDataRow.
    ''' </summary>
    Private Sub MajValidationBordereauAtm(ByVal dtValidation As Date)
        '  Changer la valeur en mémoire
        SetDateValidation(dtValidation)
        '  Recalculer les totaux
        CalculerTotaux()
        '  Enregistremnt
        SaveToDatabase()
        '  Relecture de la base afin d'assurer la cohérence en mémoire
        Reload()
    End Sub

    ''' <summary>
    ''' Walks each year from 2009 up to the accounting year; AnneeComptable must be set, or reading
    ''' AnneeNumber on Nothing throws. A year with elements but no detail gets a new detail. A year
    ''' with both has its detail refreshed, and a detail whose year has no element is deleted and
    ''' removed. Example: with accounting year 2012, factures in campaign 2011 and no 2011 detail
    ''' add one, while a 2010 detail with nothing in 2010 is dropped.
    ''' </summary>
    Private Sub MajDetail()
        For Each an As Annee In Annee.GetAnnees(2009, AnneeComptable.AnneeNumber)
            '  Vérifier s'il existe un détail par an
            Dim index As Integer = -1
            For Each lstDetail As BordereauAtmDetail In Details
                If lstDetail.Annee = an Then
                    ' The position is found through the detail's ObjectId GUID rather than by
                    ' counting in the loop.
                    index = Details.FindObjectIndexByGuid(lstDetail.ObjectId)
                    Exit For
                End If
            Next
            Dim avecCvo As Boolean = HasCvoPourAnnee(an)
            If index = -1 Then
                If avecCvo Then
                    Details.Add(New BordereauAtmDetail(Me, an))
                End If
            Else
                If avecCvo Then
                    Details(index).RefreshBilanCvo()    '  re-chargement à l'aide de l'interface première IEntityCvo 
                Else
                    Details(index).Delete()
                    Details.RemoveAt(index)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Adds up, through TotalCvo.AddCvo, the CVO of every bordereau and facture whose Campagne
    ''' equals the given year. Returns Nothing instead of an empty total when the sum carries no
    ''' CVO.
    ''' </summary>
    Friend Function TotalCvoPourAnnee(ByVal an As Annee) As ITotauxCvo
        Dim calc As IEntityCvo
        '  Extractions
        Dim bordereauxAnnee = From bo In Bordereaux Where bo.Campagne = an Select bo
        Dim facturesAnnee = From fa In Factures Where fa.Campagne = an Select fa
        '  Totaux
        Dim totVerse As New TotalCvo()
        ' The queries are deferred, so Any and the loop each run the filter over the loaded
        ' collection.
        If bordereauxAnnee.Any Then
            For Each calc In bordereauxAnnee
                totVerse.AddCvo(calc, True)
            Next
        End If
        If facturesAnnee.Any Then
            For Each calcs In facturesAnnee
                totVerse.AddCvo(calcs, True)
            Next
        End If
        If Not totVerse.HasCvo Then
            Return Nothing
        Else
            Return totVerse
        End If
    End Function

    ''' <summary>
    ''' Counts elements, not amounts. A year whose elements carry no CVO still returns True here,
    ''' while TotalCvoPourAnnee returns Nothing for it.
    ''' </summary>
    Private Function HasCvoPourAnnee(ByVal an As Annee) As Boolean
        Dim bordereauxAnnee = From bo In Bordereaux Where bo.Campagne = an Select bo
        Dim facturesAnnee = From fa In Factures Where fa.Campagne = an Select fa
        Return (bordereauxAnnee.Count + facturesAnnee.Count) > 0
    End Function

    ''' <summary>
    ''' Identifies the sending collection by reference against the current fields. Bordereaux and
    ''' Factures changes raise OnPropertyChangedWithKeepDatastate while
    ''' GetElementIsProcessingMajSync reports true, and OnPropertyChanged otherwise. Changes to the
    ''' details are announced only when that flag is false.
    ''' </summary>
    Private Sub HandleSubCollectionsListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        Dim elementIsProcessingMajSync As Boolean = GetElementIsProcessingMajSync(e)
        If sender Is _Bordereaux Then
            If elementIsProcessingMajSync Then
                OnPropertyChangedWithKeepDatastate("Bordereaux", "NombreBordereaux")
            Else
                OnPropertyChanged("Bordereaux", "NombreBordereaux")
            End If
        End If
        If sender Is _Factures Then
            If elementIsProcessingMajSync Then
                OnPropertyChangedWithKeepDatastate("Factures", "NombreFactures")
            Else
                OnPropertyChanged("Factures", "NombreFactures")
            End If
        End If
        If sender Is _Details AndAlso Not elementIsProcessingMajSync Then
            OnPropertyChanged("Details")
        End If
    End Sub
#End Region

#Region " DataAccessLayer " ' ==============================================================================================================

    ''' <summary>
    ''' Reads one slip row by id; both Load and ReloadDataRow come through here.
    ''' </summary>
    Private Shared Function ReadData(ByVal idBordereauAtm As Integer) As DataRow
        Return InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_BORDEREAU_ATM", _
                                                                New SqlParameter("@IDBordereauATM", idBordereauAtm))
    End Function

#End Region

End Class
End Namespace
