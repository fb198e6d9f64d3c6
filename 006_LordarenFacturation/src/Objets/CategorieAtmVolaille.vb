' Represents a poultry ATM category row and its validity period, and a collection type that loads
' these rows through stored procedures. Single entities are read by id into a lazily created
' shared cache and built from a DataRow. Validation checks required fields, then date order, then
' asks the database whether the period overlaps others of the same poultry type. Deletion is
' refused while a usage query reports the row in use. Serialization writes and reads the five own
' fields in one fixed order after the base class data.
Imports System.Runtime.Serialization
Imports System.Security.Permissions

Imports Microsoft.Data.SqlClient

Imports Lordaren.Facturation.Objets
Imports GallaTor
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports Lordaren.Core.Objets
Imports Lordaren.InterServices.Objets
Imports Lordaren.InterServices.Data

Namespace Objets
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     The REF_CATEGORIE_ATM_VOLAILLE Business Class.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    <Serializable()> _
    Public NotInheritable Class CategorieAtmVolaille
        Inherits BaseLordarenUpdatableDataEntity
        Implements ICopyable(Of CategorieAtmVolaille)

#Region " Private Members "

        ''' <summary>
        ''' Backing fields for the entity's own values; the organisme code and the primary key are
        ''' not stored here but read through the base class.
        ''' </summary>
        Private _CdTypeVolaille As String
        Private _DtDebValidite As Date
        ''' <summary>
        ''' Date.MinValue stands for an open-ended period with no end date, both when loaded from a
        ''' NULL column and when checked in OnValidating.
        ''' </summary>
        Private _DtFinValidite As Date
        Private _CdCategorie As String
        Private _CdReference As String

#End Region

