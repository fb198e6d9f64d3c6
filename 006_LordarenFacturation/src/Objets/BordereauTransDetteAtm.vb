' Business entity for a bordereau that transfers CVO debts: it groups BilanCvoCotisation records,
' keeps its own CVO summary (a BilanCvoBordereauTransDetteAtm), and links to invoices and envois.
' Scalar fields come from one row read by a stored procedure and are written back through another
' procedure. The related collections and the summary load lazily on first access, and they reload
' whenever their _Loaded_ flag is cleared. After an insert, the base-class save hooks give the new
' key to the cotisations, the summary and the envois; updates and deletes first save whichever
' dependents are dirty. MajElement, validation and deletion all recompute the summary through
' CalculerTotaux before saving.
Imports Lordaren.Core.Objets
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.Attributes
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.InterServices.Objets
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Extensions

Namespace Objets

    ''' <summary>
    ''' Objet métier permettant de représenter un bordereau de trasnfert de dettes ATM.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class BordereauTransDetteAtm
        Inherits BaseLordarenUpdatableDataEntity
        Implements ICopyable(Of BordereauTransDetteAtm)
        Implements IEntityCvo

#Region " Champs locaux "

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' Créé une nouvelle instance de la classe <see cref="BordereauTransDetteAtm"/>
        ''' </summary>
        Public Sub New()
            ' The four authorization rules are passed to the base class in the same order as in
            ' the DataRow constructor, so new and loaded instances get the same rules. Only this
            ' constructor sets the creation date, to the current date and time. A row read from
            ' the database replaces it in FillEntityFromDataRow.
            MyBase.New(RegleAutorisationEntite.AutoriseeSousCondition, RegleAutorisationEntite.Autorisee, RegleAutorisationEntite.Autorisee, RegleAutorisationEntite.Autorisee)
            _DtCreation = Date.Now
        End Sub

        ''' <summary>
        ''' Créé une nouvelle instance de la classe <see cref="BordereauTransDetteAtm"/>
        ''' </summary>
        ''' <param name="dRow">La ligne générée par de données par la base de données qui contient les informations sur l'objet métier.</param>
        ''' <param name="rowPosition">La position de la ligne correspondant à ce nouvel objet.</param>
        ''' <remarks>Ce constructeur est appelé par la méthode <see cref="Load"/> de cet objet ainsi que par les méthodes
        ''' de chargement des collections d'objet <see cref="BordereauTransDetteAtmCollection"/></remarks>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Only Load in this class calls this constructor. The row and its position go to the
            ' base constructor, and the column mapping for this class is in FillEntityFromDataRow.
            ' That method also resets every lazy-load flag, so related data is fetched on first
            ' use.
            MyBase.New(RegleAutorisationEntite.AutoriseeSousCondition, RegleAutorisationEntite.Autorisee, RegleAutorisationEntite.Autorisee, RegleAutorisationEntite.Autorisee, dRow, rowPosition)
        End Sub

#End Region

#Region " XmlSerialization "

        ''' <summary>
        ''' Créé une nouvelle instance de la classe <see cref="BordereauTransDetteAtm "/> liée à une instance de <see cref="SerializationInfo"/>.
        ''' </summary>
        ''' <param name="info">L'instance de <see cref="SerializationInfo"/> porteuse des informations de sérialisation</param>
        ''' <remarks>Ce constructeur est utilisé implicitement par l'infrastructure de sérialisation lors de la désérialisation de l'objet.</remarks>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Deserialization is left entirely to the base class. The fields owned by this class
            ' are restored in InternalDeserializeOwnedData, not here.
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' implémente l'interface sérializable
        ''' </summary>
        <SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Like the deserialization constructor, this only delegates. The base call is kept so
            ' that the base fields are written, and the fields of this class go through
            ' InternalSerializeOwnedData.
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Méthodes et fonctions propres à la sérialisation binaire "

        ''' <summary>
        ''' détermine si la sérialisation binaire doit être personalisée ou standard
        ''' </summary>
        Protected ReadOnly Property UseCustomBinarySerialization() As Boolean
            Get
                ' Returns a constant False, so this class reports standard binary serialization.
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Writes the fields owned by this class after the base fields. The reader has no field
        ''' names, so the order and the writer method for each field must match
        ''' InternalDeserializeOwnedData exactly. For example, _NumOrdre is written with Write and
        ''' read back with ReadByte, and each _Loaded_ flag comes just before its collection.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            ' Both years go through WriteObject and are read back with a DirectCast to Annee. The
            ' dates and the description use the optimized writers, and the reader reads them with
            ' the matching optimized readers.
            writer.WriteObject(_AnneeCompta)
            writer.WriteOptimized(_DtCreation)
            writer.WriteOptimized(_DtValidation)
            writer.WriteOptimized(_Description)
            writer.Write(_NumOrdre)
            writer.WriteObject(_Campagne)

            ' Each lazy collection is stored together with its loaded flag. A deserialized copy
            ' then knows whether the collection it carries was really fetched, or whether its
            ' getter must load it again on first access.
            writer.Write(_Loaded_Cotisations)
            writer.WriteObject(_Cotisations)

            writer.Write(_Loaded_Factures)
            writer.WriteObject(_Factures)

            writer.Write(_Loaded_Envois)
            writer.WriteObject(_Envois)

            writer.Write(_Loaded_BilanCvo)
            writer.WriteObject(_BilanCvo)
        End Sub

        ''' <summary>
        ''' Reads the fields back in exactly the order InternalSerializeOwnedData wrote them. A new
        ''' field must be added at the same position in both methods; otherwise every later field is
        ''' read from the wrong bytes and the casts fail or give wrong values.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                _AnneeCompta = DirectCast(.ReadObject(), Annee)
                _DtCreation = .ReadOptimizedDateTime()
                _DtValidation = .ReadOptimizedDateTime()
                _Description = .ReadOptimizedString()
                _NumOrdre = .ReadByte()
                _Campagne = DirectCast(.ReadObject(), Annee)

                ' Restoring the loaded flags together with the objects lets the lazy getters skip
                ' the database when the serialized instance already held the data. A False flag
                ' makes the getter reload, whatever object was deserialized.
                _Loaded_Cotisations = .ReadBoolean()
                _Cotisations = DirectCast(.ReadObject(), BilanCvoCotisationCollection)

                _Loaded_Factures = .ReadBoolean()
                _Factures = DirectCast(.ReadObject(), FactureCollection)

                _Loaded_Envois = .ReadBoolean()
                _Envois = DirectCast(.ReadObject(), BordereauTransDetteAtmEnvoiCollection)

                _Loaded_BilanCvo = .ReadBoolean()
                _BilanCvo = DirectCast(.ReadObject(), BilanCvoBordereauTransDetteAtm)
            End With
        End Sub
#End Region

