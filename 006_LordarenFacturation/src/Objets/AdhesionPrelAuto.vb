' Models one direct-debit authorisation that ties a tiers, an organisme and a prestation category
' to a set of bank details (RIB parts, IBAN, BIC) and a validity period, and stores it in SQL
' Server through stored procedures. Shared Load functions read one row and pass it to the private
' row constructor, and InternalSaveEntityToDatabase writes every column through a single procedure
' selected by a mode code. OnValidating runs field checks in a fixed order before any save and
' ends with a database overlap query (EstChevauchement). The Tiers object is loaded lazily from
' the stored identifier and cached behind a flag, which is reset whenever the identifier changes.
' Each change to a RIB part recomputes the IBAN, and the fast serializer writes fields in an order
' that the reader must repeat exactly.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization
Imports Microsoft.Data.SqlClient
Imports GallaTor
Imports GallaTor.Common
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.ComptaMuse.Objets
Imports Lordaren.Core.Objets
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

Namespace Objets

    ''' <summary>
    ''' Serializable in two ways: through the SerializationInfo constructor and GetObjectData, which
    ''' only forward to the base, and through the SerializationWriter/Reader overrides, which carry
    ''' this class's own fields. Copy delegates to the base CopyCore and casts the result back.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class AdhesionPrelAuto
        Inherits BaseLordarenUpdatableDataEntity
        Implements ICopyable(Of AdhesionPrelAuto)

        '=========================================================================
        ' CONSTRUCTORS