#Region " Shared Members "

        ''' <summary>
        ''' Shared, lazily created id-to-entity cache behind GetCategorieAtmVolaille and
        ''' CategorieAtmVolailleExists; the Dictionary property creates it and ResetDictionary
        ''' discards it.
        ''' </summary>
        Private Shared _DicCategorieAtmVolaille As CategorieAtmVolailleDictionary

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Public constructor for a new entity: it passes the same four authorization rules as the
        ''' row constructor, then sets empty defaults so validation sees missing values rather than
        ''' Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New(RegleAutorisationEntite.AutoriseSansRestriction, _
                       RegleAutorisationEntite.Interdit, _
                       RegleAutorisationEntite.Interdit, _
                       RegleAutorisationEntite.Interdit)

            ' Valeurs par défaut


            _CdTypeVolaille = String.Empty
            ' Date.MinValue is the "not entered" marker: a start date left at this value fails
            ' validation, while an end date left at it means no end.
            _DtDebValidite = Date.MinValue
            _DtFinValidite = Date.MinValue
            _CdCategorie = String.Empty
            _CdReference = String.Empty
        End Sub

        ''' <summary>
        ''' Constructeur utilisé lors du chargement des données depuis la base de données.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Used by Load with row position 1; it sets no defaults itself and hands the row and
            ' its position to the base constructor together with the same authorization rules.
            MyBase.New(RegleAutorisationEntite.AutoriseSansRestriction, _
                       RegleAutorisationEntite.Interdit, _
                       RegleAutorisationEntite.Interdit, _
                       RegleAutorisationEntite.Interdit, _
                       dRow, rowPosition)
        End Sub

#End Region

#Region " Serialization Code "

        ''' <summary>
        ''' Constructeur utilisé pour la désérialisation de l'objet.
        ''' </summary>
        <SecurityPermission(SecurityAction.Demand, Flags:=SecurityPermissionFlag.SerializationFormatter)> _
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Cette fonction est appelée lors de la sérialisation de l'objet.
        ''' </summary>
        <SecurityPermission(SecurityAction.Demand, Flags:=SecurityPermissionFlag.SerializationFormatter)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Cette fonction sérialise les données privées de l'objet.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            ' The base data is written first, so the writer must be checked before anything else
            ' is written.
            If (writer Is Nothing) Then
                Throw New ArgumentNullException("writer")
            End If
            ' Base data comes first and must keep that place, because InternalDeserializeOwnedData
            ' reads the base data before the five own fields.
            MyBase.InternalSerializeOwnedData(writer, context)

            ' Renseignez ici les opérations de sérialisation

            With writer
                ' Type, start, end, category, reference: this order must match the reads in
                ' InternalDeserializeOwnedData exactly, or every later value is read into the
                ' wrong field.
                .WriteOptimized(_CdTypeVolaille)
                .WriteOptimized(_DtDebValidite)
                .WriteOptimized(_DtFinValidite)
                .WriteOptimized(_CdCategorie)
                .WriteOptimized(_CdReference)

            End With
        End Sub

        ''' <summary>
        ''' Cette fonction désérialise les données privée de l'objet.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then
                Throw New ArgumentNullException("reader")
            End If
            MyBase.InternalDeserializeOwnedData(reader, context)

            ' Renseignez ici les opérations de désérialisation
            With reader

                ' Mirrors the write order exactly; the two dates use the DateTime reader because
                ' they were written as Date values.
                _CdTypeVolaille = .ReadOptimizedString()
                _DtDebValidite = .ReadOptimizedDateTime()
                _DtFinValidite = .ReadOptimizedDateTime()
                _CdCategorie = .ReadOptimizedString()
                _CdReference = .ReadOptimizedString()
            End With
        End Sub

#End Region


#Region " IUpdatableObject Implementations "

        ''' <summary>
        ''' Typed copy for ICopyable; the base CopyCore produces the copy and the cast only narrows
        ''' its type.
        ''' </summary>
        Public Overloads Function Copy() As CategorieAtmVolaille Implements ICopyable(Of CategorieAtmVolaille).Copy
            Return DirectCast(MyBase.CopyCore(), CategorieAtmVolaille)
        End Function

        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Rereads the current row by this entity's id using the same stored procedure as
                ' Load.
                Return ReadData(IdCategorieAtmVolaille)
            End Get
        End Property

        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get

                ' A new worker is returned on each access, so no connection state is shared
                ' between update calls.
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            If (dRow Is Nothing) Then
                Throw New ArgumentNullException("dRow")
            End If

            ' The identity column becomes the primary key that IdCategorieAtmVolaille later reads
            ' back with CInt.
            SetObjectDatabasePrimaryKeyValue(CInt(dRow("IDCategorieAtmVolaille")))

            ' Complétez ici l'affectation des vraies propriétés
            _CdTypeVolaille = dRow.Item("TypeVolaille").ToString
            ' The start date is converted without a NULL check, so the row must always carry a
            ' value in DtDebValidite.
            _DtDebValidite = CDate(dRow.Item("DtDebValidite"))
            ' A NULL end date is stored as Date.MinValue, which validation treats as "no end".
            _DtFinValidite = If(dRow.IsNull("DtFinValidite") = False, CDate(dRow.Item("DtFinValidite")), Date.MinValue)
            ' Assigned through the property so the value reaches the base class, where the
            ' Organisme property also lives.
            CodeOrganisme = dRow.Item("CdOrganisme").ToString
            _CdCategorie = dRow.Item("CdCategorie").ToString
            _CdReference = dRow.Item("CdReference").ToString
        End Sub


#End Region

#Region " Validation "

        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If
            ' Each check shows one warning and returns at once, so the user only ever sees the
            ' first problem found, in this order: type, organisme, category, reference, start
            ' date, date order, overlap.
            MyBase.OnValidating(e)

            ' Complétez ici les vérifications concernant la validité des données
            ' saisies pour cette entité.
            If (String.IsNullOrEmpty(_CdTypeVolaille)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de volaille de cette catégorie est obligatoire !")
                e.Validated = False
                Return
            End If

            If (String.IsNullOrEmpty(CodeOrganisme)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code organisme de tarif de cette catégorie est obligatoire !")
                e.Validated = False
                Return
            End If

            If (String.IsNullOrEmpty(_CdCategorie)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code categorie de tarif de cette catégorie est obligatoire !")
                e.Validated = False
                Return
            End If

            If (String.IsNullOrEmpty(_CdReference)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code reférence de tarif de cette catégorie est obligatoire !")
                e.Validated = False
                Return
            End If


            ' A start date left at its Date.MinValue default is treated as not entered.
            If (_DtDebValidite = Date.MinValue) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date de début de validité de cette catégorie est obligatoire !")
                e.Validated = False
                Return
            End If

            ' The order check only runs when an end date is set: an end equal to the start is
            ' rejected because of <=, and an end one day after the start passes.
            If (_DtFinValidite <> Date.MinValue AndAlso _DtFinValidite <= _DtDebValidite) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La date de fin de validité de cette catégorie ne peut être inférieure ou égale à la date de début de validité !")
                e.Validated = False
                Return
            End If

            ' The overlap query hits the database, so it comes last and runs only once every local
            ' check has passed.
            If (EstChevauchement(Me)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La période de validité de cette catégorie est incompatible avec les autres périodes de ce type de catégorie !")
                e.Validated = False
                Return
            End If

        End Sub

        Public Overrides Function Delete() As Boolean

            ' EstUtilise queries the database on every call; while any use is found, the base
            ' Delete is never reached and False is returned.
            If (Me.EstUtilise) Then
                ' Format argument {1} is the type code and {0} the id, so id 12 with type ABC is
                ' shown as 'ABC (12)'.
                UserMessage.MessageCritical(Me.WarnTitleSuppressionImpossible, _
                                            "La categorie '{1} ({0})' ne peut être supprimée car elle est utilisée dans des cotisations !", _
                                            Me.IdCategorieAtmVolaille, _
                                            Me.CodeTypeVolaille)
                Return False

            End If

            Return MyBase.Delete()
        End Function

#End Region

#Region " IBusinessObject Implementations "

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The business identity is the numeric id written with invariant formatting, so it
                ' reads the same whatever the user's culture.
                Return Me.IdCategorieAtmVolaille.ToNumberInvariantString()
            End Get
        End Property
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Catégorie ATM Volaille"
            End Get
        End Property

#End Region

#Region " Client Managed Properties "

        Public ReadOnly Property IdCategorieAtmVolaille() As Integer
            Get
                ' Converts the base key value with CInt, so the key must hold an
                ' integer-compatible value.
                Return CInt(DatabasePrimaryKeyValue)
            End Get
        End Property
        ''' <summary>
        ''' Organisme and CodeOrganisme only forward to the base class; ReferenceArticle reads
        ''' Organisme and validation reads CodeOrganisme.
        ''' </summary>
        Public Overloads Property Organisme() As Organisme
            Get
                Return MyBase.Organisme
            End Get
            Set(ByVal value As Organisme)
                MyBase.Organisme = value
            End Set
        End Property
        Public Overloads Property CodeOrganisme() As String
            Get
                Return MyBase.CodeOrganisme
            End Get
            Set(ByVal value As String)
                MyBase.CodeOrganisme = value
            End Set
        End Property

        Public Property CodeTypeVolaille() As String
            Get
                Return _CdTypeVolaille
            End Get
            Set(ByVal value As String)

                ' Change events fire only when the stored value actually differs; Object.Equals
                ' also handles Nothing on either side without throwing.
                If (Object.Equals(_CdTypeVolaille, value) = False) Then
                    OnPropertyChanging("CodeTypeVolaille")
                    _CdTypeVolaille = value
                    OnPropertyChanged("CodeTypeVolaille")

                End If
            End Set
        End Property

        Public Property DateDebutValidite() As Date
            Get
                Return _DtDebValidite
            End Get
            Set(ByVal value As Date)

                If (Object.Equals(_DtDebValidite, value) = False) Then
                    OnPropertyChanging("DateDebutValidite")
                    _DtDebValidite = value
                    OnPropertyChanged("DateDebutValidite")

                End If
            End Set
        End Property

        Public Property DateFinValidite() As Date
            Get
                Return _DtFinValidite
            End Get
            Set(ByVal value As Date)

                If (Object.Equals(_DtFinValidite, value) = False) Then
                    OnPropertyChanging("DateFinValidite")
                    _DtFinValidite = value
                    OnPropertyChanged("DateFinValidite")

                End If
            End Set
        End Property

        Public Property CodeCategorie() As String
            Get
                ' The getter trims but the field and the setter keep the raw text, so assigning
                ' the trimmed value back can still count as a change if the stored text had
                ' spaces.
                Return _CdCategorie.Trim
            End Get
            Set(ByVal value As String)

                If (Object.Equals(_CdCategorie, value) = False) Then
                    ' CodeCatRefComplet and ReferenceArticle are built from this field, so bound
                    ' views are told they changed too; CodeReference does the same.
                    OnPropertyChanging("CodeCategorie", "CodeCatRefComplet", "ReferenceArticle")
                    _CdCategorie = value
                    OnPropertyChanged("CodeCategorie", "CodeCatRefComplet", "ReferenceArticle")

                End If
            End Set
        End Property

        Public Property CodeReference() As String
            Get
                Return _CdReference.Trim
            End Get
            Set(ByVal value As String)

                If (Object.Equals(_CdReference, value) = False) Then
                    OnPropertyChanging("CodeReference", "CodeCatRefComplet", "ReferenceArticle")
                    _CdReference = value
                    OnPropertyChanged("CodeReference", "CodeCatRefComplet", "ReferenceArticle")

                End If
            End Set
        End Property
        Public ReadOnly Property ReferenceArticle As ReferenceArticle
            Get
                ' Resolved on every read with no caching here: without an organisme nothing is
                ' looked up and the result is Nothing.
                If Me.Organisme Is Nothing Then
                    Return Nothing
                End If
                Dim cat As CategorieArticle
                ' The lookups use the untrimmed field values, unlike the CodeCategorie and
                ' CodeReference getters; a missing category or reference gives Nothing, not an
                ' error.
                If CategorieArticle.CategorieArticleExists(Me.Organisme, Me._CdCategorie) Then
                    cat = CategorieArticle.GetCategorieArticle(Me.Organisme, Me._CdCategorie)
                Else
                    Return Nothing
                End If

                If ReferenceArticle.ReferenceArticleExists(cat, Me._CdReference) Then
                    Return ReferenceArticle.GetReferenceArticle(cat, Me._CdReference)
                Else
                    Return Nothing
                End If

            End Get
        End Property

        Public ReadOnly Property CodeCatRefComplet As String
            Get
                ' The trimmed category is padded with underscores to 5 characters, then the
                ' trimmed reference is appended: " AB " and "X1" give "AB___X1"; PadRight never
                ' shortens, so "ABCDEFG" and "X1" give "ABCDEFGX1".
                Return String.Empty & Me._CdCategorie.Trim.PadRight(5, "_"c) & Me._CdReference.Trim
            End Get
        End Property

        Public ReadOnly Property EstUtilise As Boolean
            Get
                ' Not cached: each read runs the usage query through IsUsed.
                Return IsUsed(Me)
            End Get
        End Property

#End Region


#Region " Shared Data Retrieval "
        Private Shared Function ReadData(ByVal idCategorieAtmVolaille As Integer) As DataRow
            ' Reads one row by id through a stored procedure; both Load and ReloadDataRow rely on
            ' it.
            Dim sqlWorker As SqlServerWorker = InterServicesDataWorker.NewInstance
            Return sqlWorker.GetDataRow(CommandType.StoredProcedure, _
                                    "dbo.sp_get_REF_CATEGORIE_ATM_VOLAILLE_Id", _
                                    New SqlParameter("@IDCategorieAtmVolaille", idCategorieAtmVolaille))
        End Function

        Private Shared Function Load(ByVal idCategorieAtmVolaille As Integer) As CategorieAtmVolaille

            ' A missing row gives Nothing instead of an exception, which lets UpdateDictionary
            ' skip unknown ids.
            Dim dr As DataRow = ReadData(idCategorieAtmVolaille)
            If dr IsNot Nothing Then
                ' Row position 1 is passed because the procedure returns the single row for this
                ' id.
                Return New CategorieAtmVolaille(dr, 1)
            Else
                Return Nothing
            End If
        End Function
        Public Shared Function IsUsed(ByVal cat As CategorieAtmVolaille) As Boolean
            If (cat Is Nothing) Then
                Throw New ArgumentNullException("cat")
            End If
            ' The procedure returns a count that is converted with CInt; any value above zero
            ' means the category is in use.
            Dim EstCoTriUsed As Integer = CInt(InterServicesDataWorker.NewInstance.ExecuteScalar(CommandType.StoredProcedure, _
                                                                                                                        "dbo.sp_getUsed_REF_CATEGORIE_ATM_VOLAILLE", _
                                                                                                                        New SqlParameter("@IDCategorieAtmVolaille", cat.IdCategorieAtmVolaille)))
            Return (EstCoTriUsed > 0)

        End Function
        Public Shared Function EstChevauchement(ByVal cat As CategorieAtmVolaille) As Boolean
            If (cat Is Nothing) Then
                Throw New ArgumentNullException("cat")
            End If

            ' The type parameter is declared as VarChar of size 4 and both dates as DateTime;
            ' every value is passed through SqlServerWorker.FillParameter before assignment.
            Dim idCategorieAtmVolaillepPram As New SqlParameter("@IDCategorieAtmVolaille", SqlDbType.Int)
            Dim TypeVolaillepPram As New SqlParameter("@TypeVolaille", SqlDbType.VarChar, 4)
            Dim DtDebValiditeParam As New SqlParameter("@DtDebValidite", SqlDbType.DateTime)
            Dim DtFinValiditeParam As New SqlParameter("@DtFinValidite", SqlDbType.DateTime)

            Dim sqlWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance


            ' The entity's own id is sent with its type and both dates, so the procedure receives
            ' the whole period to compare against the other rows of that type.
            idCategorieAtmVolaillepPram.Value = SqlServerWorker.FillParameter(cat.IdCategorieAtmVolaille)
            DtDebValiditeParam.Value = SqlServerWorker.FillParameter(cat.DateDebutValidite)
            DtFinValiditeParam.Value = SqlServerWorker.FillParameter(cat.DateFinValidite)
            TypeVolaillepPram.Value = SqlServerWorker.FillParameter(cat.CodeTypeVolaille)

            Dim nbChevauchements As Integer = CInt(sqlWorker.ExecuteScalar(CommandType.StoredProcedure, _
                                                                                 "dbo.sp_getchevauchement_REF_CATEGORIE_ATM_VOLAILLE", _
                                                                                 idCategorieAtmVolaillepPram, _
                                                                                 TypeVolaillepPram, _
                                                                                 DtDebValiditeParam, _
                                                                                 DtFinValiditeParam))

            ' Any positive count is treated as an overlap, and OnValidating then rejects the save.
            Return (nbChevauchements > 0)

        End Function

#End Region

#Region " Dictionary method & properties "

        Private Shared ReadOnly Property Dictionary() As CategorieAtmVolailleDictionary
            Get
                ' Created on first use, and created again after ResetDictionary has set it to
                ' Nothing.
                If (_DicCategorieAtmVolaille Is Nothing) Then
                    _DicCategorieAtmVolaille = New CategorieAtmVolailleDictionary
                End If
                Return _DicCategorieAtmVolaille
            End Get
        End Property

        Public Shared Function GetCategorieAtmVolaille(ByVal idCategorie As Integer) As CategorieAtmVolaille
            ' A cache hit returns the same shared instance to every caller, so a change made
            ' through one reference is seen through all the others.
            If (Dictionary.ContainsKey(idCategorie)) Then
                Return Dictionary(idCategorie)
            End If

            ' On a miss one database read is tried; the id is added only if a row comes back.
            UpdateDictionary(idCategorie)

            If (Dictionary.ContainsKey(idCategorie)) Then
                Return Dictionary(idCategorie)
            End If

            ' Ids with no row are not remembered, so each later call for them queries the database
            ' again.
            Return Nothing
        End Function

        Public Shared Function CategorieAtmVolailleExists(ByVal idCategorie As Integer) As Boolean
            ' Follows the same cache-then-database path as GetCategorieAtmVolaille, so a
            ' successful check also leaves the entity cached.
            If Dictionary.ContainsKey(idCategorie) Then
                Return True
            End If

            UpdateDictionary(idCategorie)

            Return Dictionary.ContainsKey(idCategorie)
        End Function

        Private Shared Sub UpdateDictionary(ByVal idCategorie As Integer)
            Dim objectReaded As CategorieAtmVolaille = Load(idCategorie)

            If (objectReaded IsNot Nothing) Then
                ' Add is only reached after the callers found the key missing, so it does not meet
                ' a duplicate key on this path.
                Dictionary.Add(idCategorie, objectReaded)
            End If
        End Sub
        Public Shared Sub ResetDictionary()
            ' Drops the whole cache; the next access starts with an empty dictionary and reloads
            ' entries one by one on demand.
            _DicCategorieAtmVolaille = Nothing
        End Sub

        Private Shared Sub ResetDictionary(ByVal idCategorie As Integer)
            ' Removes one cached entry if present; calling it before the cache exists does
            ' nothing.
            If (_DicCategorieAtmVolaille IsNot Nothing AndAlso _DicCategorieAtmVolaille.ContainsKey(idCategorie)) Then
                _DicCategorieAtmVolaille.Remove(idCategorie)
            End If
        End Sub

        ''' <summary>
        ''' Typed dictionary used to cache all instances loaded for this object
        ''' in order to provide user convenient access to read only instances.
        ''' </summary>
        <Serializable()> _
        Private NotInheritable Class CategorieAtmVolailleDictionary
            Inherits System.Collections.Generic.Dictionary(Of Integer, CategorieAtmVolaille)

#Region " Constructors "
            ''' <summary>
            ''' Constructor.
            ''' </summary>
            Public Sub New()
            End Sub

            ''' <summary>
            ''' Keys each item by its id; a Dictionary Add throws if two items carry the same id.
            ''' </summary>
            Public Sub New(ByVal queryResult As IEnumerable(Of CategorieAtmVolaille))
                For Each item As CategorieAtmVolaille In queryResult
                    MyBase.Add(item.IdCategorieAtmVolaille, item)
                Next
            End Sub
#End Region

#Region " Serialization Code "

            ''' <summary>
            ''' Deserialization constructor.
            ''' </summary>
            <SecurityPermission(SecurityAction.Demand, Flags:=SecurityPermissionFlag.SerializationFormatter)> _
            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)
            End Sub

            <SecurityPermission(SecurityAction.Demand, Flags:=SecurityPermissionFlag.SerializationFormatter)> _
            Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