#Region " Copie de l'objet métier "

        ''' <summary>
        ''' retourne une copie à l'identique de cette << BordereauTransDetteAtm >>
        ''' </summary>
        Public Shadows Function Copy() As BordereauTransDetteAtm Implements ICopyable(Of BordereauTransDetteAtm).Copy
            ' The base CopyCore produces the copy and this method only casts it. Shadows hides the
            ' base Copy, so callers get the typed result, which is also the ICopyable
            ' implementation.
            Return DirectCast(MyBase.CopyCore(), BordereauTransDetteAtm)
        End Function

#End Region

#Region " Membres de l'interface IEntityCvo "

        Public ReadOnly Property TypePiece As TypeBilanCvo Implements IEntityCvo.TypePiece
            Get
                ' A constant type tag that lets IEntityCvo consumers tell this kind of piece apart
                ' from other entities that carry CVO amounts.
                Return TypeBilanCvo.BordereauTransfertDetteAtm
            End Get
        End Property

        Public ReadOnly Property LibelleTypePiece As String Implements IEntityCvo.LibelleTypePiece
            Get
                Return "Bordereau de transfert de dette A.T.M"
            End Get
        End Property

        Public ReadOnly Property DatePiece As Date Implements IEntityCvo.DatePiece
            Get
                ' The piece date is the creation date, not the validation date, so a bordereau
                ' that is not yet validated still has a usable date.
                Return DateCreation
            End Get
        End Property

        Public ReadOnly Property LibellePiece As String Implements IEntityCvo.LibellePiece
            Get
                ' Reuses Libelle, which stays empty while the organisme is missing, has no
                ' comptabilité, or the accounting year is Nothing.
                Return Libelle
            End Get
        End Property

        Public ReadOnly Property HasCvo As Boolean Implements IEntityCvo.HasCvo
            Get
                ' Every CVO member below reads through the BilanCvo property, which loads or
                ' builds the summary on first access, so reading any of them on a fresh instance
                ' can hit the database. When no summary is stored, LoadRelatedBilanCvo creates an
                ' empty one, so that path does not give these getters Nothing.
                Return BilanCvo.HasCvo
            End Get
        End Property

        Public ReadOnly Property CvoBovin As MontantCvo Implements IEntityCvo.CvoBovin
            Get
                Return BilanCvo.CvoBovin
            End Get
        End Property

        Public ReadOnly Property CvoForfaitBovin As MontantCvo Implements IEntityCvo.CvoForfaitBovin
            Get
                Return BilanCvo.CvoForfaitBovin
            End Get
        End Property

        Public ReadOnly Property CvoOvin As MontantCvo Implements IEntityCvo.CvoOvin
            Get
                Return BilanCvo.CvoOvin
            End Get
        End Property

        Public ReadOnly Property CvoCaprin As MontantCvo Implements IEntityCvo.CvoCaprin
            Get
                Return BilanCvo.CvoCaprin
            End Get
        End Property

        Public ReadOnly Property CvoOvinCaprin As MontantCvo Implements IEntityCvo.CvoOvinCaprin
            Get
                Return BilanCvo.CvoOvinCaprin
            End Get
        End Property

        Public ReadOnly Property CvoForfaitOC As MontantCvo Implements IEntityCvo.CvoForfaitOC
            Get
                Return BilanCvo.CvoForfaitOC
            End Get
        End Property

        Public ReadOnly Property CvoEquin As MontantCvo Implements IEntityCvo.CvoEquin
            Get
                Return BilanCvo.CvoEquin
            End Get
        End Property

        Public ReadOnly Property CvoVolaille As MontantCvo Implements IEntityCvo.CvoVolaille
            Get
                Return BilanCvo.CvoVolaille
            End Get
        End Property

        Public ReadOnly Property CvoTotal As MontantCvo Implements IEntityCvo.CvoTotal
            Get
                Return BilanCvo.CvoTotal
            End Get
        End Property

        Public ReadOnly Property CvoNombreEspeces As Integer Implements IEntityCvo.CvoNombreEspeces
            Get
                ' The count comes straight from the summary; it is not recomputed here from the
                ' cotisations.
                Return BilanCvo.CvoNombreEspeces
            End Get
        End Property

        Public ReadOnly Property EspeceDictionary As EspeceCvoDictionary Implements IEntityCvo.EspeceDictionary
            Get
                Return BilanCvo.EspeceDictionary
            End Get
        End Property

#End Region

#Region " Members de BaseLordarenUpdatableDataEntity "

        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Reads the row again by the current key, so it can only find a row once the
                ' entity has been inserted and its key set.
                Return ReadData(IdBordereauTransDetteAtm)
            End Get
        End Property

        Protected Overrides ReadOnly Property UpdateDataWorker As GallaTor.Data.DBWorker
            Get
                ' Returns a new data worker on every access. ReadData and IsUsed also create their
                ' own instance each time.
                Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            End Get
        End Property

        ''' <summary>
        ''' Copies one row from the read procedure into the fields. The key comes from the
        ''' IdTransfertDetteAtm column and the two years are rebuilt from their text. A null
        ''' DtValidation or Description becomes Nothing. CByte throws an OverflowException if
        ''' NumOrdre is above 255 or below 0.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' The key is set through the base class, so IdBordereauTransDetteAtm, ReloadDataRow
            ' and the dependent loads all use the key of the row just read.
            SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdTransfertDetteAtm")))
            Me.CodeOrganisme = dRow("CdOrganisme").ToString
            _AnneeCompta = New Annee(dRow("AnneeCompta").ToString())
            _DtCreation = CDate(dRow("DtCreation"))

            If dRow.IsNull("DtValidation") Then
                ' Nothing for a Date is Date.MinValue. HasValidation, Delete, OnValidating and the
                ' validation methods all compare with that value to mean "not validated".
                _DtValidation = Nothing
            Else
                _DtValidation = CDate(dRow("DtValidation"))
            End If

            If dRow.IsNull("Description") Then
                _Description = Nothing
            Else
                _Description = dRow("Description").ToString
            End If
            _NumOrdre = CByte(dRow("NumOrdre"))

            _Campagne = New Annee(dRow("Campagne").ToString())

            ' Clearing every loaded flag makes the next access to Cotisations, Factures, Envois or
            ' BilanCvo fetch data that matches the row just read, instead of reusing collections
            ' from before a reload.
            _Loaded_Cotisations = False
            _Loaded_Factures = False
            _Loaded_Envois = False
            _Loaded_BilanCvo = False
        End Sub

        ''' <summary>
        ''' Le code comptabilité est celui de l'organisme ; la clé créée revient dans
        ''' IdBordereauTransDetteAtm.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' For an insert, the key parameter is sent as DBNull; for an update, it carries the
            ' current key. The parameter is InputOutput, and after an insert its returned value
            ' becomes the new key. NumOrdre is never sent, so it only ever comes from the database
            ' through FillEntityFromDataRow.
            Dim pIdTransfertDetteAtm As New SqlParameter("@IdTransfertDetteAtm", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, CObj(DBNull.Value), CObj(IdBordereauTransDetteAtm))}
            ' The two years are sent in their two-digit notation, so only those two digits of
            ' AnneeComptable and Campagne reach the procedure. Both Notation2Chiffres calls need
            ' non-Nothing years, which OnValidating requires. CodeComptabilite comes from the base
            ' class.
            Dim qr = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_TRANSFERT_DETTE_ATM",
                                     New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                                     New SqlParameter("@CdComptabilite", SqlDbType.VarChar, 3) With {.Value = FillParameter(CodeComptabilite)},
                                     pIdTransfertDetteAtm,
                                     New SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(CodeOrganisme)},
                                     New SqlParameter("@AnneeCompta", SqlDbType.Char, 2) With {.Value = FillParameter(_AnneeCompta.Notation2Chiffres)},
                                     New SqlParameter("@DtCreation", SqlDbType.DateTime) With {.Value = FillParameter(_DtCreation)},
                                     New SqlParameter("@DtValidation", SqlDbType.DateTime) With {.Value = FillParameter(_DtValidation)},
                                     New SqlParameter("@Description", SqlDbType.VarChar, 255) With {.Value = FillParameter(_Description)},
                                     New SqlParameter("@Campagne", SqlDbType.Char, 2) With {.Value = FillParameter(_Campagne.Notation2Chiffres)})
            ' ProcessEntityWithUpdateResults judges success from the procedure results. The
            ' returned key is used only after it reports success.
            Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
            ' Example: an insert sends DBNull; if the procedure returns 42 in the parameter, the
            ' key becomes 42, and DependanceUpdateAfterAdding can then put 42 on the envois. A
            ' result of DBNull or Nothing leaves the key unchanged.
            If success AndAlso mode = ModeInsert AndAlso pIdTransfertDetteAtm.Value IsNot Nothing AndAlso pIdTransfertDetteAtm.Value IsNot DBNull.Value Then
                SetObjectDatabasePrimaryKeyValue(CInt(pIdTransfertDetteAtm.Value))
            End If
            Return success
        End Function

        ''' <summary>
        ''' Runs after the insert, once IdBordereauTransDetteAtm is known. The cotisations are
        ''' attached and saved first, then a new summary is built from this bordereau and saved,
        ''' then the envois get the key. The first save that fails returns False before the base
        ''' hook runs.
        ''' </summary>
        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
            ' Mise à jour de l'objet BilanCvoCotisation ou Facture associé
            For Each cotisation As BilanCvoCotisation In Me.Cotisations
                ' Cotisations marked as deleted are skipped, so they are neither attached again
                ' nor saved again.
                If cotisation.DataState <> DataState.Deleted Then
                    cotisation.TransfererDetteCvoAtm(Me)
                    If Not cotisation.SaveToDatabase Then Return False
                End If
            Next
            ' Mise à jour du bilan CVO du transfert de dette ATM

            _BilanCvo = New BilanCvoBordereauTransDetteAtm(Me)
            ' The summary is always rebuilt here from this instance, after the cotisations were
            ' saved, and it replaces any summary loaded earlier.
            If Not _BilanCvo.SaveToDatabase Then Return False

            ' Mise à jour des envois associés. Il arrive qu'à la création du bordereau,
            ' quand on ajoute des cotisations, le numéro de bordereau n'est pas encore connu
            ' et que les envois aient alors un code de bordereau à zéro. Du coup on met tous 
            ' les envois non supprimés à la bonne valeur de CodeBordereauTransDetteAtm
            For Each env As BordereauTransDetteAtmEnvoi In Me.Envois
                If env.DataState <> DataState.Deleted Then
                    env.CodeBordereauTransDetteAtm = Me.IdBordereauTransDetteAtm
                    If Not env.SaveToDatabase Then Return False
                End If
            Next
            Return MyBase.DependanceUpdateAfterAdding()
        End Function

        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
            ' Only dependents that were loaded and have changes are saved; a collection that was
            ' never loaded is skipped. The summary has no loaded check, only the Nothing and
            ' IsDirty tests. Any failed save stops the update with False.
            If _Loaded_Cotisations AndAlso _Cotisations IsNot Nothing AndAlso _Cotisations.IsDirty AndAlso Not _Cotisations.SaveToDatabase() Then Return False
            If _BilanCvo IsNot Nothing AndAlso _BilanCvo.IsDirty AndAlso Not _BilanCvo.SaveToDatabase() Then Return False
            If _Loaded_Envois AndAlso _Envois IsNot Nothing AndAlso _Envois.IsDirty AndAlso Not _Envois.SaveToDatabase() Then Return False

            Return MyBase.DependanceUpdateBeforeModifying()
        End Function

        Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
            ' Unlike the modify hook, the loaded flags are not checked here. Any dirty collection
            ' or summary that is not Nothing is saved before the row is removed, and the first
            ' failure stops the deletion.
            If _Cotisations IsNot Nothing AndAlso _Cotisations.IsDirty AndAlso Not _Cotisations.SaveToDatabase() Then Return False
            If _BilanCvo IsNot Nothing AndAlso _BilanCvo.IsDirty AndAlso Not _BilanCvo.SaveToDatabase() Then Return False
            If _Envois IsNot Nothing AndAlso _Envois.IsDirty AndAlso Not _Envois.SaveToDatabase() Then Return False

            Return MyBase.DependanceUpdateBeforeDeleting()
        End Function

        ''' <summary>
        ''' The rules are checked in a fixed order and only the first failure is reported: one
        ''' warning, Validated set to False, then exit. Later rules rely on earlier ones; for
        ''' example, the Campagne comparison needs both years to be non-Nothing, which the earlier
        ''' branches guarantee.
        ''' </summary>
        Protected Overrides Sub OnValidating(e As ValidatingEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnValidating(e)

            If _AnneeCompta Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                         "L'année comptable de ce bordereau de transfert de dettes ATM est obligatoire !")
                e.Validated = False
                Exit Sub

            ElseIf Me.Organisme Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'organisme émetteur de ce bordereau de transfert de dettes ATM est obligatoire !")
                e.Validated = False
                Exit Sub

            ElseIf Me.Organisme IsNot Nothing AndAlso Not Me.Organisme.HasComptabilite Then
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, _
                                           "L'organisme rattaché à ce bordereau de transfert de dettes ATM n'est pas valide car il n'a pas de comptabilité définie !")
                e.Validated = False
                Exit Sub

            ElseIf _DtCreation = Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                           "La date de création de ce bordereau de transfert de dettes ATM est obligatoire !")
                e.Validated = False
                Exit Sub

            ElseIf _Campagne Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                           "La campagne de C.V.O de ce bordereau de transfert de dettes ATM est obligatoire !")
                e.Validated = False
                Exit Sub

            ElseIf _Campagne > _AnneeCompta Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                         "La campagne de C.V.O de ce bordereau de transfert de dettes ATM (<{1}>) ne peut être supérieure à l'année de l'exercice comptable <{0}> !", _
                                         _AnneeCompta.Notation4Chiffres, _Campagne.Notation4Chiffres)
                e.Validated = False
                Exit Sub

            ElseIf NombreCotisations = 0 And HasValidation Then
                ' Ce bordereau de transfert de dettes ATM, s'il est validé, doit comporter au moins une cotisation !
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Ce bordereau de transfert de dettes ATM, s'il est validé, doit comporter au moins une cotisation !")
                e.Validated = False
                Exit Sub
            End If
        End Sub
#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Deletion is refused when IsUsed reports the bordereau as in use, or when it is
        ''' validated. Otherwise each cotisation is detached, the summary is deleted if it was ever
        ''' stored, and only then does the base deletion run.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            ' Test si le bordereau est utilisé à travers les  CVO et les factures !
            If EstUtilise Then
                UserMessage.MessageCritical(WarnTitleSuppressionImpossible, "Le bordereau '{0}' ne peut être supprimé car il est rattaché à des cotisations !", _
                                          LibelleNumeroBordereauTransDetteAtmComplet)
                Return False
            ElseIf _DtValidation <> Nothing Then
                UserMessage.MessageCritical(WarnTitleSuppressionImpossible, "Ce bordereau de transfert de dettes ATM ne peut être supprimé car il est validé !")
                Return False
            End If

            ' Cotisations loads the collection first if it is not loaded. OterTransfertDetteCvoAtm
            ' is called on each cotisation, whatever its state.
            For Each cotisation As BilanCvoCotisation In Me.Cotisations
                cotisation.OterTransfertDetteCvoAtm()
            Next

            ' A summary still in the New state has no row to remove, so Delete is only called on a
            ' summary that was stored. If that delete fails, the whole deletion stops.
            If BilanCvo IsNot Nothing AndAlso BilanCvo.DataState <> DataState.New Then
                If Not BilanCvo.Delete() Then Return False
            End If
            Return MyBase.Delete()
        End Function

#End Region


#Region " Propriétés "

        ''' <summary>
        ''' permet de récupérer l'identifiant de cet objet sous forme de texte
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The text identity is the database key in invariant number format.
                Return IdBordereauTransDetteAtm.ToNumberInvariantString
            End Get
        End Property

        ''' <summary>
        ''' permet de récupérer la désignation du type de cette entité
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Bordereau de transfert de dettes ATM"
            End Get
        End Property

        ''' <summary>
        ''' Each display property below formats one part of a summary amount and returns an empty
        ''' string when that amount is Nothing: HT, Tva and Ttc as currency, NombrePieces with 0
        ''' passed to ToNumberFixedString, and TotalUbe with two decimals. Each call reads the
        ''' amount property twice, and both reads go through BilanCvo, which loads the summary if it
        ''' is not loaded yet.
        ''' </summary>
        Public ReadOnly Property LibelleCvoBovinHT As String
            Get
                If CvoBovin IsNot Nothing Then Return CvoBovin.HT.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoBovinTva As String
            Get
                If CvoBovin IsNot Nothing Then Return CvoBovin.Tva.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoBovinTtc As String
            Get
                If CvoBovin IsNot Nothing Then Return CvoBovin.Ttc.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoBovinNombrePieces As String
            Get
                If CvoBovin IsNot Nothing Then Return CvoBovin.NombrePieces.ToNumberFixedString(0)
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoBovinUbe As String
            Get
                If CvoBovin IsNot Nothing Then Return CvoBovin.TotalUbe.ToNumberString(2)
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' The same pattern applied to CvoForfaitBovin.
        ''' </summary>
        Public ReadOnly Property LibelleCvoForfaitBovinHT As String
            Get
                If CvoForfaitBovin IsNot Nothing Then Return CvoForfaitBovin.HT.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitBovinTva As String
            Get
                If CvoForfaitBovin IsNot Nothing Then Return CvoForfaitBovin.Tva.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitBovinTtc As String
            Get
                If CvoForfaitBovin IsNot Nothing Then Return CvoForfaitBovin.Ttc.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitBovinNombrePieces As String
            Get
                If CvoForfaitBovin IsNot Nothing Then Return CvoForfaitBovin.NombrePieces.ToNumberFixedString(0)
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitBovinUbe As String
            Get
                If CvoForfaitBovin IsNot Nothing Then Return CvoForfaitBovin.TotalUbe.ToNumberString(2)
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' The same pattern applied to CvoOvin.
        ''' </summary>
        Public ReadOnly Property LibelleCvoOvinHT As String
            Get
                If CvoOvin IsNot Nothing Then Return CvoOvin.HT.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinTva As String
            Get
                If CvoOvin IsNot Nothing Then Return CvoOvin.Tva.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinTtc As String
            Get
                If CvoOvin IsNot Nothing Then Return CvoOvin.Ttc.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinNombrePieces As String
            Get
                If CvoOvin IsNot Nothing Then Return CvoOvin.NombrePieces.ToNumberFixedString(0)
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinUbe As String
            Get
                If CvoOvin IsNot Nothing Then Return CvoOvin.TotalUbe.ToNumberString(2)
                Return String.Empty
            End Get
        End Property


        ''' <summary>
        ''' The same pattern applied to CvoCaprin.
        ''' </summary>
        Public ReadOnly Property LibelleCvoCaprinHT As String
            Get
                If CvoCaprin IsNot Nothing Then Return CvoCaprin.HT.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoCaprinTva As String
            Get
                If CvoCaprin IsNot Nothing Then Return CvoCaprin.Tva.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoCaprinTtc As String
            Get
                If CvoCaprin IsNot Nothing Then Return CvoCaprin.Ttc.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoCaprinNombrePieces As String
            Get
                If CvoCaprin IsNot Nothing Then Return CvoCaprin.NombrePieces.ToNumberFixedString(0)
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoCaprinUbe As String
            Get
                If CvoCaprin IsNot Nothing Then Return CvoCaprin.TotalUbe.ToNumberString(2)
                Return String.Empty
            End Get
        End Property


        ''' <summary>
        ''' The same pattern applied to CvoForfaitOC.
        ''' </summary>
        Public ReadOnly Property LibelleCvoForfaitOCHT As String
            Get
                If CvoForfaitOC IsNot Nothing Then Return CvoForfaitOC.HT.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitOCTva As String
            Get
                If CvoForfaitOC IsNot Nothing Then Return CvoForfaitOC.Tva.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitOCTtc As String
            Get
                If CvoForfaitOC IsNot Nothing Then Return CvoForfaitOC.Ttc.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitOCNombrePieces As String
            Get
                If CvoForfaitOC IsNot Nothing Then Return CvoForfaitOC.NombrePieces.ToNumberFixedString(0)
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoForfaitOCUbe As String
            Get
                If CvoForfaitOC IsNot Nothing Then Return CvoForfaitOC.TotalUbe.ToNumberString(2)
                Return String.Empty
            End Get
        End Property


        ''' <summary>
        ''' The same pattern applied to CvoOvinCaprin.
        ''' </summary>
        Public ReadOnly Property LibelleCvoOvinCaprinHT As String
            Get
                If CvoOvinCaprin IsNot Nothing Then Return CvoOvinCaprin.HT.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinCaprinTva As String
            Get
                If CvoOvinCaprin IsNot Nothing Then Return CvoOvinCaprin.Tva.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinCaprinTtc As String
            Get
                If CvoOvinCaprin IsNot Nothing Then Return CvoOvinCaprin.Ttc.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinCaprinNombrePieces As String
            Get
                If CvoOvinCaprin IsNot Nothing Then Return CvoOvinCaprin.NombrePieces.ToNumberFixedString(0)
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoOvinCaprinUbe As String
            Get
                If CvoOvinCaprin IsNot Nothing Then Return CvoOvinCaprin.TotalUbe.ToNumberString(2)
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' The same pattern applied to CvoEquin.
        ''' </summary>
        Public ReadOnly Property LibelleCvoEquinHT As String
            Get
                If CvoEquin IsNot Nothing Then Return CvoEquin.HT.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoEquinTva As String
            Get
                If CvoEquin IsNot Nothing Then Return CvoEquin.Tva.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoEquinTtc As String
            Get
                If CvoEquin IsNot Nothing Then Return CvoEquin.Ttc.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoEquinNombrePieces As String
            Get
                If CvoEquin IsNot Nothing Then Return CvoEquin.NombrePieces.ToNumberFixedString(0)
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoEquinUbe As String
            Get
                If CvoEquin IsNot Nothing Then Return CvoEquin.TotalUbe.ToNumberString(2)
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' The same pattern applied to CvoVolaille.
        ''' </summary>
        Public ReadOnly Property LibelleCvoVolailleHT As String
            Get
                If CvoVolaille IsNot Nothing Then Return CvoVolaille.HT.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoVolailleTva As String
            Get
                If CvoVolaille IsNot Nothing Then Return CvoVolaille.Tva.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoVolailleTtc As String
            Get
                If CvoVolaille IsNot Nothing Then Return CvoVolaille.Ttc.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoVolailleNombrePieces As String
            Get
                If CvoVolaille IsNot Nothing Then Return CvoVolaille.NombrePieces.ToNumberFixedString(0)
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoVolailleUbe As String
            Get
                If CvoVolaille IsNot Nothing Then Return CvoVolaille.TotalUbe.ToNumberString(2)
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' The total uses the same formats as the species properties, so the species rows and the
        ''' total show the same kind of numbers.
        ''' </summary>
        Public ReadOnly Property LibelleCvoTotalHT As String
            Get
                If CvoTotal IsNot Nothing Then Return CvoTotal.HT.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoTotalTva As String
            Get
                If CvoTotal IsNot Nothing Then Return CvoTotal.Tva.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoTotalTtc As String
            Get
                If CvoTotal IsNot Nothing Then Return CvoTotal.Ttc.ToCurrencyString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoTotalNombrePieces As String
            Get
                If CvoTotal IsNot Nothing Then Return CvoTotal.NombrePieces.ToNumberFixedString(0)
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleCvoTotalUbe As String
            Get
                If CvoTotal IsNot Nothing Then Return CvoTotal.TotalUbe.ToNumberString(2)
                Return String.Empty
            End Get
        End Property


        ''' <summary>
        ''' permet de récupérer ou de définir l'identifiant de ce bordereau de transfert de dettes ATM
        ''' </summary>
        ''' <remarks>Si cet objet est valide, son identifiant interne est identique à celui de la base de données</remarks>
        <EntityIdentifier()> _
        Public ReadOnly Property IdBordereauTransDetteAtm() As Integer
            Get
                ' Returns the base key converted to Integer. After a row is loaded, or after an
                ' insert succeeds, it holds the database identifier.
                Return CInt(MyBase.DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' permet de définir ou de récupérer l'organisme émetteur de ce bordereau de transfert de dettes ATM
        ''' </summary>
        Public Shadows Property Organisme() As Organisme
            Get
                ' Passes straight through to the base class, so the base class stays the only
                ' store for the organisme and its code.
                Return MyBase.Organisme
            End Get
            Set(ByVal value As Organisme)
                MyBase.Organisme = value
            End Set
        End Property

        ''' <summary>
        ''' permet de récupérer ou de définir le code de l'organisme émetteur de ce bordereau de transfert de dettes ATM
        ''' </summary>
        Public Shadows Property CodeOrganisme() As String
            Get
                Return MyBase.CodeOrganisme
            End Get
            Set(ByVal value As String)
                MyBase.CodeOrganisme = value
            End Set
        End Property

        ''' <summary>
        ''' permet de récupérer ou de définir l'année comptable de ce bordereau de transfert de dettes ATM
        ''' </summary>
        <DataMapping("AnneeCompta"), FieldValidation(True, Pattern:="\d{4}")> _
        Public Property AnneeComptable() As Annee
            Get
                Return _AnneeCompta
            End Get
            Set(ByVal value As Annee)
                ' Object.Equals handles Nothing on either side. Assigning the same year again
                ' raises no change notification.
                If Not Object.Equals(_AnneeCompta, value) Then
                    OnPropertyChanging("AnneeComptable")
                    _AnneeCompta = value
                    OnPropertyChanged("AnneeComptable")
                End If
            End Set
        End Property
        ''' <summary>
        ''' OnValidating requires this year. Its two-digit form is sent to the database and used in
        ''' Libelle and in the full bordereau number.
        ''' </summary>
        Private _AnneeCompta As Annee

        ''' <summary>
        ''' Permet de récupérer le libellé de ce bordereau de transfert de dettes ATM
        ''' </summary>
        Public ReadOnly Property Libelle() As String
            Get
                ' The result is the organisme id, then " - Transfert dettes ATM ", then the
                ' two-digit accounting year. It is empty when the organisme is missing, has no
                ' comptabilité, or the year is Nothing.
                If Organisme IsNot Nothing AndAlso Organisme.HasComptabilite AndAlso _AnneeCompta IsNot Nothing Then
                    Return "{0} - Transfert dettes ATM {1}".ToFormatInvariant(Organisme.IdOrganisme, _AnneeCompta.Notation2Chiffres)
                End If
                Return String.Empty
            End Get
        End Property

        <DataMapping("DtCreation")> _
        Public ReadOnly Property DateCreation() As Date
            Get
                Return _DtCreation
            End Get
        End Property
        ''' <summary>
        ''' Set to the current time by the public constructor and replaced from the row on load. No
        ''' public setter changes it.
        ''' </summary>
        Private _DtCreation As Date

        ''' <summary>
        ''' permet de récupérer la date de validation de ce bordereau de transfert de dettes ATM
        ''' </summary>
        ''' <remarks>Si ce bordereau n'est pas validé, cette propriété est <b>Nothing</b></remarks>
        <DataMapping("DtValidation")> _
        Public ReadOnly Property DateValidation() As Date
            Get
                Return _DtValidation
            End Get
        End Property
        ''' <summary>
        ''' Only SetDateValidation changes this field, apart from loading and deserialization.
        ''' Date.MinValue (Nothing) means the bordereau is not validated.
        ''' </summary>
        Private _DtValidation As Date

        Public ReadOnly Property HasValidation() As Boolean
            Get
                ' Derived from _DtValidation, which is why SetDateValidation raises notifications
                ' for both names.
                Return _DtValidation <> Nothing
            End Get
        End Property

        ''' <summary>
        ''' permet de récupérer ou de définir la description de ce bordereau de transfert de dettes ATM
        ''' </summary>
        ''' <remarks>
        ''' <para>le motif est une zone libre de texte, il peut contenir tout type de texte alphanumérique.</para>
        ''' <para>Pour signifier que le motif est indéfini, il faut lui affecter <b>Nothing</b></para></remarks>
        <DataMapping("Description"), FieldValidation(False, 0, 256)> _
        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                ' The same Equals guard as the other setters, so assigning an equal description,
                ' or Nothing again, raises no notification.
                If Not Object.Equals(_Description, value) Then
                    OnPropertyChanging("Description")
                    _Description = value
                    OnPropertyChanged("Description")
                End If
            End Set
        End Property
        Private _Description As String

        ''' <summary>
        ''' permet de récupérer le numéro d'ordre de ce bordereau de transfert de dettes ATM
        ''' </summary>
        ''' <remarks>Le numéro d'ordre est un numéro séquentiel attribué pour la comptabilité
        ''' interne au sein de chaque organisme</remarks>
        <DataMapping("NumOrdre")> _
        Public ReadOnly Property NumeroOrdre() As Byte
            Get
                Return _NumOrdre
            End Get
        End Property
        ''' <summary>
        ''' A Byte, so the range is 0 to 255. Both number labels treat 0 as "not yet numbered" and
        ''' show "N/A".
        ''' </summary>
        Private _NumOrdre As Byte

        ''' <summary>
        ''' The empty DataMapping ties this label to no column. It returns "N/A" until the database
        ''' has given the bordereau an order number.
        ''' </summary>
        <DataMapping("")> _
        Public ReadOnly Property LibelleNumeroOrdre() As String
            Get
                If _NumOrdre <> 0 Then
                    Return _NumOrdre.ToNumberFixedString(3)
                End If
                Return "N/A"
            End Get
        End Property

        <DataMapping("")> _
        Public ReadOnly Property LibelleNumeroBordereauTransDetteAtmComplet() As String
            Get
                ' All four conditions must hold. The result joins "TDATM", LibelleNumeroOrdre, a
                ' dash, the comptabilité code of the organisme and the two-digit accounting year;
                ' otherwise it is "N/A". Delete uses this label in its refusal message.
                If Organisme IsNot Nothing AndAlso Organisme.HasComptabilite AndAlso _AnneeCompta IsNot Nothing AndAlso _NumOrdre <> 0 Then
                    Return "TDATM{0}-{1}{2}".ToFormatInvariant(LibelleNumeroOrdre, Organisme.CodeComptabilite, _AnneeCompta.Notation2Chiffres)
                End If
                Return "N/A"
            End Get
        End Property

        ''' <summary>
        ''' permet de récupérer ou de définir la campagne de C.V.O de ce bordereau de transfert de dettes ATM
        ''' </summary>
        <DataMapping("Campagne")> _
        Public Property Campagne() As Annee
            Get
                Return _Campagne
            End Get
            Set(ByVal value As Annee)
                If Not Object.Equals(_Campagne, value) Then
                    OnPropertyChanging("Campagne")
                    _Campagne = value
                    OnPropertyChanged("Campagne")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Must not be later than the accounting year; OnValidating checks this.
        ''' </summary>
        Private _Campagne As Annee

        ''' <summary>
        ''' permet de savoir si ce bordereau de transfert de dettes ATM est rattaché
        ''' à une cotisation ou à une facture
        ''' </summary>
        Public ReadOnly Property EstUtilise() As Boolean
            Get
                ' Each read runs a database query through IsUsed; the result is not cached.
                Return IsUsed(Me)
            End Get
        End Property

        Public ReadOnly Property Cotisations() As BilanCvoCotisationCollection
            Get
                ' Loads on first access, or again after the loaded flag is cleared. Loading also
                ' clears the summary's loaded flag, so the next BilanCvo access reloads it.
                LoadRelatedCotisations()
                Return _Cotisations
            End Get
        End Property
        Private _Loaded_Cotisations As Boolean
        Private _Cotisations As BilanCvoCotisationCollection

        Public ReadOnly Property NombreCotisations As Integer
            Get
                ' Forces the cotisations to load, so the count reflects the database state at the
                ' time of the last load.
                Return Cotisations.Count
            End Get
        End Property

        Public ReadOnly Property BilanCvo() As BilanCvoBordereauTransDetteAtm
            Get
                LoadRelatedBilanCvo()
                Return _BilanCvo
            End Get
        End Property
        Private _Loaded_BilanCvo As Boolean
        Private _BilanCvo As BilanCvoBordereauTransDetteAtm


        Public ReadOnly Property Factures() As FactureCollection
            Get
                ' Loading the invoices also invalidates the summary, the same way loading the
                ' cotisations does.
                LoadRelatedFactures()
                Return _Factures
            End Get
        End Property
        Private _Loaded_Factures As Boolean
        Private _Factures As FactureCollection

        Public ReadOnly Property Envois() As BordereauTransDetteAtmEnvoiCollection
            Get
                ' After LoadRelatedEnvois this is never Nothing, because an empty collection
                ' replaces a Nothing result.
                LoadRelatedEnvois()
                Return _Envois
            End Get
        End Property
        Private _Loaded_Envois As Boolean
        Private _Envois As BordereauTransDetteAtmEnvoiCollection

        Public ReadOnly Property HasEnvois As Boolean
            Get
                ' Loads the envois if needed; the collection is never Nothing after loading, so
                ' Count is always safe to read here.
                Return Envois.Count > 0
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Permet de mettre à jour une collection d'éléments au sein de ce bordereau de transfert de dettes ATM
        ''' </summary>
        ''' <param name="elts">La collection des éléments à transfèrer</param>
        ''' <param name="action">L'action à réaliser sur les éléments (création ou suppression)</param>
        ''' <remarks>les éléménts inclus dans <paramref name="elts"/> doivent être exclusivement du même type, 
        ''' à savoir des <see cref="BilanCvoCotisation"/> uniquement ou des <see cref="Facture"/> uniquement </remarks>
        Public Function MajElement(ByVal elts As IEnumerable(Of BilanCvoCotisation), ByVal action As ActionTransfertAtm) As Boolean
            ' Handles a batch. Each cotisation is transferred or detached and saved one at a time.
            ' Then every invoice has its totals recalculated and is saved, the summary is rebuilt,
            ' and the bordereau is saved. The action NonDefini returns False without doing
            ' anything.
            If elts Is Nothing Then Throw New ArgumentNullException("elts")

            ' Rien à faire
            If action = ActionTransfertAtm.NonDefini Then Return False
            ' An empty sequence also returns False, before any database work, so from the result
            ' alone it looks the same as a failure.
            If Not elts.Any Then Return False

            ' Transfert de dettes sur les cotisations
            For Each elt As BilanCvoCotisation In elts
                ' Première étape ajout sur les éléments des factures
                If Not InternalMajElement(elt, action) Then GoTo Erreur
            Next


            ' Recalcul des totaux des factures
            For Each f As Facture In Factures
                ' Factures loads the invoices if needed. The first invoice that fails to save
                ' jumps to the error block; invoices saved before it stay saved.
                f.RecalculTotaux()
                If Not f.SaveToDatabase Then GoTo Erreur
            Next

            ' Recalcul des totaux du bordereau de transfert de dettes ATM
            CalculerTotaux()

            ' True is returned only if the final save of the bordereau works; otherwise control
            ' falls into the error block.
            If Me.SaveToDatabase Then Return True

' Cotisations and invoices saved before a failure stay saved. The error block only drops the
' cached cotisations and reloads them and the summary from what the database now holds, then
' returns False.
Erreur:     ' On a détecté un problème, il faut réinitialiser l'objet
            _Loaded_Cotisations = False
            CalculerTotaux()

            Return False
        End Function

        ''' <summary>
        ''' Permet de mettre à jour un élément au sein de ce bordereau de transfert de dettes ATM
        ''' </summary>
        ''' <param name="elt">L'élément à transférer</param>
        ''' <param name="action">L'action à réaliser (création ou suppression)</param>
        Public Function MajElement(ByVal elt As BilanCvoCotisation, ByVal action As ActionTransfertAtm) As Boolean
            ' A variant for a single cotisation. The invoices, the summary and the bordereau are
            ' only processed when InternalMajElement succeeds; otherwise control falls straight
            ' into the error block.
            If elt Is Nothing Then Throw New ArgumentNullException("elt")

            ' Rien à faire
            If action = ActionTransfertAtm.NonDefini Then Return False

            ' Transfert de dettes sur l'élément
            If InternalMajElement(elt, action) Then
                ' Recalcul des totaux des factures
                For Each f As Facture In Factures
                    f.RecalculTotaux()
                    If Not f.SaveToDatabase Then GoTo Erreur
                Next

                ' Recalcul des totaux du bordereau de transfert de dettes ATM
                CalculerTotaux()

                ' When the final save fails, control goes on into the error block below, just as a
                ' failed invoice save does.
                If Me.SaveToDatabase Then Return True
            End If

