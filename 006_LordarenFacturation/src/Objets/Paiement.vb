' Holds one payment record as an updatable entity and moves it between the database, the UI and
' the fast serializer. Load and ReloadDataRow read a row through a stored procedure,
' FillEntityFromDataRow maps it into the private fields, the setters raise change notifications
' and drop cached related objects, OnValidating rejects inconsistent field combinations with a
' user warning, and InternalSaveEntityToDatabase writes the fields back through another procedure.
' Missing values are held as sentinels (Date.MinValue, empty string, 0) that the Has* properties
' test. The invoice, its articles and the bordereau are loaded on first access and cached behind
' Loaded flags. Both type labels are derived from the type codes by MajLibellePaiement, which must
' run whenever either code changes.
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports Lordaren.InterServices.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports GallaTor.Extensions

Namespace Objets
<Serializable()> _
Public NotInheritable Class Paiement
    Inherits SqlServerUpdatableDataEntity
    Implements ICopyable(Of Paiement)

#Region "Fields"
    'Objet métier "Paiement" (associé à la table sql "FAC_PAIEMENT")
    Private _CdFacture As Integer
    ''' <summary>
    ''' Date.MinValue means no payment date; HasPaiement and the checks in OnValidating test for
    ''' that value.
    ''' </summary>
    Private _DtPaiement As Date
    Private _MontantPaye As Decimal
    Private _CdTypePaiement As String
    ''' <summary>
    ''' Derived label that is never read from the row; MajLibellePaiement recomputes it from
    ''' _CdTypePaiement.
    ''' </summary>
    Private _LibTypePaiement As String
    ''' <summary>
    ''' Date.MinValue means not validated; HasValidation and the validation rules rely on this
    ''' sentinel.
    ''' </summary>
    Private _DtValidation As Date
    Private _CdTypeValidation As String
    Private _LibTypeValidation As String
    ''' <summary>
    ''' 0 stands for no bordereau: HasBordereau is then False and the save sends NULL.
    ''' </summary>
    Private _CdBordereau As Integer
    Private _Detail As String
    Private _EstAutomatique As Boolean
    Private _Origine As String
    ''' <summary>
    ''' Date.MinValue means no incident; OnValidating allows another value only when the origin is
    ''' SERV.
    ''' </summary>
    Private _DtConstatIncidentPaiement As Date
    'Objets liés
    Private _Loaded_Facture As Boolean
    ''' <summary>
    ''' The cached invoice is meaningful only while _Loaded_Facture is True; Nothing with the flag
    ''' set means the load already ran and found nothing.
    ''' </summary>
    Private _Facture As Facture
    Private _Loaded_FactureArticles As Boolean
    Private _FactureArticles As ArticleCollection
    Private _Loaded_Bordereau As Boolean
    Private _Bordereau As Bordereau
#End Region

#Region " Construction / Destruction de l'objet "
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Used by Load to build an entity from a fetched row, which Load always passes with position
    ''' 1.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub

    ''' <summary>
    ''' Deserialization constructor required by the ISerializable pattern; all the work is done by
    ''' the base.
    ''' </summary>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub
#End Region