#End Region

        End Class

#End Region

    End Class

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     La collection des catégories ATM Volaille.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    <Serializable()> _
    Public NotInheritable Class CategorieAtmVolailleCollection
        Inherits BaseUpdatableDataEntityCollection(Of CategorieAtmVolaille)

#Region " Constructors "

        ''' <summary>
        ''' Private constructor, so callers obtain collections through NewInstance or the Load
        ''' overloads.
        ''' </summary>
        Private Sub New()
        End Sub

#End Region

#Region " IDataEntityCollection Implementations "

        ''' <summary>
        ''' A new worker is returned on each access, the same way as for the single entity.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get

                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property
#End Region

#Region " Serialization Code "

        ''' <summary>
        ''' Constructeur utilisé pour la désérialisation de l'objet.
        ''' </summary>
        <SecurityPermission(SecurityAction.Demand, Flags:=SecurityPermissionFlag.SerializationFormatter)> _
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Cette fonction est appelée lors de la sérialisation de l'objet.
        ''' </summary>
        <SecurityPermission(SecurityAction.Demand, Flags:=SecurityPermissionFlag.SerializationFormatter)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region " Shared Loading Methods "
        Public Shared Function NewInstance() As CategorieAtmVolailleCollection
            Return New CategorieAtmVolailleCollection
        End Function
        ''' <summary>
        ''' The collection is created empty first and then filled from the given sequence by
        ''' InitializeCollection.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of CategorieAtmVolaille)) As CategorieAtmVolailleCollection
            Dim result As CategorieAtmVolailleCollection = NewInstance()
            result.InitializeCollection(queryResult)
            Return result
        End Function


        ''' <summary>
        ''' The six Load overloads differ only in filtering (all rows, one poultry type, or a date
        ''' range with a type) and in whether a progress handler is passed; Nothing means no
        ''' handler.
        ''' </summary>
        Public Shared Function Load() As CategorieAtmVolailleCollection
            Return LoadAll(Nothing)
        End Function

        Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CategorieAtmVolailleCollection
            Return LoadAll(handler)
        End Function
        Public Shared Function Load(ByVal typeVolaille As String) As CategorieAtmVolailleCollection
            Return LoadType(typeVolaille, Nothing)
        End Function

        Public Shared Function Load(ByVal typeVolaille As String, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CategorieAtmVolailleCollection
            Return LoadType(typeVolaille, handler)
        End Function
        Public Shared Function Load(ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeVolaille As String) As CategorieAtmVolailleCollection
            Return LoadPeriode(dtMin, dtMax, typeVolaille, Nothing)
        End Function

        Public Shared Function Load(ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeVolaille As String, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CategorieAtmVolailleCollection
            Return LoadPeriode(dtMin, dtMax, typeVolaille, handler)
        End Function

        Private Shared Function LoadAll(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CategorieAtmVolailleCollection

            Dim sqlWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim result As CategorieAtmVolailleCollection = NewInstance()
            ' Events are connected before the query and disconnected after it, so the handler gets
            ' progress only for this load.
            ConnectDataProcessingEvents(result, sqlWorker, handler)

            Dim dataTable As DataTable = CType(sqlWorker, _
                                               SqlServerWorker).GetDataTable(handler, _
                                                                             CommandType.StoredProcedure, _
                                                                             "dbo.sp_getcol_REF_CATEGORIE_ATM_VOLAILLE_All")
            ' A query that returns no table makes the method return Nothing rather than an empty
            ' collection, so callers must test for Nothing.
            If (dataTable Is Nothing) Then
                result = Nothing
            Else
                ' The same Fill arguments are used by all three loaders, so the collections they
                ' return are built the same way.
                result.Fill(True, False, dataTable)
            End If

            ' The handler is disconnected whether or not a table came back.
            DisconnectDataProcessingEvents(result, sqlWorker, handler)

            Return result
        End Function


        Private Shared Function LoadType(ByVal typeVolaille As String, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CategorieAtmVolailleCollection

            Dim sqlWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim result As CategorieAtmVolailleCollection = NewInstance()
            ConnectDataProcessingEvents(result, sqlWorker, handler)

            ' Filters on the poultry type only; the filling and event steps match LoadAll.
            Dim dataTable As DataTable = CType(sqlWorker, _
                                               SqlServerWorker).GetDataTable(handler, _
                                                                             CommandType.StoredProcedure, _
                                                                             "dbo.sp_getcol_REF_CATEGORIE_ATM_VOLAILLE_TypeVolaille", _
                                                                             New SqlParameter("@TypeVolaille", typeVolaille))
            If (dataTable Is Nothing) Then
                result = Nothing
            Else
                result.Fill(True, False, dataTable)
            End If

            DisconnectDataProcessingEvents(result, sqlWorker, handler)

            Return result
        End Function

        Private Shared Function LoadPeriode(ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeVolaille As String, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CategorieAtmVolailleCollection

            Dim sqlWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim result As CategorieAtmVolailleCollection = NewInstance()
            ConnectDataProcessingEvents(result, sqlWorker, handler)

            ' Sends the minimum and maximum dates and the type to the procedure, which does the
            ' date filtering on the database side.
            Dim dataTable As DataTable = CType(sqlWorker, _
                                               SqlServerWorker).GetDataTable(handler, _
                                                                             CommandType.StoredProcedure, _
                                                                             "dbo.sp_getcol_REF_CATEGORIE_ATM_VOLAILLE_PeriodeTypeVolaille", _
                                                                             New SqlParameter("@DtMin", dtMin), _
                                                                             New SqlParameter("@DtMax", dtMax), _
                                                                             New SqlParameter("@TypeVolaille", typeVolaille))

            If (dataTable Is Nothing) Then
                result = Nothing
            Else
                result.Fill(True, False, dataTable)
            End If

            DisconnectDataProcessingEvents(result, sqlWorker, handler)

            Return result
        End Function


#End Region

    End Class

End Namespace