#Region " Constructors "

        ''' <summary>
        ''' Every string field starts as empty rather than Nothing, so the length checks, RibComplet
        ''' and CalculeIban can read them without null tests. Both dates stay at Date.MinValue,
        ''' which the whole class treats as "not set", and IsModele is cleared.
        ''' </summary>
        Public Sub New()
            MyBase.New(RegleAutorisationEntite.Creation, RegleAutorisationEntite.Modification, RegleAutorisationEntite.Modification, RegleAutorisationEntite.Modification)
            Me._CodeBanque = String.Empty
            Me._CodeGuichet = String.Empty
            Me._NumCompte = String.Empty
            Me._CleRib = String.Empty
            Me._NomBanque = String.Empty
            Me._Observations = String.Empty
            Me._Iban = String.Empty
            Me._Bic = String.Empty
            ' IsModele goes through both serializers but is neither read from nor written to the
            ' database here.
            Me.IsModele = False
        End Sub

#Region " Constructors "

        ''' <summary>
        ''' Every Load call reaches this constructor with rowPosition 1. The row and position are
        ''' handed to the base constructor along with the same four authorisation rules used by the
        ''' parameterless constructor.
        ''' </summary>
        Private Sub New(dRow As DataRow, rowPosition As Integer)
            ' Constructeur utilisé par la méthode Load pour charger un objet depuis la DB.
            MyBase.New(RegleAutorisationEntite.Creation, RegleAutorisationEntite.Modification, RegleAutorisationEntite.Modification, RegleAutorisationEntite.Modification, dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Only the organisme is set, so the category code is still empty and CategoriePrestation
        ''' returns Nothing until a category is assigned; validation rejects the entity until then.
        ''' </summary>
        Public Sub New(orga As Organisme)
            ' Pour la création initiale
            Me.New()

            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            MyBase.Organisme = orga
        End Sub

        ''' <summary>
        ''' Only the category's IdCategorie is kept. The CategoriePrestation property looks the
        ''' category up again on each read, using the organisme set here together with this code.
        ''' </summary>
        Public Sub New(orga As Organisme, cat As CategoriePrestation)
            ' Pour la création initiale
            Me.New()

            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            If cat Is Nothing Then Throw New ArgumentNullException("cat")
            MyBase.Organisme = orga
            Me._CdCategoriePrest = cat.IdCategorie
        End Sub

        ''' <summary>
        ''' The tiers is assigned through the NumeroTiers property rather than the field, so change
        ''' notifications fire and the cached Tiers is marked for reload.
        ''' </summary>
        Public Sub New(orga As Organisme, cat As CategoriePrestation, numeroTiers As IdentifiantTiers)
            ' Pour la création initiale
            Me.New(orga, cat)
            Me.NumeroTiers = numeroTiers
        End Sub

        ''' <summary>
        ''' Copies the model's tiers, period and bank details into a new entity under another
        ''' category, without copying IdAdhesion. Backing fields are written directly, so no
        ''' notifications are raised and CalculeIban does not run; the model's IBAN is taken as it
        ''' stands. The dates come through the model's public getters, so any time part is dropped,
        ''' and reading modele.NumeroTiers makes the model load its Tiers.
        ''' </summary>
        Public Sub New(modele As AdhesionPrelAuto, cat As CategoriePrestation)
            ' Pour la création initiale à partir d'un autre.
            Me.New()

            If modele Is Nothing Then Throw New ArgumentNullException("modele")
            If cat Is Nothing Then Throw New ArgumentNullException("cat")
            MyBase.Organisme = modele.Organisme
            Me._NumeroTiers = modele.NumeroTiers
            Me._CdCategoriePrest = cat.IdCategorie
            Me._DtDebAutorisation = modele.DateDebutAutorisation
            Me._DtFinAutorisation = modele.DateFinAutorisation
            Me._CodeBanque = modele.CodeBanque
            Me._CodeGuichet = modele.CodeGuichet
            Me._NumCompte = modele.NumCompte
            Me._CleRib = modele.CleRib
            Me._NomBanque = modele.NomBanque
            Me._Observations = modele.Observations
            Me._Iban = modele.Iban
            Me._Bic = modele.Bic
        End Sub

#End Region

#End Region

        '=========================================================================
        ' MEMBERS

#Region " Serialisation "

        ''' <summary>
        ''' Deserialization constructor required by ISerializable; all state is restored by the
        ''' base.
        ''' </summary>
        Private Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <exclude/>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <exclude/>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            ' The base data is written first, then this class's fields.
            ' InternalDeserializeOwnedData reads them back in exactly this order and with matching
            ' read methods, so any field added or moved must be changed in both places.
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            ' DataEntity.
            writer.WriteObject(Me._NumeroTiers)
            writer.WriteOptimized(Me._CdCategoriePrest)
            writer.WriteOptimized(Me._DtDebAutorisation)
            writer.WriteOptimized(Me._DtFinAutorisation)
            writer.WriteOptimized(Me._CodeBanque)
            writer.WriteOptimized(Me._CodeGuichet)
            writer.WriteOptimized(Me._NumCompte)
            writer.WriteOptimized(Me._CleRib)
            writer.WriteOptimized(Me._NomBanque)
            writer.WriteOptimized(Me._Observations)
            writer.WriteOptimized(Me._Iban)
            writer.WriteOptimized(Me._Bic)

            ' IsModele travels with the serialized object even though the database does not store
            ' it.
            writer.Write(Me.IsModele)

            ' Group.
            writer.Write(Me._LoadedTiers)
            ' The tiers cache and its loaded flag are serialized too, so a deserialized copy keeps
            ' the Tiers it already had and does not query the database again.
            writer.WriteObject(Me._Tiers)
        End Sub

        ''' <exclude/>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            ' DataEntity.
            With reader
                ' Reads mirror InternalSerializeOwnedData one for one: the tiers identifier as an
                ' object, the category code, both dates as optimized DateTimes, then the eight
                ' strings in the same order.
                Me._NumeroTiers = CType(reader.ReadObject, IdentifiantTiers)
                Me._CdCategoriePrest = reader.ReadOptimizedString
                Me._DtDebAutorisation = reader.ReadOptimizedDateTime
                Me._DtFinAutorisation = reader.ReadOptimizedDateTime
                Me._CodeBanque = reader.ReadOptimizedString
                Me._CodeGuichet = reader.ReadOptimizedString
                Me._NumCompte = reader.ReadOptimizedString
                Me._CleRib = reader.ReadOptimizedString
                Me._NomBanque = reader.ReadOptimizedString
                Me._Observations = reader.ReadOptimizedString
                Me._Iban = reader.ReadOptimizedString
                Me._Bic = reader.ReadOptimizedString

                Me.IsModele = .ReadBoolean

                ' Group.
                Me._LoadedTiers = .ReadBoolean
                ' After the flag, the cached Tiers is restored; with the flag true, LoadTiers will
                ' not overwrite it.
                Me._Tiers = CType(reader.ReadObject, Tiers)
            End With
        End Sub

#End Region

#Region " ICopyable Members "

        ''' <summary>
        ''' Shadows the base Copy so callers get a typed AdhesionPrelAuto. The cast succeeds only if
        ''' the base CopyCore returns an instance of the runtime type.
        ''' </summary>
        Public Shadows Function Copy() As AdhesionPrelAuto Implements ICopyable(Of AdhesionPrelAuto).Copy
            Return CType(MyBase.CopyCore(), AdhesionPrelAuto)
        End Function

#End Region

#Region " Abstract Members "

        ''' <exclude/>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Rereads the current key through the same stored procedure that Load(Integer)
                ' uses.
                Return AdhesionPrelAuto.ReadData(Me.IdAdhesion)
            End Get
        End Property

        ''' <exclude/>
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property

        ''' <exclude/>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            ' Fills every persisted field from a row returned by the get procedures. Column names
            ' must match those procedures' result sets.
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' DataEntity.
            Me.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdAdhesion")))
            Dim typeTiers As TypeTiersEnum = CType(dRow("TypeTiers"), TypeTiersEnum)
            ' A detenteur number enters the identifier only when the tiers type is Cheptel and the
            ' NumDetenteur column is not null. In every other case the two-argument
            ' IdentifiantTiers is used, so a detenteur stored for another type is ignored.
            Me._NumeroTiers = If(typeTiers = TypeTiersEnum.Cheptel And Not dRow.IsNull("NumDetenteur"), New IdentifiantTiers(dRow("NumeroTiers").ToString, typeTiers, dRow("NumDetenteur").ToString.Trim), New IdentifiantTiers(dRow("NumeroTiers").ToString, typeTiers))
            ' The organisme is kept as a code on the base; the Organisme property is resolved from
            ' it there.
            MyBase.CodeOrganisme = dRow("CdOrganisme").ToString
            Me._CdCategoriePrest = dRow("CdCatPrest").ToString
            Me._DtDebAutorisation = CDate(dRow("DtDebutAutorisation"))
            ' A null end date becomes Date.MinValue, which EstActif reports as an active,
            ' open-ended authorisation.
            Me._DtFinAutorisation = If(Not dRow.IsNull("DtFinAutorisation"), CDate(dRow("DtFinAutorisation")), Date.MinValue)
            Me._CodeBanque = dRow("CodeBanque").ToString.Trim
            Me._CodeGuichet = dRow("CodeGuichet").ToString.Trim
            Me._NumCompte = dRow("NumCompte").ToString.Trim
            Me._CleRib = dRow("CleRib").ToString.Trim
            Me._NomBanque = dRow("NomBanque").ToString.Trim
            ' Observations is the only bank-side text column checked for null before trimming; the
            ' other columns are trimmed through ToString as they come.
            Me._Observations = If(Not dRow.IsNull("Observations"), dRow("Observations").ToString.Trim, String.Empty)
            Me._Iban = dRow("Iban").ToString.Trim
            Me._Bic = dRow("Bic").ToString.Trim

            ' Group.
            Me._LoadedTiers = False
        End Sub

        ''' <summary>Sauvegarder en base cette entité métier</summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' InputOutput key parameter: on insert it is sent as DBNull so the procedure can
            ' create the key and return it; in other modes it carries the current IdAdhesion.
            Dim pIdAdhesion As New SqlParameter("@IdAdhesion", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdAdhesion))}
            ' One procedure handles every mode, chosen by the one-character @MODE. The fixed Char
            ' widths 5, 5, 11 and 2 match the exact lengths that OnValidating requires for the RIB
            ' parts. The tiers fields are read from the _NumeroTiers field, not the NumeroTiers
            ' getter, and the dates from the raw fields, so any time part on them is sent as well.
            Dim qr As QueryResult = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_ADH_PREL_AUTO",
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdAdhesion,
                New SqlParameter("@TypeTiers", SqlDbType.Int) With {.Value = FillParameter(CInt(Me._NumeroTiers.TypeTiers))},
                New SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(Me.CodeOrganisme)},
                New SqlParameter("@CdCatPrest", SqlDbType.VarChar, 5) With {.Value = FillParameter(Me._CdCategoriePrest)},
                New SqlParameter("@DtDebutAutorisation", SqlDbType.DateTime) With {.Value = FillParameter(Me._DtDebAutorisation)},
                New SqlParameter("@DtFinAutorisation", SqlDbType.DateTime) With {.Value = FillParameter(Me._DtFinAutorisation)},
                New SqlParameter("@CodeBanque", SqlDbType.Char, 5) With {.Value = FillParameter(Me._CodeBanque)},
                New SqlParameter("@CodeGuichet", SqlDbType.Char, 5) With {.Value = FillParameter(Me._CodeGuichet)},
                New SqlParameter("@NumCompte", SqlDbType.Char, 11) With {.Value = FillParameter(Me._NumCompte)},
                New SqlParameter("@CleRib", SqlDbType.Char, 2) With {.Value = FillParameter(Me._CleRib)},
                New SqlParameter("@NomBanque", SqlDbType.VarChar, 30) With {.Value = FillParameter(Me._NomBanque)},
                New SqlParameter("@Observations", SqlDbType.VarChar, 255) With {.Value = FillParameter(Me._Observations)},
                New SqlParameter("@NumDetenteur", SqlDbType.VarChar, 12) With {.Value = If(String.IsNullOrEmpty(Me._NumeroTiers.NumeroDetenteur), DBNull.Value, CObj(Me._NumeroTiers.NumeroDetenteur))},
                New SqlParameter("@Iban", SqlDbType.VarChar, 34) With {.Value = FillParameter(Me._Iban)},
                New SqlParameter("@Bic", SqlDbType.VarChar, 11) With {.Value = FillParameter(Me._Bic)},
                New SqlParameter("@NumeroTiers", SqlDbType.VarChar, 16) With {.Value = FillParameter(Me._NumeroTiers.Numero)})
            ' Only after a successful insert is the output key read back and installed as the
            ' primary key; a failed insert leaves the key unchanged.
            Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
            ' Sur une insertion, la procédure rend la clé créée.
            If success AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdAdhesion.Value))
            Return success
        End Function

        ''' <summary>
        ''' Runs the base checks first and skips all of its own checks when the entity is being
        ''' deleted. Each failure shows one warning, sets Validated to False and returns, so the
        ''' user sees only the first problem found. The local checks come before the overlap query,
        ''' so the database is hit only for entities that pass them all.
        ''' </summary>
        Protected Overrides Sub OnValidating(e As ValidatingEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            MyBase.OnValidating(e)

            If Me.DataState <> DataState.Delete Then
                ' Reading Tiers triggers the lazy load, so this check also catches an identifier
                ' that resolves to no tiers.
                If Me.Tiers Is Nothing OrElse Me.Tiers.NumeroTiers Is Nothing Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le tiers de cette autorisation de prélèvement automatique est obligatoire !")
                    e.Validated = False
                    Exit Sub
                End If
                ' For a Cheptel tiers the detenteur number is mandatory, because it is part of how
                ' the authorisation identifies the tiers and what is stored in @NumDetenteur.
                If Me.Tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel And String.IsNullOrEmpty(Me.Tiers.NumeroTiers.NumeroDetenteur) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le numéro de détenteur de cette autorisation de prélèvement automatique est obligatoire dans le cadre d'un cheptel !")
                    e.Validated = False
                    Exit Sub
                End If
                If Me.CategoriePrestation Is Nothing Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le catégorie de prestation de cette autorisation de prélèvement automatique est obligatoire !")
                    e.Validated = False
                    Exit Sub
                End If
                If String.IsNullOrEmpty(Me._CodeBanque) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code banque du Rib de cette autorisation de prélèvement automatique est obligatoire !")
                    e.Validated = False
                    Exit Sub
                End If
                ' Lengths are counted on the trimmed values that the setters store, and they match
                ' the fixed Char widths of the save parameters.
                If Me._CodeBanque.Length <> 5 Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code banque du Rib de cette autorisation de prélèvement automatique doit être constitué de 5 caractères !")
                    e.Validated = False
                    Exit Sub
                End If
                If String.IsNullOrEmpty(Me._CodeGuichet) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code guichet du Rib de cette autorisation de prélèvement automatique est obligatoire !")
                    e.Validated = False
                    Exit Sub
                End If
                If Me._CodeGuichet.Length <> 5 Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code guichet du Rib de cette autorisation de prélèvement automatique doit être constitué de 5 caractères !")
                    e.Validated = False
                    Exit Sub
                End If
                If String.IsNullOrEmpty(Me._NumCompte) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le numéro de compte du Rib de cette autorisation de prélèvement automatique est obligatoire !")
                    e.Validated = False
                    Exit Sub
                End If
                If Me._NumCompte.Length <> 11 Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le numéro de compte du Rib de cette autorisation de prélèvement automatique doit être constitué de 11 caractères !")
                    e.Validated = False
                    Exit Sub
                End If
                If String.IsNullOrEmpty(Me._CleRib) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La clé du Rib de cette autorisation de prélèvement automatique est obligatoire !")
                    e.Validated = False
                    Exit Sub
                End If
                If Me._CleRib.Length <> 2 Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La clé du Rib de cette autorisation de prélèvement automatique doit être constituée de 2 caractères !")
                    e.Validated = False
                    Exit Sub
                End If
                ' The RIB checksum runs only once all four parts are present with their exact
                ' lengths, so FinanceHelper.CheckRib always receives strings of 5, 5, 11 and 2
                ' characters.
                If Not FinanceHelper.CheckRib(Me._CodeBanque, Me._CodeGuichet, Me._NumCompte, Me._CleRib) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le Rib de cette autorisation de prélèvement automatique n'est pas valide !" & Environment.NewLine & "Vérifiez le chiffres que vous avez saisi.")
                    e.Validated = False
                    Exit Sub
                End If
                If String.IsNullOrEmpty(Me._NomBanque) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le nom de la banque du Rib de cette autorisation de prélèvement automatique est obligatoire !")
                    e.Validated = False
                    Exit Sub
                End If
                ' IBAN and BIC are checked only for presence. The IBAN is normally filled by
                ' CalculeIban, but a value set directly through the Iban property is accepted as
                ' it is.
                If String.IsNullOrEmpty(Me._Iban) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "L'IBAN de cette autorisation de prélèvement automatique est obligatoire !")
                    e.Validated = False
                    Exit Sub
                End If
                If String.IsNullOrEmpty(Me._Bic) Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le BIC de cette autorisation de prélèvement automatique est obligatoire !")
                    e.Validated = False
                    Exit Sub
                End If
                ' Date.MinValue is the "not set" marker, so it counts as a missing start date.
                If Me._DtDebAutorisation = Date.MinValue Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date de début de validité de cette autorisation de prélèvement automatique est obligatoire !")
                    e.Validated = False
                    Exit Sub
                End If
                If Me._DtDebAutorisation <> Date.MinValue Then
                    ' Only the date parts are compared, so a start date of today is accepted while
                    ' tomorrow is rejected.
                    If Me._DtDebAutorisation.Date > Date.Now.Date Then
                        UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La date de début de validité de cette autorisation ne peut être supérieure à la date du jour !")
                        e.Validated = False
                        Exit Sub
                    End If
                End If
                If Me._DtFinAutorisation <> Date.MinValue Then
                    ' The end must be strictly after the start, so a one-day authorisation whose
                    ' end equals its start is rejected. This comparison uses the full stored
                    ' values, time included, while the check against today uses dates only.
                    If Me._DtFinAutorisation <= Me._DtDebAutorisation Then
                        UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La date de fin de validité de cette autorisation de prélèvement automatique ne peut être inférieure ou égale à la date de début de validité !")
                        e.Validated = False
                        Exit Sub
                    End If
                    If Me._DtFinAutorisation.Date > Date.Now.Date Then
                        UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La date de fin de validité de cette autorisation ne peut être supérieure à la date du jour !")
                        e.Validated = False
                        Exit Sub
                    End If
                End If
                ' The start may not come before the tiers' activity start; if the tiers has no
                ' start date, MinValue makes this check always pass.
                If Me._DtDebAutorisation < Me.Tiers.DateDebutActivite Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La date de début de validité ({0}) de cette autorisation de prélèvement automatique ne peut être inférieure à la date de début d'activité du tiers rattaché ({1}) !", Me._DtDebAutorisation.ToShortDateString, Me.Tiers.DateDebutActivite.ToShortDateString)
                    e.Validated = False
                    Exit Sub
                End If
                ' An open-ended authorisation is refused when the tiers has an activity end date,
                ' but only when the entity has unsaved changes, so unchanged records loaded from
                ' the database still pass.
                If Me._DtFinAutorisation = Date.MinValue Then
                    If Me.Tiers.DateFinActivite <> Date.MinValue And Me.IsDirty Then
                        UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Une date de fin de validité doit être inscrite pour cette autorisation de prélèvement automatique car le tiers rattaché est en fin d'activité au {0} !", Me.Tiers.DateFinActivite.ToShortDateString)
                        e.Validated = False
                        Exit Sub
                    End If
                Else
                    ' With an end date set, it may not go past the tiers' activity end, and this
                    ' is checked only when the tiers has an end date.
                    If Me._DtFinAutorisation > Me.Tiers.DateFinActivite And Me.Tiers.DateFinActivite <> Date.MinValue Then
                        UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La date de fin de validité ({0}) de cette autorisation de prélèvement automatique ne peut être supérieur à la date de fin d'activité du tiers rattaché ({1}) !", Me._DtFinAutorisation.ToShortDateString, Me.Tiers.DateFinActivite.ToShortDateString)
                        e.Validated = False
                        Exit Sub
                    End If
                End If

                ' Last step: the database decides whether this period overlaps another
                ' authorisation for the same tiers, organisme and category. It is the final check,
                ' so no early return follows.
                Dim b As Boolean = EstChevauchement(Me)
                If b Then
                    UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La période de validité de cette autorisation de prélèvement automatique est incompatible avec les autres périodes de ce type d'autorisation de prélèvement automatique !")
                    e.Validated = False
                End If
            End If
        End Sub

        ''' <summary>
        ''' The business identity is the key formatted with invariant culture, so it reads the same
        ''' on every locale.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return Me.IdAdhesion.ToNumberInvariantString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Adhésion au prélèvement automatique"
            End Get
        End Property

#End Region

#Region " Own Members "

#Region " DataEntity members "
        ''' <summary>
        ''' The base stores the key as an object, and this property casts it to Integer.
        ''' </summary>
        Public ReadOnly Property IdAdhesion As Integer
            Get
                Return CInt(MyBase.DatabasePrimaryKeyValue)
            End Get
        End Property
        Public ReadOnly Property TiersUniqueId As String
            Get
                If Me.Tiers IsNot Nothing Then Return Me.Tiers.TiersUniqueId
                Return String.Empty
            End Get
        End Property
        Private _NumeroTiers As IdentifiantTiers
        ''' <summary>
        ''' The getter does not just return the field: it re-derives the identifier from the lazily
        ''' loaded Tiers and writes it back into _NumeroTiers on every read. If the lookup found no
        ''' tiers, a read therefore sets the field to Nothing.
        ''' </summary>
        Public Property NumeroTiers As IdentifiantTiers
            Get
                Me._NumeroTiers = If(Me.Tiers Is Nothing, Nothing, Me.Tiers.NumeroTiers)
                Return Me._NumeroTiers
            End Get
            Set(value As IdentifiantTiers)
                ' The setter compares with Object.Equals, so an identifier that IdentifiantTiers
                ' considers equal changes nothing and keeps the cached tiers.
                If Not Object.Equals(Me._NumeroTiers, value) Then
                    ' Every property derived from the tiers is announced as changing, because all
                    ' of them come from the Tiers that is about to be discarded.
                    MyBase.OnPropertyChanging("NumeroTiers", "Tiers", "TiersUniqueId", "CodeBellemex", "NumeroDetenteur", "Denomination", "FormattedNumeroTiers")

                    Me._LoadedTiers = False
                    ' Discarding the cached Tiers and clearing the flag makes the next Tiers read
                    ' load the tiers for the new identifier.
                    Me._Tiers = Nothing

                    Me._NumeroTiers = value

                    MyBase.OnPropertyChanged("NumeroTiers", "Tiers", "TiersUniqueId", "CodeBellemex", "NumeroDetenteur", "Denomination", "FormattedNumeroTiers")
                End If
            End Set
        End Property
        ''' <summary>
        ''' This property and the tiers-derived ones below return empty strings, not Nothing, when
        ''' no tiers resolves, so display bindings always get a string.
        ''' </summary>
        Public ReadOnly Property CodeBellemex As String
            Get
                If Me.Tiers IsNot Nothing Then Return Me.Tiers.CodeBellemex
                Return String.Empty
            End Get
        End Property
        ''' <summary>
        ''' Goes through the NumeroTiers getter, so reading it loads the tiers and returns the
        ''' identifier taken from it.
        ''' </summary>
        Public ReadOnly Property NumeroDetenteur As String
            Get
                If Me.NumeroTiers IsNot Nothing Then Return Me.NumeroTiers.NumeroDetenteur
                Return String.Empty
            End Get
        End Property
        Public ReadOnly Property Denomination As String
            Get
                If Me.Tiers IsNot Nothing Then Return Me.Tiers.Denomination
                Return String.Empty
            End Get
        End Property
        Public ReadOnly Property FormattedNumeroTiers As String
            Get
                If Me.Tiers IsNot Nothing Then Return Me.Tiers.FormattedNumeroTiers
                Return String.Empty
            End Get
        End Property
        Private _CdCategoriePrest As String
        Public ReadOnly Property CodeOrganisme As String
            Get
                Return MyBase.CodeOrganisme
            End Get
        End Property
        Public ReadOnly Property Organisme As Organisme
            Get
                Return MyBase.Organisme
            End Get
        End Property
        Public ReadOnly Property CodeCategoriePrestation As String
            Get
                Return Me._CdCategoriePrest
            End Get
        End Property
        ''' <summary>
        ''' Not cached: each read looks up the category from the current organisme and stored code,
        ''' and returns Nothing when there is no organisme.
        ''' </summary>
        Public Property CategoriePrestation As CategoriePrestation
            Get
                If Me.Organisme IsNot Nothing Then
                    Return CategoriePrestation.GetCategoriePrestation(Me.Organisme, Me._CdCategoriePrest)
                End If
                Return Nothing
            End Get
            Set(value As CategoriePrestation)
                ' Old and new values are compared by TextIdentifier, so assigning another instance
                ' of the same category raises nothing.
                Dim oldValue As String = If(Me.CategoriePrestation Is Nothing, String.Empty, Me.CategoriePrestation.TextIdentifier)
                Dim newValue As String = If(value Is Nothing, String.Empty, value.TextIdentifier)
                If Not Object.Equals(oldValue, newValue) Then
                    MyBase.OnPropertyChanging("CodeCategoriePrestation", "CategoriePrestation", "LibelleCategoriePrestation")

                    If value Is Nothing Then
                        MyBase.CodeOrganisme = String.Empty
                        Me._CdCategoriePrest = String.Empty
                    Else
                        ' Setting a category also replaces the base organisme code with the
                        ' category's own, so the entity's organisme follows the category;
                        ' assigning Nothing clears both codes.
                        MyBase.CodeOrganisme = value.CodeOrganisme
                        Me._CdCategoriePrest = value.IdCategorie
                    End If

                    MyBase.OnPropertyChanged("CodeCategoriePrestation", "CategoriePrestation", "LibelleCategoriePrestation")
                End If
            End Set
        End Property
        Public ReadOnly Property LibelleCategoriePrestation As String
            Get
                Dim cPrest As CategoriePrestation = Me.CategoriePrestation
                If cPrest IsNot Nothing Then
                    Return cPrest.LibelleCategorie
                End If
                Return String.Empty
            End Get
        End Property
        Private _DtDebAutorisation As Date
        ''' <summary>
        ''' The getter strips any time part, but the setter stores the value as given. For example,
        ''' a value set at 14:30 is read back as midnight of the same day, while the field keeps
        ''' 14:30, and that is what is saved and compared in validation.
        ''' </summary>
        Public Property DateDebutAutorisation As Date
            Get
                If Me._DtDebAutorisation <> Date.MinValue Then
                    Return Me._DtDebAutorisation.Date
                End If
                Return Date.MinValue
            End Get
            Set(value As Date)
                If Not Object.Equals(Me._DtDebAutorisation, value) Then
                    MyBase.OnPropertyChanging("DateDebutAutorisation")
                    Me._DtDebAutorisation = value
                    MyBase.OnPropertyChanged("DateDebutAutorisation")
                End If
            End Set
        End Property
        Private _DtFinAutorisation As Date
        Public Property DateFinAutorisation As Date
            Get
                If Me._DtFinAutorisation <> Date.MinValue Then
                    Return Me._DtFinAutorisation.Date
                End If
                Return Date.MinValue
            End Get
            Set(value As Date)
                If Not Object.Equals(Me._DtFinAutorisation, value) Then
                    ' EstActif is announced as well because it depends only on the end date.
                    MyBase.OnPropertyChanging("DateFinAutorisation", "EstActif")
                    Me._DtFinAutorisation = value
                    MyBase.OnPropertyChanged("DateFinAutorisation", "EstActif")
                End If
            End Set
        End Property
        Private _CodeBanque As String
        ''' <summary>
        ''' The comparison runs before trimming, so assigning " 12345" over "12345" still raises
        ''' change events and recomputes the IBAN, even though the stored value ends up the same.
        ''' </summary>
        Public Property CodeBanque As String
            Get
                Return Me._CodeBanque
            End Get
            Set(value As String)
                If Not Object.Equals(Me._CodeBanque, value) Then
                    MyBase.OnPropertyChanging("CodeBanque", "RibComplet", "Iban", "IbanFormatted")
                    If value IsNot Nothing Then value = value.Trim
                    Me._CodeBanque = value
                    ' Each RIB part change recomputes the IBAN, which in turn raises the Iban
                    ' events from inside this setter. While the RIB is incomplete the IBAN is
                    ' blanked, so an IBAN typed by hand is lost once any RIB part is edited.
                    Me.CalculeIban()
                    MyBase.OnPropertyChanged("CodeBanque", "RibComplet", "Iban", "IbanFormatted")
                End If
            End Set
        End Property
        Private _CodeGuichet As String
        Public Property CodeGuichet As String
            Get
                Return Me._CodeGuichet
            End Get
            Set(value As String)
                If Not Object.Equals(Me._CodeGuichet, value) Then
                    MyBase.OnPropertyChanging("CodeGuichet", "RibComplet", "Iban", "IbanFormatted")
                    If value IsNot Nothing Then value = value.Trim
                    Me._CodeGuichet = value
                    Me.CalculeIban()
                    MyBase.OnPropertyChanged("CodeGuichet", "RibComplet", "Iban", "IbanFormatted")
                End If
            End Set
        End Property
        Private _NumCompte As String
        Public Property NumCompte As String
            Get
                Return Me._NumCompte
            End Get
            Set(value As String)
                If Not Object.Equals(Me._NumCompte, value) Then
                    MyBase.OnPropertyChanging("NumCompte", "RibComplet", "Iban", "IbanFormatted")
                    If value IsNot Nothing Then value = value.Trim
                    Me._NumCompte = value
                    Me.CalculeIban()
                    MyBase.OnPropertyChanged("NumCompte", "RibComplet", "Iban", "IbanFormatted")
                End If
            End Set
        End Property
        Private _CleRib As String
        Public Property CleRib As String
            Get
                Return Me._CleRib
            End Get
            Set(value As String)
                If Not Object.Equals(Me._CleRib, value) Then
                    MyBase.OnPropertyChanging("CleRib", "RibComplet", "Iban", "IbanFormatted")
                    If value IsNot Nothing Then value = value.Trim
                    Me._CleRib = value
                    Me.CalculeIban()
                    MyBase.OnPropertyChanged("CleRib", "RibComplet", "Iban", "IbanFormatted")
                End If
            End Set
        End Property
        Private _NomBanque As String
        Public Property NomBanque As String
            Get
                Return Me._NomBanque
            End Get
            Set(value As String)
                If Not Object.Equals(Me._NomBanque, value) Then
                    MyBase.OnPropertyChanging("NomBanque")
                    If value IsNot Nothing Then value = value.Trim
                    Me._NomBanque = value
                    MyBase.OnPropertyChanged("NomBanque")
                End If
            End Set
        End Property
        Private _Observations As String
        ''' <summary>
        ''' Unlike the bank fields, Observations is stored untrimmed here, although loading from the
        ''' database trims it.
        ''' </summary>
        Public Property Observations As String
            Get
                Return Me._Observations
            End Get
            Set(value As String)
                If Not Object.Equals(Me._Observations, value) Then
                    MyBase.OnPropertyChanging("Observations")
                    Me._Observations = value
                    MyBase.OnPropertyChanged("Observations")
                End If
            End Set
        End Property
        Private _Iban As String
        ''' <summary>
        ''' A direct assignment is taken as it is, without trimming or validation, and RIB part
        ''' setters or CalculeIban overwrite it later.
        ''' </summary>
        Public Property Iban As String
            Get
                Return Me._Iban
            End Get
            Set(value As String)
                If Not Object.Equals(Me._Iban, value) Then
                    MyBase.OnPropertyChanging("Iban", "IbanFormatted")
                    Me._Iban = value
                    MyBase.OnPropertyChanged("Iban", "IbanFormatted")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Splits the IBAN into groups of four characters separated by single spaces. For example,
        ''' "ABCDEFGHIJ" becomes "ABCD EFGH IJ", and "ABCDEFGH" gives "ABCD EFGH", with the trailing
        ''' space removed by Trim.
        ''' </summary>
        Public ReadOnly Property IbanFormatted As String
            Get
                If String.IsNullOrEmpty(Me._Iban) Then Return String.Empty
                Dim sb As New Text.StringBuilder
                Dim tmp As New Text.StringBuilder
                For Each element As Char In Me._Iban.ToCharArray
                    tmp.Append(element)
                    If tmp.Length = 4 Then
                        sb.Append(tmp.ToString & " ")
                        tmp.Clear()
                    End If
                Next
                sb.Append(tmp.ToString)
                Return sb.ToString.Trim
            End Get
        End Property
        Private _Bic As String
        Public Property Bic As String
            Get
                Return Me._Bic
            End Get
            Set(value As String)
                If Not Object.Equals(Me._Bic, value) Then
                    MyBase.OnPropertyChanging("Bic")
                    Me._Bic = value
                    MyBase.OnPropertyChanged("Bic")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Returns empty unless all four parts are present with lengths of exactly 5, 5, 11 and 2.
        ''' Otherwise they are joined by single spaces into a 26-character string. CalculeIban uses
        ''' this empty result as its test for "RIB not complete".
        ''' </summary>
        Public ReadOnly Property RibComplet As String
            Get
                If String.IsNullOrEmpty(Me._CodeBanque) Then Return String.Empty
                If String.IsNullOrEmpty(Me._CodeGuichet) Then Return String.Empty
                If String.IsNullOrEmpty(Me._NumCompte) Then Return String.Empty
                If String.IsNullOrEmpty(Me._CleRib) Then Return String.Empty

                If Me._CodeBanque.Trim.Length <> 5 Then Return String.Empty
                If Me._CodeGuichet.Trim.Length <> 5 Then Return String.Empty
                If Me._NumCompte.Trim.Length <> 11 Then Return String.Empty
                If Me._CleRib.Trim.Length <> 2 Then Return String.Empty

                Return Me._CodeBanque & " " & Me._CodeGuichet & " " & Me._NumCompte & " " & Me._CleRib
            End Get
        End Property