#Region " Sérialisation de l'objet "
    ''' <summary>
    ''' The fields are written in a fixed order that InternalDeserializeOwnedData reads back one for
    ''' one, so any field added, removed or moved must change identically in both methods, or every
    ''' value after it is misread.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
        If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
        MyBase.InternalSerializeOwnedData(writer, context)

        writer.WriteOptimized(Me._CdFacture)
        writer.WriteOptimized(Me._DtPaiement)
        writer.WriteOptimized(Me._MontantPaye)
        writer.WriteOptimized(Me._CdTypePaiement)
        writer.WriteOptimized(Me._LibTypePaiement)
        writer.WriteOptimized(Me._DtValidation)
        writer.WriteOptimized(Me._CdTypeValidation)
        writer.WriteOptimized(Me._LibTypeValidation)
        writer.WriteOptimized(Me._CdBordereau)
        writer.WriteOptimized(Me._Detail)
        writer.Write(Me._EstAutomatique)
        writer.WriteOptimized(Me._Origine)
        writer.WriteOptimized(Me._DtConstatIncidentPaiement)
        ' The Loaded flags and cached related objects are serialized too, so a deserialized entity
        ' keeps whatever had already been loaded.
        writer.Write(Me._Loaded_Facture)
        writer.WriteObject(Me._Facture)
        writer.Write(Me._Loaded_FactureArticles)
        writer.WriteObject(Me._FactureArticles)
        writer.Write(Me._Loaded_Bordereau)
        writer.WriteObject(Me._Bordereau)
    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
        If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader
            ' Each read must match its write: WriteOptimized on an Integer pairs with
            ' ReadOptimizedInt32, a plain Write on a Boolean with ReadBoolean.
            Me._CdFacture = .ReadOptimizedInt32()
            Me._DtPaiement = .ReadOptimizedDateTime()
            Me._MontantPaye = .ReadOptimizedDecimal()
            Me._CdTypePaiement = .ReadOptimizedString()
            Me._LibTypePaiement = .ReadOptimizedString()
            Me._DtValidation = .ReadOptimizedDateTime()
            Me._CdTypeValidation = .ReadOptimizedString()
            Me._LibTypeValidation = .ReadOptimizedString()
            Me._CdBordereau = .ReadOptimizedInt32()
            Me._Detail = .ReadOptimizedString()
            Me._EstAutomatique = .ReadBoolean()
            Me._Origine = .ReadOptimizedString()
            Me._DtConstatIncidentPaiement = .ReadOptimizedDateTime()
            Me._Loaded_Facture = .ReadBoolean()
            Me._Facture = DirectCast(.ReadObject(), Facture)
            Me._Loaded_FactureArticles = .ReadBoolean()
            Me._FactureArticles = DirectCast(.ReadObject(), ArticleCollection)
            Me._Loaded_Bordereau = .ReadBoolean()
            Me._Bordereau = DirectCast(.ReadObject(), Bordereau)
        End With
    End Sub
#End Region

#Region " Implémentation de l'interface ICopyable(Of Paiement) "
    ''' <summary>
    ''' Shadows the base Copy only to return a typed Paiement; the copy itself comes from the base
    ''' CopyCore.
    ''' </summary>
    Public Shadows Function Copy() As Paiement Implements ICopyable(Of Paiement).Copy
        Return DirectCast(MyBase.CopyCore, Paiement)
    End Function
#End Region

#Region " Implémentation des propriétés abstraites de BaseUpdatableDataEntity "
    ''' <summary>
    ''' Re-reads the current row by primary key through the same procedure that Load uses.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
        Get
            Return Paiement.ReadData(Me.IdPaiement)
        End Get
    End Property

    Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
        Get
            Return InterServicesDataWorker.NewInstance()
        End Get
    End Property
#End Region