' Reloads the cotisations and the summary so that the cached state matches the database after a
' partial update, then returns False.
Erreur:     ' On a détecté un problème, il faut réinitialiser l'objet
            _Loaded_Cotisations = False
            CalculerTotaux()

            Return False
        End Function

        ''' <summary>
        ''' Permet le transfert de dettes d'une cotisation sur l'objet bordereau de trasnfert de dettes ATM.
        ''' </summary>
        ''' <param name="elt">La cotisation concernée par le transfert de dettes</param>
        ''' <param name="action">L'action à réaliser (création ou suppression)</param>
        Private Function InternalMajElement(ByVal elt As BilanCvoCotisation, ByVal action As ActionTransfertAtm) As Boolean
            ' Applies one action to one cotisation and saves it. A cotisation already in the
            ' requested state is left untouched and counts as success. Example: transferring five
            ' cotisations of which two are already attached saves only the other three.
            If elt Is Nothing Then Throw New ArgumentNullException("elt")

            Select Case action
                Case ActionTransfertAtm.TranfererAtm
                    ' HasDetteCvoTransfereAtm acts as the guard, so transferring again does not
                    ' call TransfererDetteCvoAtm a second time.
                    If Not elt.HasDetteCvoTransfereAtm Then
                        If Not elt.TransfererDetteCvoAtm(Me) Then Return False
                        If Not elt.SaveToDatabase Then Return False
                    End If

                Case ActionTransfertAtm.OterTransfertAtm
                    If elt.HasDetteCvoTransfereAtm Then
                        If Not elt.OterTransfertDetteCvoAtm() Then Return False
                        If Not elt.SaveToDatabase Then Return False
                    End If

                ' NonDefini, and any other unexpected value, returns failure without touching the
                ' cotisation.
                Case ActionTransfertAtm.NonDefini
                    Return False
                Case Else
                    Return False
            End Select

            Return True
        End Function

        Public Sub CalculerTotaux()
            ' Reloads the cotisations, then reloads the summary with bRefreshBilan set to True. A
            ' stored summary then takes in the current bordereau state through
            ' IntegrerModificationBordereau instead of being reused as it was loaded.
            _Loaded_Cotisations = False
            LoadRelatedCotisations()
            _Loaded_BilanCvo = False
            LoadRelatedBilanCvo(True)
        End Sub

        Private Sub LoadRelatedCotisations()
            If Not _Loaded_Cotisations Then
                ' The handler is removed from the old collection before it is replaced. The old
                ' collection then no longer sends notifications to this entity, and the new one is
                ' not subscribed twice.
                If _Cotisations IsNot Nothing Then RemoveHandler _Cotisations.ListChanged, AddressOf HandleSubCollectionsListChanged

                _Cotisations = BilanCvoCotisationCollection.Load(Me)
                AddHandler _Cotisations.ListChanged, AddressOf HandleSubCollectionsListChanged
                _Loaded_Cotisations = True
                ' A new set of cotisations makes the summary out of date, so the next BilanCvo
                ' access reloads it.
                _Loaded_BilanCvo = False
            End If
        End Sub

        Private Sub LoadRelatedFactures()
            If Not _Loaded_Factures Then
                ' The same handler swap as for the cotisations. New invoices also invalidate the
                ' summary.
                If _Factures IsNot Nothing Then RemoveHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged
                _Factures = FactureCollection.Load(Me)
                AddHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged
                _Loaded_Factures = True
                _Loaded_BilanCvo = False
            End If
        End Sub

        Private Sub LoadRelatedBilanCvo(Optional ByVal bRefreshBilan As Boolean = False)
            If Not _Loaded_BilanCvo Then
                ' The names of every property derived from the summary, eleven in all. They are
                ' announced as changing before the swap and as changed after it.
                Dim col() As String = {"BilanCvo", "HasCvo", "CvoTotal", "CvoBovin", "CvoForfaitBovin", "CvoOvin", "CvoCaprin", "CvoForfaitOC", "CvoOvinCaprin", "CvoEquin", "CvoVolaille"}
                OnPropertyChanging(col)

                ' Looks up a stored summary by this bordereau's key. If none is found, an empty
                ' one is built from this instance. If one is found and bRefreshBilan is True, it
                ' takes in the current state through IntegrerModificationBordereau.
                _BilanCvo = Lordaren.Facturation.Objets.BilanCvoBordereauTransDetteAtm.Load(IdBordereauTransDetteAtm)
                If _BilanCvo Is Nothing Then
                    _BilanCvo = New BilanCvoBordereauTransDetteAtm(Me)
                ElseIf bRefreshBilan Then
                    _BilanCvo.IntegrerModificationBordereau(Me)
                End If
                _Loaded_BilanCvo = True

                ' Si on n'a pas de cvo c'est inutile de le garder 
                ' (en cas de suppression de dette le bilan peut ne plus avoir de cvo)
                If Not _BilanCvo.HasCvo And _BilanCvo.DataState = DataState.Existing Then _BilanCvo.Delete()

                ' When IntegrerModificationBordereau or the Delete above left changes, ordinary
                ' PropertyChanged is raised; otherwise the KeepDatastate variant is raised for the
                ' same eleven names.
                If _BilanCvo.IsDirty Then
                    OnPropertyChanged(col)
                Else
                    OnPropertyChangedWithKeepDatastate(col)
                End If
            End If
        End Sub

        Private Sub LoadRelatedEnvois()
            If Not _Loaded_Envois Then
                ' Only Envois and HasEnvois are announced, because HasEnvois is derived from the
                ' count of the collection.
                OnPropertyChanging("Envois", "HasEnvois")

                If _Envois IsNot Nothing Then RemoveHandler _Envois.ListChanged, AddressOf HandleSubCollectionsListChanged
                _Envois = BordereauTransDetteAtmEnvoiCollection.Load(Me)
                ' A Nothing result is replaced by an empty collection, so Envois, HasEnvois and
                ' the loop after an insert never see Nothing.
                If _Envois Is Nothing Then
                    _Envois = BordereauTransDetteAtmEnvoiCollection.NewInstance
                End If
                AddHandler _Envois.ListChanged, AddressOf HandleSubCollectionsListChanged

                _Loaded_Envois = True

                ' Loading the envois always uses the KeepDatastate variant, unlike the summary,
                ' which may raise ordinary notifications.
                OnPropertyChangedWithKeepDatastate("Envois", "HasEnvois")
            End If
        End Sub

        ''' <summary>
        ''' Besides loading and deserialization, this is the only writer of _DtValidation.
        ''' DateValidation and HasValidation are both announced because HasValidation is derived
        ''' from this field.
        ''' </summary>
        Private Sub SetDateValidation(ByVal value As Date)
            If Not Object.Equals(_DtValidation, value.Date) Then
                OnPropertyChanging("DateValidation", "HasValidation")
                _DtValidation = value
                OnPropertyChanged("DateValidation", "HasValidation")
            End If
        End Sub


        ''' <summary>
        ''' permet de valider le bordereau ATM avec la date du jour comme date de validation
        ''' </summary>
        Public Sub ValiderBordereauAtm()
            ' Refuses with a message if the bordereau is already validated. Otherwise it validates
            ' with today's date, with the time part removed.
            If _DtValidation <> Nothing Then
                UserMessage.MessageCritical("Action interdite", "Il n'est pas possible d'enregistrer la validation du bordereau ATM car celui-ci est déjà validé !")
                Exit Sub
            End If

            MajValidationBordereauATM(Date.Now.Date)
        End Sub

        ''' <summary>
        ''' permet d'ôter la validation de ce bordereau ATM
        ''' </summary>
        Public Sub OterValidationBordereauAtm()
            ' Refuses with a message if the bordereau is not validated. Otherwise it resets the
            ' date to Nothing, which is Date.MinValue.
            If _DtValidation = Nothing Then
                UserMessage.MessageCritical("Action interdite", "Il n'est pas possible d'ôter la validation du bordereau ATM car celui-ci n'est pas validé !")
                Exit Sub
            End If

            MajValidationBordereauATM(Nothing)
        End Sub

        ''' <summary>
        ''' The steps run in this order: set the date, reload the cotisations and rebuild the
        ''' summary, save the bordereau, then reload its row through the base Reload.
        ''' </summary>
        Private Sub MajValidationBordereauATM(ByVal dtValidation As Date)
            Me.SetDateValidation(dtValidation)
            CalculerTotaux()
            Me.SaveToDatabase()
            Me.Reload()
        End Sub

        Private Sub HandleSubCollectionsListChanged(sender As Object, e As ListChangedEventArgs)
            ' GetElementIsProcessingMajSync inspects the event. While it reports a sync in
            ' progress, changes are passed on with the KeepDatastate variant, or not passed on at
            ' all for envois.
            Dim processingMajSync As Boolean = GetElementIsProcessingMajSync(e)
            ' The identity tests compare against the current fields, so an event from a collection
            ' that has since been replaced matches none of the branches.
            If sender Is _Cotisations Then
                If processingMajSync Then
                    OnPropertyChangedWithKeepDatastate("Cotisations", "NombreCotisations")
                Else
                    OnPropertyChanged("Cotisations", "NombreCotisations")
                End If
            End If
            If sender Is _Factures Then
                If processingMajSync Then
                    OnPropertyChangedWithKeepDatastate("Factures")
                Else
                    OnPropertyChanged("Factures")
                End If
            End If
            If sender Is _Envois Then
                ' Changes to the envois raise only "Envois", not "HasEnvois", and nothing at all
                ' during a sync.
                If Not processingMajSync Then
                    OnPropertyChanged("Envois")
                End If
            End If
        End Sub