#End Region

#Region "Divers"
        ''' <summary>
        ''' The flag separates "not yet looked up" from "looked up and not found", so a missing
        ''' tiers is not queried again on every Tiers read.
        ''' </summary>
        Private _LoadedTiers As Boolean
        Private _Tiers As Tiers
        ' Group members.
        Public ReadOnly Property Tiers As Tiers
            Get
                LoadTiers()
                Return Me._Tiers
            End Get
        End Property

        ''' <summary>
        ''' Active means only that no end date is stored. The start date and today's date play no
        ''' part.
        ''' </summary>
        Public ReadOnly Property EstActif As Boolean
            Get
                Return Me._DtFinAutorisation = Date.MinValue
            End Get
        End Property

        Private _IsModele As Boolean
        ''' <summary>
        ''' A plain flag with no change notification, and it is not persisted to the database.
        ''' </summary>
        Public Property IsModele As Boolean
            Get
                Return Me._IsModele
            End Get
            Set(ByVal value As Boolean)
                Me._IsModele = value
            End Set
        End Property

        ''' <summary>
        ''' Returns Nothing when there is no accounting context or no tiers. Both operands of Or are
        ''' evaluated, so the tiers is loaded even when Comptabilite is missing. Otherwise a RibMuse
        ''' is built from the tiers, the current IBAN and the literal "PR" that GetLigneRibMuse also
        ''' writes.
        ''' </summary>
        Public ReadOnly Property RibSepaMuse As RibMuse
            Get
                If MyBase.Comptabilite Is Nothing Or Me.Tiers Is Nothing Then
                    Return Nothing
                Else
                    Return RibMuse.LoadForInitSepa(MyBase.Comptabilite, Me.Tiers, Me.Iban, "PR")
                End If
            End Get
        End Property
#End Region
#End Region

#Region " Methods "

        ''' <summary>
        ''' Loads at most once per identifier. It reads the backing field, not the NumeroTiers
        ''' getter, because that getter itself depends on Tiers. The flag is cleared only by the
        ''' NumeroTiers setter and by FillEntityFromDataRow.
        ''' </summary>
        Private Sub LoadTiers()
            If Not Me._LoadedTiers Then
                If Me._NumeroTiers Is Nothing Then
                    Me._Tiers = Nothing
                Else
                    Me._Tiers = Tiers.LoadTiers(Me._NumeroTiers)
                End If
                Me._LoadedTiers = True
            End If
        End Sub

        ''' <summary>
        ''' Same line with the RIB sequence number set to 1.
        ''' </summary>
        Public Function GetLigneRibMuse() As String
            Return Me.GetLigneRibMuse(1)
        End Function

        ''' <summary>
        ''' Builds one fixed-width text line by putting fields one after another in a fixed order:
        ''' fixed literals, the tiers' CodeBellemex, the RIB sequence number as a 4-digit string,
        ''' the four RIB parts, the bank name, the tiers' short denomination, then blank space
        ''' blocks. Each value goes through ToLimitedString with its width and a space fill, and the
        ''' declared widths add up to 190 characters. Consumers read fields by position, so widths
        ''' and order must not change. A Tiers must resolve, since DenominationCourte is read from
        ''' it.
        ''' </summary>
        Public Function GetLigneRibMuse(ByVal numRib As Integer) As String
            Dim sb As New Text.StringBuilder

            sb.Append("00001".ToLimitedString(5, " "c))
            sb.Append("")
            sb.Append("M".ToLimitedString(1, " "c))
            sb.Append("")
            sb.Append(Me.CodeBellemex.ToLimitedString(15, " "c))
            sb.Append("")
            sb.Append(numRib.ToNumberFixedString(4))
            sb.Append("")
            sb.Append("A".ToLimitedString(1, " "c))
            sb.Append("")
            sb.Append("R".ToLimitedString(1, " "c))
            sb.Append("")
            sb.Append("PR".ToLimitedString(2, " "c))
            sb.Append("")
            sb.Append("000".ToLimitedString(3, " "c))
            sb.Append("")
            sb.Append("00".ToLimitedString(2, " "c))
            sb.Append("")
            sb.Append(Me.CodeBanque.ToLimitedString(5, " "c))
            sb.Append("")
            sb.Append(Me.CodeGuichet.ToLimitedString(5, " "c))
            sb.Append("")
            sb.Append(Me.NomBanque.ToLimitedString(30, " "c))
            sb.Append("")
            sb.Append(Me.NumCompte.ToLimitedString(11, " "c))
            sb.Append("")
            sb.Append(Me.CleRib.ToLimitedString(2, " "c))
            sb.Append("")
            sb.Append(Me.Tiers.DenominationCourte.ToLimitedString(30, " "c))
            sb.Append("")
            sb.Append(" "c, 60)
            sb.Append("")
            sb.Append(" "c, 1)
            sb.Append("")
            sb.Append(" "c, 6)
            sb.Append("")
            sb.Append(" "c, 6)
            sb.Append("")

            Return sb.ToString
        End Function

        ''' <summary>
        ''' Resets the tiers, period and bank details through the public setters, so change
        ''' notifications fire and CalculeIban runs as each RIB part empties. Organisme, category,
        ''' key and IsModele are left untouched.
        ''' </summary>
        Public Sub ClearData()
            Me.NumeroTiers = Nothing
            Me.DateDebutAutorisation = Date.MinValue
            Me.DateFinAutorisation = Date.MinValue
            Me.CodeBanque = String.Empty
            Me.CodeGuichet = String.Empty
            Me.NumCompte = String.Empty
            Me.CleRib = String.Empty
            Me.NomBanque = String.Empty
            Me.Observations = String.Empty
            Me.Iban = String.Empty
            Me.Bic = String.Empty
        End Sub

        ''' <summary>
        ''' Copies a model's data into this entity through the setters. The tiers is reassigned only
        ''' when the unique ids differ, which keeps the cached Tiers otherwise. The Iban is assigned
        ''' after the RIB parts, so the model's IBAN replaces the one CalculeIban just computed.
        ''' </summary>
        Public Sub SetDataFromModele(ByVal modele As AdhesionPrelAuto)
            If modele Is Nothing Then Throw New ArgumentNullException("modele")
            With modele
                If Me.TiersUniqueId <> .TiersUniqueId Then Me.NumeroTiers = .NumeroTiers
                Me.DateDebutAutorisation = .DateDebutAutorisation
                Me.DateFinAutorisation = .DateFinAutorisation
                Me.CodeBanque = .CodeBanque
                Me.CodeGuichet = .CodeGuichet
                Me.NumCompte = .NumCompte
                Me.CleRib = .CleRib
                Me.NomBanque = .NomBanque
                Me.Observations = .Observations
                Me.Iban = .Iban
                Me.Bic = .Bic
            End With
        End Sub

        ''' <summary>
        ''' True when the other authorisation has the same tiers, period and bank details.
        ''' Observations, category and organisme are not compared. Dates are compared through the
        ''' getters, so only the date parts count.
        ''' </summary>
        Public Function IsSameGroupe(ByVal other As AdhesionPrelAuto) As Boolean
            If other Is Nothing Then Throw New ArgumentNullException("other")
            With other
                If Me.TiersUniqueId <> .TiersUniqueId Then Return False
                If Me.DateDebutAutorisation <> .DateDebutAutorisation Then Return False
                If Me.DateFinAutorisation <> .DateFinAutorisation Then Return False
                If Me.CodeBanque <> .CodeBanque Then Return False
                If Me.CodeGuichet <> .CodeGuichet Then Return False
                If Me.NumCompte <> .NumCompte Then Return False
                If Me.CleRib <> .CleRib Then Return False
                If Me.NomBanque <> .NomBanque Then Return False
                If Me.Iban <> .Iban Then Return False
                If Me.Bic <> .Bic Then Return False
            End With
            Return True
        End Function

        Public Sub CalculeIban()
            ' An incomplete RIB (see RibComplet) clears the IBAN without calling the converter.
            If String.IsNullOrEmpty(Me.RibComplet) Then
                Me.Iban = String.Empty
                Exit Sub
            End If

            Try
                ' The conversion gets the four stored parts as they are. FinanceHelper.CheckRib is
                ' not called first, so the checksum is not checked here.
                Me.Iban = FinanceHelper.ConvertirRibVersIban(Me._CodeBanque, Me._CodeGuichet, Me._NumCompte, Me._CleRib)
            Catch ex As System.InvalidOperationException
                Me.Iban = String.Empty
                UserMessage.MessageCritical("Erreur de conversion RIB en IBAN", ex.Message)
            End Try
        End Sub
#End Region

        '=========================================================================
        ' SHARED METHODS

        Private Shared Function ReadData(ByVal idAdhesion As Integer) As DataRow
            ' Shared read by key used by Load and ReloadDataRow; it returns whatever row
            ' GetDataRow produces for that id.
            Dim oDb As SqlServerWorker = InterServicesDataWorker.NewInstance
            Return oDb.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_ADH_PREL_AUTO_Id",
                                       New SqlParameter("@IdAdhesion", idAdhesion))
        End Function

        Public Shared Function Load(ByVal idAdhesion As Integer) As AdhesionPrelAuto
            ' Zero or negative ids return Nothing without querying the database, so an unsaved
            ' entity's id never reaches the procedure through this path.
            If idAdhesion <= 0 Then Return Nothing
            Dim dRow As DataRow = AdhesionPrelAuto.ReadData(idAdhesion)
            Return If(dRow Is Nothing, Nothing, New AdhesionPrelAuto(dRow, 1))
        End Function

        ''' <summary>
        ''' Finds the authorisation for a tiers and category that applies on a given date. In VB, dt
        ''' = Nothing compares against the default Date, so passing Date.MinValue raises
        ''' ArgumentNullException.
        ''' </summary>
        Public Shared Function Load(ByVal numeroTiers As IdentifiantTiers, ByVal catPrest As CategoriePrestation, ByVal dt As Date) As AdhesionPrelAuto
            If numeroTiers Is Nothing Then Throw New ArgumentNullException("numeroTiers")
            If catPrest Is Nothing Then Throw New ArgumentNullException("catPrest")
            If dt = Nothing Then Throw New ArgumentNullException("dt")

            Dim paramNumDetenteur As New SqlParameter("@NumDetenteur", SqlDbType.VarChar, 12)
            ' @NumDetenteur is sent as DBNull unless the tiers is Cheptel and has a detenteur
            ' number; only that case sends the number.
            If (String.IsNullOrEmpty(numeroTiers.NumeroDetenteur) Or numeroTiers.TypeTiers <> TypeTiersEnum.Cheptel) Then
                paramNumDetenteur.Value = DBNull.Value
            Else
                If String.IsNullOrEmpty(numeroTiers.NumeroDetenteur) And numeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
                    Throw New InvalidOperationException("Pour un identifiant de tiers de type <Cheptel>, le numéro de détenteur doit être renseigné pour la recherche d'autorisations de prélèvement.")
                End If
                paramNumDetenteur.Value = numeroTiers.NumeroDetenteur
            End If

            Dim oDb As SqlServerWorker = InterServicesDataWorker.NewInstance
            ' The organisme code comes from the category, not from a separate argument, so the
            ' search covers the category's own organisme.
            Dim dRow As DataRow = oDb.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_ADH_PREL_AUTO_TiersOrgaCatDt",
                                       (New SqlParameter("@TypeTiers", numeroTiers.TypeTiers)),
                                       (New SqlParameter("@NumeroTiers", numeroTiers.Numero)),
                                        paramNumDetenteur,
                                       (New SqlParameter("@CdOrganisme", catPrest.CodeOrganisme)),
                                       (New SqlParameter("@CdCatPrest", catPrest.IdCategorie)),
                                       (New SqlParameter("@DtRecherche", dt)))
            ' Returns Nothing when no row matches the date.
            If Not dRow Is Nothing Then Return New AdhesionPrelAuto(dRow, 1)
            Return Nothing
        End Function

        Public Shared Function GetCount(ByVal numeroTiers As IdentifiantTiers, ByVal catPrest As CategoriePrestation, ByVal dt As Date, ByVal includeSpecialAll As Boolean) As Integer
            If numeroTiers Is Nothing Then Throw New ArgumentNullException("numeroTiers")
            If catPrest Is Nothing Then Throw New ArgumentNullException("catPrest")
            If dt = Nothing Then Throw New ArgumentNullException("dt")

            Dim paramNumDetenteur As New SqlParameter("@NumDetenteur", SqlDbType.VarChar, 12)
            If (String.IsNullOrEmpty(numeroTiers.NumeroDetenteur) Or numeroTiers.TypeTiers <> TypeTiersEnum.Cheptel) Then
                paramNumDetenteur.Value = DBNull.Value
            Else
                If String.IsNullOrEmpty(numeroTiers.NumeroDetenteur) And numeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
                    Throw New InvalidOperationException("Pour un identifiant de tiers de type <Cheptel>, le numéro de détenteur doit être renseigné pour la recherche d'autorisations de prélèvement.")
                End If
                paramNumDetenteur.Value = numeroTiers.NumeroDetenteur
            End If

            Dim oDb As SqlServerWorker = InterServicesDataWorker.NewInstance
            Dim result As Object = oDb.ExecuteScalar(CommandType.StoredProcedure, "dbo.sp_getCount_FAC_ADH_PREL_AUTO_TiersOrgaCatDt",
                                       (New SqlParameter("@TypeTiers", numeroTiers.TypeTiers)),
                                       (New SqlParameter("@NumeroTiers", numeroTiers.Numero)),
                                        paramNumDetenteur,
                                       (New SqlParameter("@CdOrganisme", catPrest.CodeOrganisme)),
                                       (New SqlParameter("@CdCatPrest", catPrest.IdCategorie)),
                                       (New SqlParameter("@DtRecherche", dt)),
                                       (New SqlParameter("@IncludeSpecial_ALL", includeSpecialAll)))
            ' DirectCast succeeds only when the procedure returns a boxed Integer. A Nothing
            ' scalar counts as zero.
            If Not result Is Nothing Then Return DirectCast(result, Integer)
            Return 0
        End Function

        ''' <summary>
        ''' Asks the database how many other periods conflict with this entity's period; any count
        ''' above zero counts as overlap. Called by OnValidating as its final check.
        ''' </summary>
        Public Shared Function EstChevauchement(adhPrelAuto As AdhesionPrelAuto) As Boolean
            If adhPrelAuto Is Nothing Then Throw New ArgumentNullException("adhPrelAuto")

            Dim paramIdAdhesion As New SqlParameter("@IdAdhesion", SqlDbType.Int)
            Dim paramTypeTiers As New SqlParameter("@TypeTiers", SqlDbType.Int)
            Dim paramNumeroTiers As New SqlParameter("@NumeroTiers", SqlDbType.VarChar, 16)
            Dim paramCdOrganisme As New SqlParameter("@CdOrganisme", SqlDbType.Char, 5)
            Dim paramCdCatPrest As New SqlParameter("@CdCatPrest", SqlDbType.VarChar, 5)
            Dim paramDtDebAutorisation As New SqlParameter("@DtDebAutorisation", SqlDbType.DateTime)
            Dim paramDtFinAutorisation As New SqlParameter("@DtFinAutorisation", SqlDbType.DateTime)

            Dim oDb As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            ' The entity's own IdAdhesion is sent with the rest, so the procedure knows which
            ' record is being checked.
            paramIdAdhesion.Value = SqlServerWorker.FillParameter(adhPrelAuto.IdAdhesion)
            ' NumeroTiers is read through its getter, which re-derives it from the loaded Tiers;
            ' OnValidating has already made sure that Tiers exists before calling here.
            paramTypeTiers.Value = SqlServerWorker.FillParameter(CInt(adhPrelAuto.NumeroTiers.TypeTiers))
            paramNumeroTiers.Value = SqlServerWorker.FillParameter(adhPrelAuto.NumeroTiers.Numero)
            paramCdOrganisme.Value = SqlServerWorker.FillParameter(adhPrelAuto.CodeOrganisme)
            paramCdCatPrest.Value = SqlServerWorker.FillParameter(adhPrelAuto.CodeCategoriePrestation)
            ' Dates come through the public getters, so the time part is dropped here, unlike the
            ' save, which sends the raw fields.
            paramDtDebAutorisation.Value = SqlServerWorker.FillParameter(adhPrelAuto.DateDebutAutorisation)
            paramDtFinAutorisation.Value = SqlServerWorker.FillParameter(adhPrelAuto.DateFinAutorisation)

            ' The scalar is converted with CInt and compared with zero, so any positive count
            ' makes this return True.
            Dim result As Integer = CInt(oDb.ExecuteScalar(CommandType.StoredProcedure, "dbo.sp_getchevauchement_FAC_ADH_PREL_AUTO", paramIdAdhesion, paramTypeTiers, paramNumeroTiers, paramCdOrganisme, paramCdCatPrest, paramDtDebAutorisation, paramDtFinAutorisation))
            Return result > 0
        End Function

    End Class

End Namespace