#Region " Implémentation des méthodes abstraites de BaseUpdatableDataEntity "
    ''' <summary>
    ''' NULL columns become sentinels: the dates become Date.MinValue, the type codes and Detail
    ''' become empty strings, and CdBordereau becomes 0. IDPaiement, CdFacture, MontantPaye and
    ''' EstAutomatique are cast directly, and Origine goes through ToString, which gives an empty
    ''' string for DBNull.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

        'Indique que l'affichage de la propriété suivante doit être réinitialisée
        Me.OnPropertyChanging("HasValidation", "HasBordereau")

        'Chargement des propriétés depuis le DataRow
        MyBase.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IDPaiement")))
        Me._CdFacture = CInt(dRow("CdFacture"))
        Me._DtPaiement = If(dRow.IsNull("DtPaiement"), Date.MinValue, CDate(dRow("DtPaiement")))
        Me._MontantPaye = CDec(dRow("MontantPaye"))
        Me._CdTypePaiement = If(dRow.IsNull("CdTypePaiement"), String.Empty, dRow("CdTypePaiement").ToString)
        Me._DtValidation = If(dRow.IsNull("DtValidation"), Date.MinValue, CDate(dRow("DtValidation")))
        Me._CdTypeValidation = If(dRow.IsNull("CdTypeValidation"), String.Empty, dRow("CdTypeValidation").ToString)
        Me._CdBordereau = If(dRow.IsNull("CdBordereau"), 0, CInt(dRow("CdBordereau")))
        Me._Detail = If(dRow.IsNull("Detail"), String.Empty, dRow("Detail").ToString)
        Me._EstAutomatique = CBool(dRow("EstAutomatique"))
        Me._Origine = dRow("Origine").ToString()
        Me._DtConstatIncidentPaiement = If(dRow.IsNull("DtConstatIncidentPaiement"), Date.MinValue, CDate(dRow("DtConstatIncidentPaiement")))
        ' The labels are not columns of the row, so they are derived here, after both type codes
        ' have been assigned.
        Me.MajLibellePaiement()

        'Initialisation des objets "fils" n'ayant pas été chargés immédiatement
        Me._Loaded_Facture = False
        ' Clearing the flags is enough: each loader tests only its flag, so the stale cached
        ' objects are replaced on next access.
        Me._Loaded_FactureArticles = False
        Me._Loaded_Bordereau = False

        'Indique que l'affichage de la propriété suivante a changé
        Me.OnPropertyChanged("HasValidation", "HasBordereau")
    End Sub

    ''' <summary>
    ''' Les valeurs non renseignées repartent à NULL comme elles ont été lues : dates à
    ''' Date.MinValue, codes de type vides et bordereau à 0.
    ''' </summary>
    Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
        ' On insert the id is sent as NULL and the parameter is InputOutput so the procedure can
        ' return the new key; in other modes the current id identifies the row.
        Dim pIdPaiement As New Microsoft.Data.SqlClient.SqlParameter("@IdPaiement", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, CObj(DBNull.Value), CObj(Me.IdPaiement))}
        ' @MontantPaye is Decimal(8,2), so it fits at most six integer digits and two decimals,
        ' e.g. 123456.78. The type codes are single characters, and empty codes and a bordereau of
        ' 0 are sent explicitly as DBNull rather than through FillParameter.
        Dim qr = Me.ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_PAIEMENT",
                                    New Microsoft.Data.SqlClient.SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = Me.FillParameter(mode)},
                                    pIdPaiement,
                                    New Microsoft.Data.SqlClient.SqlParameter("@CdFacture", SqlDbType.Int) With {.Value = Me.FillParameter(Me._CdFacture)},
                                    New Microsoft.Data.SqlClient.SqlParameter("@DtPaiement", SqlDbType.DateTime) With {.Value = Me.FillParameter(Me._DtPaiement)},
                                    New Microsoft.Data.SqlClient.SqlParameter("@MontantPaye", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = Me.FillParameter(Me._MontantPaye)},
                                    New Microsoft.Data.SqlClient.SqlParameter("@CdTypePaiement", SqlDbType.Char, 1) With {.Value = If(String.IsNullOrEmpty(Me._CdTypePaiement), DBNull.Value, CObj(Me._CdTypePaiement))},
                                    New Microsoft.Data.SqlClient.SqlParameter("@DtValidation", SqlDbType.DateTime) With {.Value = Me.FillParameter(Me._DtValidation)},
                                    New Microsoft.Data.SqlClient.SqlParameter("@CdTypeValidation", SqlDbType.Char, 1) With {.Value = If(String.IsNullOrEmpty(Me._CdTypeValidation), DBNull.Value, CObj(Me._CdTypeValidation))},
                                    New Microsoft.Data.SqlClient.SqlParameter("@CdBordereau", SqlDbType.Int) With {.Value = If(Me._CdBordereau = 0, DBNull.Value, CObj(Me._CdBordereau))},
                                    New Microsoft.Data.SqlClient.SqlParameter("@Detail", SqlDbType.VarChar, 50) With {.Value = Me.FillParameter(Me._Detail)},
                                    New Microsoft.Data.SqlClient.SqlParameter("@EstAutomatique", SqlDbType.Bit) With {.Value = Me.FillParameter(Me._EstAutomatique)},
                                    New Microsoft.Data.SqlClient.SqlParameter("@Origine", SqlDbType.VarChar, 4) With {.Value = Me.FillParameter(Me._Origine)},
                                    New Microsoft.Data.SqlClient.SqlParameter("@DtConstatIncidentPaiement", SqlDbType.DateTime) With {.Value = Me.FillParameter(Me._DtConstatIncidentPaiement)})
        ' Success is decided by ProcessEntityWithUpdateResults from the query result, before any
        ' key is taken back.
        Dim success As Boolean = Me.ProcessEntityWithUpdateResults(qr)
        ' The new id is applied only for a successful insert that returned a value; otherwise the
        ' entity keeps its current key.
        If success AndAlso mode = ModeInsert AndAlso pIdPaiement.Value IsNot Nothing AndAlso pIdPaiement.Value IsNot DBNull.Value Then
            MyBase.SetObjectDatabasePrimaryKeyValue(CInt(pIdPaiement.Value))
        End If
        Return success
    End Function

    ''' <summary>
    ''' The base validation runs first, then the checks run in order. The first one that fails shows
    ''' a single warning, sets e.Validated to False and ends the method.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
        If (e Is Nothing) Then Throw New ArgumentNullException("e")
        MyBase.OnValidating(e)

        'Vérifications obligatoires
        If Me._CdFacture = 0 Then
            GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code de la facture rattachée est obligatoire !")
            e.Validated = False
            Exit Sub
        End If
        ' Zero is rejected for every type, so the sign checks further down only separate positive
        ' from negative.
        If Me._MontantPaye = 0 Then
            GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le montant payé doit être différent de zéro !")
            e.Validated = False
            Exit Sub
        End If
        If String.IsNullOrEmpty(Me._Origine) Then
            GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "L'origine du paiement doit être renseignée !")
            e.Validated = False
            Exit Sub
        End If
        ' With no validation date, the payment itself must be complete (date and type). With a
        ' validation date, only the validation type is required, so a validated row may have no
        ' payment date.
        If Me._DtValidation = Date.MinValue Then
            If Me._DtPaiement = Date.MinValue Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date de paiement est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
            If String.IsNullOrEmpty(Me._CdTypePaiement) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de paiement est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
        Else
            If String.IsNullOrEmpty(Me._CdTypeValidation) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un type de validation est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
        End If
        ' Together with the Else branch above, this keeps the validation date and type both set or
        ' both empty; e.g. a type with Date.MinValue as date is rejected here.
        If Not String.IsNullOrEmpty(Me._CdTypeValidation) AndAlso Me._DtValidation = Date.MinValue Then
            GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Une date de validation est obligatoire !")
            e.Validated = False
            Exit Sub
        End If
        ' A payment on a bordereau must be validated; e.g. CdBordereau 12 with no validation date
        ' is rejected even when the payment date and type are filled.
        If Me._CdBordereau <> 0 Then
            If Me._DtValidation = Date.MinValue Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Une date de validation est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
            If String.IsNullOrEmpty(Me._CdTypeValidation) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un type de validation est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
        End If

        'Vérifications spécifiques
        If Me.CodeTypePaiement = "Z" Then
            ' Type Z marks a reduction, as IsPaiementDiminution shows, and must be negative: -50
            ' passes and 50 is rejected, while for any other type -50 is rejected by the Else
            ' branch.
            If Me._MontantPaye > 0 Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le montant d'un paiement de diminution doit être inférieur à zéro !")
                e.Validated = False
                Exit Sub
            End If
        Else
            If Me._MontantPaye < 0 Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le montant d'un paiement doit être supérieur à zéro !")
                e.Validated = False
                Exit Sub
            End If
        End If
        ' And evaluates both operands; an incident date other than Date.MinValue is accepted only
        ' when Origine is exactly SERV.
        If Not Me.Origine = "SERV" And Me._DtConstatIncidentPaiement <> Date.MinValue Then
            GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Seul un paiement de type 'SERV' peut comporter une date d'incident de paiement !")
            e.Validated = False
            Exit Sub
        End If
    End Sub