#End Region

#Region " Méthodes et fonctions statiques "

        ''' <summary>
        ''' Permet de récupérer une ligne de données 
        ''' </summary>
        ''' <param name="idBordereauTransDetteAtm">L'identifiant du bordereau de trasnfert de dettes ATM dont on veut récupérer les informations</param>
        Private Shared Function ReadData(ByVal idBordereauTransDetteAtm As Integer) As DataRow
            ' Returns the row for the key from the read procedure. Load treats a Nothing row as
            ' "not found".
            Return InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_TRANSFERT_DETTE_ATM_Id", _
                                                                New SqlParameter("@IdTransfertDetteAtm", idBordereauTransDetteAtm))
        End Function

        ''' <summary>
        ''' charge une instance de <see cref="BordereauTransDetteAtm"/> depuis la base de données
        ''' </summary>
        ''' <param name="idBordereauAtm">L'identifiant du bordereau ATM à charger</param>
        ''' <remarks>si l'identifiant transmis est inférieur ou égal à <b>0</b> la méthode retourne <b>Nothing</b></remarks>
        Public Shared Function Load(ByVal idBordereauAtm As Integer) As BordereauTransDetteAtm
            ' A key of 0 or below returns Nothing without a database call. A missing row also
            ' returns Nothing, so callers must handle Nothing either way.
            If idBordereauAtm <= 0 Then Return Nothing

            Dim row As DataRow = BordereauTransDetteAtm.ReadData(idBordereauAtm)
            If row Is Nothing Then Return Nothing
            ' Row position 1 is passed for this single-row load.
            Return New BordereauTransDetteAtm(row, 1)
        End Function

        ''' <summary>
        ''' permet de savoir si ce bordereau de transfert de dettes ATM est déjà rattaché à une cotisation 
        ''' ou à une facture
        ''' </summary>
        ''' <param name="bordTransDetteAtm">Le bordereau de transfert de dettes ATM devant être testé</param>
        Public Shared Function IsUsed(ByVal bordTransDetteAtm As BordereauTransDetteAtm) As Boolean
            ' A Nothing argument throws. The procedure's scalar is converted to Integer, and any
            ' value above 0 counts as "in use". EstUtilise always passes the current instance, so
            ' each call runs one query.
            If bordTransDetteAtm Is Nothing Then Throw New ArgumentNullException("bordTransDetteAtm")
            Return CInt(InterServicesDataWorker.NewInstance.ExecuteScalar(CommandType.StoredProcedure, _
                                                  "dbo.sp_getUsed_FAC_TRANSFERT_DETTE_ATM", _
                                                  New SqlParameter("@CdTransfertDetteAtm", bordTransDetteAtm.IdBordereauTransDetteAtm))) > 0
        End Function

#End Region

    End Class

End Namespace