#End Region

#Region " Identité de l'objet "
    ''' <summary>
    ''' The identity is the primary key rendered as an invariant number string.
    ''' </summary>
    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            Return Me.IdPaiement.ToNumberInvariantString
        End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Paiement"
        End Get
    End Property
#End Region

#Region " Propriétés de l'objet "
    ''' <summary>
    ''' Reads the base primary key, which FillEntityFromDataRow and a successful insert set.
    ''' </summary>
    Public ReadOnly Property IdPaiement() As Integer
        Get
            Return CInt(Me.DatabasePrimaryKeyValue)
        End Get
    End Property

    Public Property CodeFacture() As Integer
        Get
            Return Me._CdFacture
        End Get
        Set(value As Integer)
            ' Like every setter here, events are raised only on a real change. The invoice and
            ' article caches are dropped because both are loaded from _CdFacture.
            If Not Object.Equals(Me._CdFacture, value) Then
                Me.OnPropertyChanging("CodeFacture")
                Me._CdFacture = value
                'Invalidation des objets liés suite au changement de clé étrangère
                Me.InvalidateLoadedFacture()
                Me._Loaded_FactureArticles = False
                Me._FactureArticles = Nothing
                Me.OnPropertyChanged("CodeFacture")
            End If
        End Set
    End Property

    Public Property DatePaiement() As Date
        Get
            Return Me._DtPaiement
        End Get
        Set(value As Date)
            If Not Object.Equals(Me._DtPaiement, value) Then
                ' HasPaiement derives from this date, so its change is announced in the same
                ' events.
                Me.OnPropertyChanging("DatePaiement", "HasPaiement")
                Me._DtPaiement = value
                Me.OnPropertyChanged("DatePaiement", "HasPaiement")
            End If
        End Set
    End Property

    Public Property MontantPaye() As Decimal
        Get
            Return Me._MontantPaye
        End Get
        Set(value As Decimal)
            If Not Object.Equals(Me._MontantPaye, value) Then
                Me.OnPropertyChanging("MontantPaye")
                Me._MontantPaye = value
                Me.OnPropertyChanged("MontantPaye")
            End If
        End Set
    End Property

    Public Property CodeTypePaiement() As String
        Get
            Return Me._CdTypePaiement
        End Get
        Set(value As String)
            If Not Object.Equals(Me._CdTypePaiement, value) Then
                Me.OnPropertyChanging("CodeTypePaiement")
                Me._CdTypePaiement = value
                Me.OnPropertyChanged("CodeTypePaiement")
                ' The labels are recomputed after the code change is announced, so the label
                ' events follow the code events.
                Me.MajLibellePaiement()
            End If
        End Set
    End Property

    Public Property DateValidation() As Date
        Get
            Return Me._DtValidation
        End Get
        Set(value As Date)
            If Not Object.Equals(Me._DtValidation, value) Then
                Me.OnPropertyChanging("DateValidation", "HasValidation")
                Me._DtValidation = value
                Me.OnPropertyChanged("DateValidation", "HasValidation")
            End If
        End Set
    End Property

    Public Property CodeTypeValidation() As String
        Get
            Return Me._CdTypeValidation
        End Get
        Set(value As String)
            If Not Object.Equals(Me._CdTypeValidation, value) Then
                Me.OnPropertyChanging("CodeTypeValidation")
                Me._CdTypeValidation = value
                Me.OnPropertyChanged("CodeTypeValidation")
                ' The validation code is looked up in the same type dictionary as the payment
                ' code.
                Me.MajLibellePaiement()
            End If
        End Set
    End Property

    Public Property CodeBordereau() As Integer
        Get
            Return Me._CdBordereau
        End Get
        Set(value As Integer)
            If Not Object.Equals(Me._CdBordereau, value) Then
                ' HasBordereau is announced with the code, and the cached bordereau is discarded
                ' because it was loaded from the old code.
                Me.OnPropertyChanging("CodeBordereau", "HasBordereau")
                Me._CdBordereau = value
                'Invalidation des objets liés suite au changement de clé étrangère
                Me._Loaded_Bordereau = False
                Me._Bordereau = Nothing
                Me.OnPropertyChanged("CodeBordereau", "HasBordereau")
            End If
        End Set
    End Property

    Public Property Detail() As String
        Get
            Return Me._Detail
        End Get
        Set(value As String)
            If Not Object.Equals(Me._Detail, value) Then
                Me.OnPropertyChanging("Detail")
                Me._Detail = value
                Me.OnPropertyChanged("Detail")
            End If
        End Set
    End Property

    Public Property EstAutomatique() As Boolean
        Get
            Return Me._EstAutomatique
        End Get
        Set(value As Boolean)
            If Not Object.Equals(Me._EstAutomatique, value) Then
                Me.OnPropertyChanging("EstAutomatique")
                Me._EstAutomatique = value
                Me.OnPropertyChanged("EstAutomatique")
            End If
        End Set
    End Property

    Public Property Origine() As String
        Get
            Return Me._Origine
        End Get
        Set(value As String)
            If Not Object.Equals(Me._Origine, value) Then
                Me.OnPropertyChanging("Origine", "LibelleOrigine")
                Me._Origine = value
                Me.OnPropertyChanged("Origine", "LibelleOrigine")
            End If
        End Set
    End Property

    Public ReadOnly Property LibelleOrigine() As String
        Get
            ' The dictionary is consulted on every read; a code it does not contain yields the
            ' marker text instead of a failed lookup.
            Dim d As OriginePaiementDictionary = OriginePaiementDictionary.NewInstance
            If Not d.ContainsKey(Me._Origine) Then
                Return "# ERROR #"
            End If
            Return d(Me._Origine).LibRef
        End Get
    End Property

    Public Property DateConstatIncidentPaiement() As Date
        Get
            Return Me._DtConstatIncidentPaiement
        End Get
        Set(value As Date)
            If Not Object.Equals(Me._DtConstatIncidentPaiement, value) Then
                Me.OnPropertyChanging("DateConstatIncidentPaiement", "HasIncidentPaiement")
                Me._DtConstatIncidentPaiement = value
                Me.OnPropertyChanged("DateConstatIncidentPaiement", "HasIncidentPaiement")
            End If
        End Set
    End Property

    Public ReadOnly Property HasIncidentPaiement() As Boolean
        Get
            Return Me._DtConstatIncidentPaiement <> Date.MinValue
        End Get
    End Property

    Public ReadOnly Property IsPaiementDiminution() As Boolean
        Get
            Return (Me._CdTypePaiement = "Z")
        End Get
    End Property

    Public ReadOnly Property LibelleTypePaiement() As String
        Get
            Return Me._LibTypePaiement
        End Get
    End Property

    Public ReadOnly Property LibelleTypeValidation() As String
        Get
            Return Me._LibTypeValidation
        End Get
    End Property

    ''' <summary>
    ''' The Has* properties derive purely from the sentinels, with no stored flag, so they follow
    ''' their field after any setter or fill.
    ''' </summary>
    Public ReadOnly Property HasValidation() As Boolean
        Get
            Return Me._DtValidation <> Date.MinValue
        End Get
    End Property

    Public ReadOnly Property HasPaiement() As Boolean
        Get
            Return Me._DtPaiement <> Date.MinValue
        End Get
    End Property

    Public ReadOnly Property HasBordereau() As Boolean
        Get
            Return Me._CdBordereau <> 0
        End Get
    End Property

    ''' <summary>
    ''' Loads on first access, then returns the cache until CodeFacture changes, a new row is filled
    ''' or InvalidateLoadedFacture runs.
    ''' </summary>
    Public ReadOnly Property Facture() As Facture
        Get
            Me.LoadRelatedFacture()
            Return Me._Facture
        End Get
    End Property

    Public ReadOnly Property FactureArticles() As ArticleCollection
        Get
            Me.LoadRelatedFactureArticles()
            Return Me._FactureArticles
        End Get
    End Property

    Public ReadOnly Property Bordereau() As Bordereau
        Get
            Me.LoadRelatedBordereau()
            Return Me._Bordereau
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string whenever the bordereau load gives Nothing.
    ''' </summary>
    Public ReadOnly Property LibelleBordereau() As String
        Get
            Me.LoadRelatedBordereau()
            If Me._Bordereau IsNot Nothing Then
                Return Me._Bordereau.LibelleNumeroBordereauComplet
            End If
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property LibelleNumeroBordereauSeul() As String
        Get
            Me.LoadRelatedBordereau()
            If Me._Bordereau IsNot Nothing Then
                Return Me._Bordereau.LibelleNumeroOrdre
            End If
            Return String.Empty
        End Get
    End Property
#End Region

#Region " Méthodes liées au reset des entités sous-jacentes "
    ''' <summary>
    ''' Friend, so other code in the assembly can force the invoice to be reloaded; the articles
    ''' cache is left as it is.
    ''' </summary>
    Friend Sub InvalidateLoadedFacture()
        Me._Loaded_Facture = False
        Me._Facture = Nothing
    End Sub
#End Region

#Region " Chargement des entités sous-jacentes "
    ''' <summary>
    ''' The flag is set even when Load returns Nothing, so a missing invoice is not queried again
    ''' until the flag is reset.
    ''' </summary>
    Private Sub LoadRelatedFacture()
        If Not Me._Loaded_Facture Then
            Me._Facture = Facture.Load(Me._CdFacture)
            Me._Loaded_Facture = True
        End If
    End Sub

    Private Sub LoadRelatedBordereau()
        If Not Me._Loaded_Bordereau Then
            ' Called with 0 when no bordereau is set; that result is cached like any other.
            Me._Bordereau = Bordereau.Load(Me._CdBordereau)
            Me._Loaded_Bordereau = True
        End If
    End Sub

    Private Sub LoadRelatedFactureArticles()
        If Not Me._Loaded_FactureArticles Then
            Me._FactureArticles = ArticleCollection.Load(Me._CdFacture)
            Me._Loaded_FactureArticles = True
        End If
    End Sub
#End Region

#Region " Mise à Jour Libellé/Origine du paiement selon sa nature "
    ''' <summary>
    ''' An empty code gives an empty label without a lookup, and each non-empty code's label is read
    ''' from LibRef in the type dictionary. The label properties are announced around the update so
    ''' bound views refresh.
    ''' </summary>
    Private Sub MajLibellePaiement()
        Dim d As TypePaiementDictionary = TypePaiementDictionary.NewInstance()

        Me.OnPropertyChanging("LibelleTypePaiement", "LibelleTypeValidation")
        If String.IsNullOrEmpty(Me._CdTypePaiement) Then
            Me._LibTypePaiement = String.Empty
        Else
            Me._LibTypePaiement = d(Me._CdTypePaiement).LibRef
        End If
        If String.IsNullOrEmpty(Me._CdTypeValidation) Then
            Me._LibTypeValidation = String.Empty
        Else
            Me._LibTypeValidation = d(Me._CdTypeValidation).LibRef
        End If
        Me.OnPropertyChanged("LibelleTypePaiement", "LibelleTypeValidation")
    End Sub
#End Region

#Region " Shared - Lecture de données "
    ''' <summary>
    ''' Shared read by id used by both Load and ReloadDataRow.
    ''' </summary>
    Private Shared Function ReadData(idPaiement As Integer) As DataRow
        Dim worker As SqlServerWorker = InterServicesDataWorker.NewInstance()

        Return worker.GetDataRow(CommandType.StoredProcedure,
                                 "dbo.sp_get_FAC_PAIEMENT",
                                 New Microsoft.Data.SqlClient.SqlParameter("@IdPaiement", idPaiement))
    End Function
#End Region

#Region " Shared - Méthodes de chargement "
    Public Shared Function Load(idPaiement As Integer) As Paiement
        ' Ids of 0 or less return Nothing without a database call, and a missing row also returns
        ' Nothing.
        If idPaiement <= 0 Then Return Nothing
        Dim dRow As DataRow = Paiement.ReadData(idPaiement)
        If dRow Is Nothing Then Return Nothing
        Return New Paiement(dRow, 1)
    End Function
#End Region

End Class
End Namespace
