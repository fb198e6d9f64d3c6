' Represents one billable service ("prestation") that belongs to an organisme. It is loaded from
' SQL Server and saved back through stored procedures, and it is written to a binary stream field
' by field. Before a save, OnValidating runs a chain of local checks followed by database checks.
' Two shared caches, one keyed by id and one keyed by organisme plus code, are created on first
' use. Each cache fills one entry at a time when a lookup misses, and an entry stays cached until
' a matching ResetDictionary call removes it. Each instance keeps its organisme code in the base
' class, and TextIdentifier, Categorie and validation read it from there.
Imports System.Runtime.Serialization
Imports System.Security
Imports System.Security.Permissions
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.Core.Objets
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

Namespace Objets

#Region "Classe Prestation"
    ''' <summary>
    ''' Classe représentant une prestation
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class Prestation
        Inherits BaseLordarenUpdatableDataEntity
        Implements ICopyable(Of Prestation)

#Region "Variables locales"
        ''' <summary>
        ''' These nine fields are the persisted columns. Each one appears in
        ''' InternalSerializeOwnedData, InternalDeserializeOwnedData, FillEntityFromDataRow and
        ''' InternalSaveEntityToDatabase, so adding or removing a field means changing all four
        ''' places.
        ''' </summary>
        Private _CodePrestation As String
        Private _CdCategorie As String
        Private _LibPrestation As String
        Private _LibForPrint As String
        Private _DtDebValidite As Date
        ''' <summary>
        ''' Date.MinValue here means there is no end of validity. FillEntityFromDataRow stores it
        ''' when the column is null, and OnValidating skips the end-date check in that case.
        ''' </summary>
        Private _DtFinValidite As Date
        Private _TypeSpecial As String
        ''' <summary>
        ''' The save sends this rate as a decimal with precision 5 and scale 2, so the value sent
        ''' has two decimal places and at most three digits before the point.
        ''' </summary>
        Private _TauxRemisePrelAuto As Decimal
        ''' <summary>
        ''' Only the exact values "IPG" and "CL" are tested, by IsIpg and IsControleLaitier. Any
        ''' other group text makes both of those properties False.
        ''' </summary>
        Private _Groupe As String
#End Region 'Variables locales

#Region "Cache"
        ''' <summary>
        ''' The id cache is a Dictionary subclass marked serializable. It needs its own
        ''' serialization constructor, because Dictionary restores its entries through
        ''' ISerializable.
        ''' </summary>
        <Serializable()> _
        Private NotInheritable Class PrestationIdDictionary
            Inherits Dictionary(Of Integer, Prestation)

            Public Sub New()
                MyBase.New()
            End Sub
            ''' <summary>
            ''' Adds every service from the sequence under its IdPrestation. Dictionary.Add throws
            ''' ArgumentException if two services in the input share an id.
            ''' </summary>
            Public Sub New(ByVal queryResult As IEnumerable(Of Prestation))
                For Each p As Prestation In queryResult
                    MyBase.Add(p.IdPrestation, p)
                Next
            End Sub
            ''' <summary>
            ''' The serialization runtime calls this constructor when it rebuilds the dictionary.
            ''' The base class restores the stored entries.
            ''' </summary>
            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)
            End Sub

            ''' <summary>
            ''' Only forwards to the base. The attributes demand serialization-formatter permission
            ''' from callers.
            ''' </summary>
            <SecurityCritical(), SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True, Flags:=SecurityPermissionFlag.SerializationFormatter)> _
            Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub
        End Class
        ''' <summary>
        ''' The code cache holds entries under keys built by BuildKey, in the form
        ''' "IdOrganisme¤trimmed code".
        ''' </summary>
        <Serializable()> _
            Private NotInheritable Class PrestationCodeDictionary
            Inherits Dictionary(Of String, Prestation)

            Public Sub New()
                MyBase.New()
            End Sub
            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)
            End Sub

            <SecurityCritical(), SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True, Flags:=SecurityPermissionFlag.SerializationFormatter)> _
            Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub
        End Class
#End Region 'Cache

#Region "Constructeurs"
        ''' <summary>
        ''' Constructeur par défaut
        ''' </summary>
        Public Sub New()
            ' Passes the authorization rules to the base class. The strings start empty rather
            ' than Nothing, which gives the IsNullOrEmpty checks and the optimized writer defined
            ' values. The two dates stay at Date.MinValue, which OnValidating reports as a missing
            ' start date.
            MyBase.New(RegleAutorisationEntite.TotalementAutorise, RegleAutorisationEntite.Creatable, RegleAutorisationEntite.Creatable, RegleAutorisationEntite.Creatable)
            _CodePrestation = String.Empty
            _CdCategorie = String.Empty
            _LibPrestation = String.Empty
            _LibForPrint = String.Empty
            _TypeSpecial = String.Empty
            _Groupe = String.Empty
        End Sub

        ''' <summary>
        ''' Constructeur pour le chargement du registre de données
        ''' </summary>
        ''' <param name="dRow">Enregistrement de la description de l'entité à charger</param>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' This constructor sets no field itself; the row and its position go only to the base
            ' constructor.
            MyBase.New(RegleAutorisationEntite.TotalementAutorise, RegleAutorisationEntite.Creatable, RegleAutorisationEntite.Creatable, RegleAutorisationEntite.Creatable, dRow, rowPosition)
        End Sub
#End Region 'Constructeurs

#Region "Serialization"
        ''' <summary>
        ''' The serialization runtime uses this constructor. All restoring is left to the base
        ''' class.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <SecurityCritical(), SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True, Flags:=SecurityPermissionFlag.SerializationFormatter)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes the base data first and then the nine fields in a fixed order.
        ''' InternalDeserializeOwnedData must read them back in exactly this order and with matching
        ''' types, or every later field is misread.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_CodePrestation)
            writer.WriteOptimized(_CdCategorie)
            writer.WriteOptimized(_LibPrestation)
            writer.WriteOptimized(_LibForPrint)
            writer.WriteOptimized(_DtDebValidite)
            writer.WriteOptimized(_DtFinValidite)
            writer.WriteOptimized(_TypeSpecial)
            writer.WriteOptimized(_TauxRemisePrelAuto)
            writer.WriteOptimized(_Groupe)
        End Sub
        ''' <summary>
        ''' Reads the fields back in the same order the writer used. Each read method matches the
        ''' type of the field it fills: string, DateTime or Decimal.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                _CodePrestation = .ReadOptimizedString()
                _CdCategorie = .ReadOptimizedString()
                _LibPrestation = .ReadOptimizedString()
                _LibForPrint = .ReadOptimizedString()
                _DtDebValidite = .ReadOptimizedDateTime()
                _DtFinValidite = .ReadOptimizedDateTime()
                _TypeSpecial = .ReadOptimizedString()
                _TauxRemisePrelAuto = .ReadOptimizedDecimal()
                _Groupe = .ReadOptimizedString()
            End With
        End Sub
        ''' <summary>
        ''' Copying is done by the base class's CopyCore. This method only casts the result back to
        ''' Prestation.
        ''' </summary>
        Public Function Copy() As Prestation Implements ICopyable(Of Prestation).Copy
            Return DirectCast(MyBase.CopyCore(), Prestation)
        End Function
#End Region 'Serialization

#Region "Méthodes additionnelles"
        ''' <summary>
        ''' Déterminer si l'instance est identique à un objet
        ''' </summary>
        ''' <param name="obj">Objet à comparer avec l'instance</param>
        ''' <returns>Valeur indiquant si les objets sont égaux</returns>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' Two services are equal when their IdPrestation values match, whatever their codes or
            ' labels. The base class's Equals is never consulted.
            Dim p As Prestation = TryCast(obj, Prestation)
            Return (p IsNot Nothing) AndAlso (Me.IdPrestation = p.IdPrestation)
        End Function

        ''' <summary>
        ''' Trouver une valeur de hachage spécifique aux données de l'instance
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            ' The hash is taken from the same id that Equals compares, so equal instances give
            ' equal hashes inside both caches and any other hash-based collection.
            Return Me.IdPrestation.GetHashCode
        End Function

        ''' <summary>
        ''' Returns the service label, so lists that call ToString show the label rather than the
        ''' type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _LibPrestation
        End Function
#End Region 'Méthodes additionnelles

#Region "Implémentation de la classe abstraite CoreDataEntity"
        ''' <summary>
        ''' Re-reads the current record from the database using its id, through the same procedure
        ''' that Load uses.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Return ReadData(Me.IdPrestation)
            End Get
        End Property
        ''' <summary>
        ''' Each read of this property returns a new worker from NewInstance.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServices.Data.InterServicesDataWorker.NewInstance
            End Get
        End Property

        ''' <summary>
        ''' Initialiser les propriétés du registre de données dans l'objet
        ''' </summary>
        ''' <param name="dRow">Enregistrement de la liste</param>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' No null test guards DtDebValidite or TauxRemisePrelAuto, so a null value in either
            ' column makes CDate or CDec throw. A null end date becomes Date.MinValue, and a null
            ' TypeSpecial or Groupe becomes an empty string.
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")
            ' The key is set first, so IdPrestation already reflects this row when the later
            ' assignments run.
            MyBase.SetObjectDatabasePrimaryKeyValue(CInt(dRow.Item("IdPrestation")))
            _CodePrestation = dRow("CodePrestation").ToString
            ' The organisme code is kept in the base class, not in a field of this class.
            ' Organisme, CodeOrganisme and TextIdentifier all read it from there.
            MyBase.CodeOrganisme = dRow("CdOrganisme").ToString
            _CdCategorie = dRow("CdCategorie").ToString
            _LibPrestation = dRow("LibPrestation").ToString
            _LibForPrint = dRow("LibForPrint").ToString
            _DtDebValidite = CDate(dRow("DtDebValidite"))
            _DtFinValidite = If(Not dRow.IsNull("DtFinValidite"), CDate(dRow("DtFinValidite")), Date.MinValue)
            _TypeSpecial = If(Not dRow.IsNull("TypeSpecial"), dRow("TypeSpecial").ToString(), String.Empty)
            _TauxRemisePrelAuto = CDec(dRow("TauxRemisePrelAuto"))
            _Groupe = If(Not dRow.IsNull("Groupe"), dRow("Groupe").ToString(), String.Empty)
        End Sub

        ''' <summary>Sauvegarder en base cette entité métier</summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' This parameter is both input and output. On an insert it is sent as DBNull, and the
            ' procedure returns the new key in it. On an update it carries the existing id so the
            ' procedure can find the row.
            Dim pIdPrestation As New SqlParameter("@IdPrestation", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdPrestation))}
            ' One procedure handles every mode. The @MODE character passed first tells it which
            ' operation to perform, and the remaining parameters carry the field values.
            Dim qr As QueryResult = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_PRESTATIONS",
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdPrestation,
                New SqlParameter("@CodePrestation", SqlDbType.VarChar, 10) With {.Value = FillParameter(Me._CodePrestation)},
                New SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(Me.CodeOrganisme)},
                New SqlParameter("@CdCategorie", SqlDbType.VarChar, 5) With {.Value = FillParameter(Me._CdCategorie)},
                New SqlParameter("@LibPrestation", SqlDbType.VarChar, 100) With {.Value = FillParameter(Me._LibPrestation)},
                New SqlParameter("@LibForPrint", SqlDbType.VarChar, 100) With {.Value = FillParameter(Me._LibForPrint)},
                New SqlParameter("@DtDebValidite", SqlDbType.DateTime) With {.Value = FillParameter(Me._DtDebValidite)},
                New SqlParameter("@DtFinValidite", SqlDbType.DateTime) With {.Value = FillParameter(Me._DtFinValidite)},
                New SqlParameter("@TypeSpecial", SqlDbType.VarChar, 4) With {.Value = FillParameter(Me._TypeSpecial)},
                New SqlParameter("@TauxRemisePrelAuto", SqlDbType.Decimal) With {.Precision = 5, .Scale = 2, .Value = FillParameter(Me._TauxRemisePrelAuto)},
                New SqlParameter("@Groupe", SqlDbType.VarChar, 4) With {.Value = FillParameter(Me._Groupe)})
            ' The base class decides success from the query result. The new key is read back only
            ' after that outcome is known to be a success.
            Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
            ' Sur une insertion, la procédure rend la clé créée.
            If success AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdPrestation.Value))
            Return success
        End Function

        ''' <summary>
        ''' Validation
        ''' </summary>
        ''' <param name="e">Arguments de l'événement</param>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            ' Base validation runs first. The method below only ever sets Validated to False,
            ' never to True, so a failure reported by the base class stands. Because the checks
            ' form an ElseIf chain, only the first failing check shows its warning.
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnValidating(e)
            If String.IsNullOrEmpty(_CodePrestation) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code de cette prestation est obligatoire !")
                e.Validated = False
            ElseIf String.IsNullOrEmpty(Me.CodeOrganisme) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code organisme propiétaire de cette prestation est obligatoire !")
                e.Validated = False
            ElseIf String.IsNullOrEmpty(_CdCategorie) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code catégorie de cette prestation est obligatoire !")
                e.Validated = False
            ElseIf String.IsNullOrEmpty(_LibPrestation) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le libellé de cette prestation est obligatoire !")
                e.Validated = False
            ElseIf String.IsNullOrEmpty(_LibForPrint) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le libellé de cette prestation pour l'impression est obligatoire !")
                e.Validated = False
            ElseIf _DtDebValidite = Date.MinValue Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date de début de validité de cette prestation pour l'impression est obligatoire !")
                e.Validated = False
            ElseIf (_DtFinValidite <> Date.MinValue) AndAlso (_DtFinValidite <= _DtDebValidite) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La date de fin de validité de cette prestation ne peut pas être inférieure ou égale à la date de début de validité !")
                e.Validated = False
            ElseIf EstIncoherent(Me) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La période de validité de cette prestation est incompatible avec d'autres éléments utilisants cette prestation !")
                e.Validated = False
            Else 'Mode création
                ' The duplicate-code query runs only while the entity is being created. An
                ' existing record is never compared against its own code on update.
                If Me.DataState = GallaTor.Objets.Core.DataState.Creating AndAlso IdExists(Me.Organisme, _CodePrestation) Then
                    UserMessage.MessageWarning(Me.WarnTitleUidExists, "Le code '{0}' n'est pas valide car il est déjà utilisé dans une autre prestation !", _CodePrestation)
                    e.Validated = False
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns False after showing a message when IsUsed finds linked records. Otherwise
        ''' deletion is left to the base class. Each call therefore costs one database query before
        ''' any delete happens.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            If Me.EstUtilise Then
                UserMessage.MessageCritical(Me.WarnTitleSuppressionImpossible, "La prestation '{0}' ne peut être supprimée car il y a des élements qui y sont rattachés !", _CodePrestation)
                Return False
            Else
                Return MyBase.Delete() 'Suppression faite effectivement dans la mère
            End If
        End Function

        ''' <summary>
        ''' The business identity is the numeric id formatted as an invariant-culture string.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return Me.IdPrestation.ToNumberInvariantString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Prestation"
            End Get
        End Property

#End Region 'Implémentation de la classe abstraite CoreDataEntity

#Region "Propriétés"

        ''' <summary>
        ''' Obtenir identifiant
        ''' </summary>
        Public ReadOnly Property IdPrestation() As Integer
            Get
                ' The id is taken from the base class's primary key value, so it changes whenever
                ' SetObjectDatabasePrimaryKeyValue is called: on load and after a successful
                ' insert.
                Return CInt(Me.DatabasePrimaryKeyValue)
            End Get
        End Property

        Public Property Categorie() As CategoriePrestation
            Get
                ' The category is looked up again on every read, from the organisme and the stored
                ' category code. With no organisme the result is Nothing.
                Return If(Me.Organisme IsNot Nothing, CategoriePrestation.GetCategoriePrestation(Me.Organisme, _CdCategorie), Nothing)
            End Get
            Set(ByVal value As CategoriePrestation)
                ' Old and new categories are compared by TextIdentifier. Setting a category also
                ' copies its organisme code onto this service, and setting Nothing clears both the
                ' organisme code and the category code.
                Dim valid As String = If(Me.Categorie Is Nothing, String.Empty, Me.Categorie.TextIdentifier)
                Dim newValid As String = If(value Is Nothing, String.Empty, value.TextIdentifier)
                If Not Object.Equals(valid, newValid) Then
                    ' All three names are announced because CodeCategorie and TextIdentifier both
                    ' depend on the fields that this setter changes.
                    MyBase.OnPropertyChanging("Categorie", "CodeCategorie", "TextIdentifier")
                    If value Is Nothing Then
                        MyBase.CodeOrganisme = String.Empty
                        _CdCategorie = String.Empty
                    Else
                        MyBase.CodeOrganisme = value.CodeOrganisme
                        _CdCategorie = value.IdCategorie
                    End If
                    MyBase.OnPropertyChanged("Categorie", "CodeCategorie", "TextIdentifier")
                End If
            End Set
        End Property

        Public ReadOnly Property CodeCategorie() As String
            Get
                Return _CdCategorie
            End Get
        End Property

        ''' <summary>
        ''' Changing the code also announces TextIdentifier, which embeds the code.
        ''' </summary>
        Public Property CodePrestation() As String
            Get
                Return _CodePrestation
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_CodePrestation, value) Then
                    MyBase.OnPropertyChanging("CodePrestation", "TextIdentifier")
                    _CodePrestation = value
                    MyBase.OnPropertyChanged("CodePrestation", "TextIdentifier")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Re-exposes the base class's organisme under this type, in both directions.
        ''' </summary>
        Public Property Organisme() As Organisme
            Get
                Return MyBase.Organisme
            End Get
            Set(ByVal value As Organisme)
                MyBase.Organisme = value
            End Set
        End Property

        Public Property CodeOrganisme() As String
            Get
                Return MyBase.CodeOrganisme
            End Get
            Set(ByVal value As String)
                MyBase.CodeOrganisme = value
            End Set
        End Property

        Public ReadOnly Property TextIdentifier() As String
            Get
                ' Joins three codes with "¤". For example, organisme "ORG01", category "C1" and
                ' code "P1" give "ORG01¤C1¤P1".
                Return Me.CodeOrganisme & "¤" & _CdCategorie & "¤" & _CodePrestation
            End Get
        End Property
        ''' <summary>
        ''' Libellé de prestation
        ''' </summary>
        Public Property LibellePrestation() As String
            Get
                Return _LibPrestation
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_LibPrestation, value) Then
                    MyBase.OnPropertyChanging("LibellePrestation")
                    _LibPrestation = value
                    MyBase.OnPropertyChanged("LibellePrestation")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Libellé de prestation pour l'impression
        ''' </summary>
        Public Property LibellePrestationForPrint() As String
            Get
                Return _LibForPrint
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_LibForPrint, value) Then
                    MyBase.OnPropertyChanging("LibellePrestationForPrint")
                    _LibForPrint = value
                    MyBase.OnPropertyChanged("LibellePrestationForPrint")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Date de début de validité
        ''' </summary>
        Public Property DateDebutValidite() As Date
            Get
                Return _DtDebValidite
            End Get
            Set(ByVal value As Date)
                If Not Object.Equals(_DtDebValidite, value) Then
                    MyBase.OnPropertyChanging("DateDebutValidite")
                    _DtDebValidite = value
                    MyBase.OnPropertyChanged("DateDebutValidite")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Date de fin de validité
        ''' </summary>
        Public Property DateFinValidite() As Date
            Get
                Return _DtFinValidite
            End Get
            Set(ByVal value As Date)
                If Not Object.Equals(_DtFinValidite, value) Then
                    MyBase.OnPropertyChanging("DateFinValidite")
                    _DtFinValidite = value
                    MyBase.OnPropertyChanged("DateFinValidite")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Type spécial
        ''' </summary>
        Public Property TypeSpecial() As String
            Get
                Return _TypeSpecial
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_TypeSpecial, value) Then
                    MyBase.OnPropertyChanging("TypeSpecial")
                    _TypeSpecial = value
                    MyBase.OnPropertyChanged("TypeSpecial")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Taux de remise pour l'éventuel prélévement automatique
        ''' </summary>
        Public Property TauxRemisePrelAuto() As Decimal
            Get
                Return _TauxRemisePrelAuto
            End Get
            Set(ByVal value As Decimal)
                If Not Object.Equals(_TauxRemisePrelAuto, value) Then
                    MyBase.OnPropertyChanging("TauxRemisePrelAuto")
                    _TauxRemisePrelAuto = value
                    MyBase.OnPropertyChanged("TauxRemisePrelAuto")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Groupe (IPG, CL, INV, etc.)
        ''' </summary>
        Public Property Groupe() As String
            Get
                Return _Groupe
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_Groupe, value) Then
                    ' IsIpg and IsControleLaitier are both derived from the group, so they are
                    ' announced along with it.
                    MyBase.OnPropertyChanging("Groupe", "IsIpg", "IsControleLaitier")
                    _Groupe = value
                    MyBase.OnPropertyChanged("Groupe", "IsIpg", "IsControleLaitier")
                End If
            End Set
        End Property

        Public ReadOnly Property IsIpg() As Boolean
            Get
                ' The comparison is exact, so "ipg" or " IPG" returns False.
                Return _Groupe = "IPG"
            End Get
        End Property

        Public ReadOnly Property IsControleLaitier() As Boolean
            Get
                Return _Groupe = "CL"
            End Get
        End Property

        Public ReadOnly Property EstUtilise() As Boolean
            Get
                ' Each read queries the database through IsUsed. Nothing is cached here.
                Return IsUsed(Me)
            End Get
        End Property
#End Region 'Propriétés

#Region "Shared"
        ''' <summary>
        ''' Fetches one row by id. Load treats a Nothing result as "not found".
        ''' </summary>
        Private Shared Function ReadData(ByVal idPrest As Integer) As DataRow
            Dim sql As SqlServer.SqlServerWorker = InterServices.Data.InterServicesDataWorker.NewInstance()
            Return sql.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_PRESTATIONS_Id", New SqlParameter("@IdPrestation", idPrest))
        End Function

        Private Shared Function Load(ByVal idPrest As Integer) As Prestation
            Dim dr As DataRow = ReadData(idPrest)
            If dr IsNot Nothing Then
                ' The row position given to the load constructor is always 1 here.
                Return New Prestation(dr, 1)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Looks up a service by organisme id and code. The code cache calls this with the code
        ''' already trimmed.
        ''' </summary>
        Private Shared Function Load(ByVal orga As Organisme, ByVal codePrestation As String) As Prestation
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            Dim sql As SqlServer.SqlServerWorker = InterServices.Data.InterServicesDataWorker.NewInstance()
            Dim dr As DataRow = sql.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_PRESTATIONS_Code", New SqlParameter("@CdOrganisme", orga.IdOrganisme), New SqlParameter("@CodePrestation", codePrestation))
            If dr IsNot Nothing Then
                Return New Prestation(dr, 1)
            End If
            Return Nothing
        End Function

        Public Shared Function IsUsed(ByVal prest As Prestation) As Boolean
            If prest Is Nothing Then Throw New ArgumentNullException("prest")
            Return CInt(InterServices.Data.InterServicesDataWorker.NewInstance().ExecuteScalar(CommandType.StoredProcedure, "dbo.sp_getused_FAC_PRESTATIONS", New SqlParameter("@CdPrestation", prest.IdPrestation))) > 0
        End Function

        Public Shared Function IdExists(ByVal orga As Organisme, ByVal codePrestation As String) As Boolean
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            Return CInt(InterServices.Data.InterServicesDataWorker.NewInstance().ExecuteScalar(CommandType.StoredProcedure, "dbo.sp_getexists_FAC_PRESTATIONS", New SqlParameter("@CdOrganisme", orga.IdOrganisme), New SqlParameter("@CdPrestation", codePrestation))) > 0
        End Function

        ''' <summary>
        ''' Sends the service id and both validity dates to the procedure. A count greater than zero
        ''' means the period conflicts with records that use this service.
        ''' </summary>
        Public Shared Function EstIncoherent(ByVal prest As Prestation) As Boolean
            If prest Is Nothing Then Throw New ArgumentNullException("prest")
            Dim p As New SqlParameter("@CdPrestation", SqlDbType.Int)
            Dim dDeb As New SqlParameter("@DtDebValidite", SqlDbType.DateTime)
            Dim dFin As New SqlParameter("@DtFinValidite", SqlDbType.DateTime)
            Dim sql As InterServices.Data.InterServicesDataWorker = InterServices.Data.InterServicesDataWorker.NewInstance()
            p.Value = SqlServer.SqlServerWorker.FillParameter(prest.IdPrestation)
            dDeb.Value = SqlServer.SqlServerWorker.FillParameter(prest.DateDebutValidite)
            dFin.Value = SqlServer.SqlServerWorker.FillParameter(prest.DateFinValidite)
            Return CInt(sql.ExecuteScalar(CommandType.StoredProcedure, "dbo.sp_getIncoherent_FAC_PRESTATION", p, dDeb, dFin)) > 0
        End Function

#Region "Gestion du cache : les prestations sont invariables"

#Region "Recherche par identifiant"
        ''' <summary>
        ''' The id cache is created empty on first access. ResetDictionary() sets it back to
        ''' Nothing, and the next access creates a new one.
        ''' </summary>
        Private Shared _DicPrestationsId As PrestationIdDictionary
        Private Shared ReadOnly Property DictionaryFromId() As PrestationIdDictionary
            Get
                If _DicPrestationsId Is Nothing Then
                    _DicPrestationsId = New PrestationIdDictionary
                End If
                Return _DicPrestationsId
            End Get
        End Property
        ''' <summary>
        ''' A hit returns the cached instance, so every caller shares one object. On a miss the
        ''' service is loaded and added. An id that does not exist is never cached, so each lookup
        ''' for it goes to the database again.
        ''' </summary>
        Public Shared Function GetPrestation(ByVal idPrestation As Integer) As Prestation
            If DictionaryFromId.ContainsKey(idPrestation) Then
                Return DictionaryFromId(idPrestation)
            Else
                UpdateDictionary(idPrestation)
                Return If(DictionaryFromId.ContainsKey(idPrestation), DictionaryFromId(idPrestation), Nothing)
            End If
        End Function
        ''' <summary>
        ''' Same miss path as GetPrestation, so checking whether a service exists also fills the
        ''' cache when it is found.
        ''' </summary>
        Public Shared Function PrestationExists(ByVal idPrestation As Integer) As Boolean
            If DictionaryFromId.ContainsKey(idPrestation) Then
                Return True
            Else
                UpdateDictionary(idPrestation)
                Return DictionaryFromId.ContainsKey(idPrestation)
            End If
        End Function

        ''' <summary>
        ''' Add is used rather than the indexer. Both callers run this only after ContainsKey
        ''' returned False.
        ''' </summary>
        Private Shared Sub UpdateDictionary(ByVal idPrestation As Integer)
            Dim p As Prestation = Prestation.Load(idPrestation)
            If p IsNot Nothing Then
                DictionaryFromId.Add(idPrestation, p)
            End If
        End Sub

        ''' <summary>
        ''' Removes one entry so the next lookup by this id reloads from the database. The code
        ''' cache is left unchanged, so an entry stored there under the same service stays.
        ''' </summary>
        Public Shared Sub ResetDictionary(ByVal idPrestation As Integer)
            If (_DicPrestationsId IsNot Nothing) AndAlso (_DicPrestationsId.ContainsKey(idPrestation)) Then
                _DicPrestationsId.Remove(idPrestation)
            End If
        End Sub
#End Region 'Recherche par identifiant

#Region "Recherche par code"
        Private Shared _DicPrestationsCode As PrestationCodeDictionary
        Private Shared ReadOnly Property DictionaryFromCode() As PrestationCodeDictionary
            Get
                If _DicPrestationsCode Is Nothing Then
                    _DicPrestationsCode = New PrestationCodeDictionary
                End If
                Return _DicPrestationsCode
            End Get
        End Property

        ''' <summary>
        ''' A Nothing or empty code returns Nothing without reaching the database. The organisme is
        ''' required even in that case.
        ''' </summary>
        Public Shared Function GetPrestation(ByVal orga As Organisme, ByVal codePrestation As String) As Prestation
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            If String.IsNullOrEmpty(codePrestation) Then
                Return Nothing
            Else
                ' The key uses the trimmed code, so " P1" and "P1" share one cache entry. The
                ' database load below also receives the trimmed code.
                Dim t_key As String = BuildKey(orga, codePrestation)
                If DictionaryFromCode.ContainsKey(t_key) Then
                    Return DictionaryFromCode(t_key)
                Else
                    UpdateDictionary(orga, codePrestation, t_key)
                    Return If(DictionaryFromCode.ContainsKey(t_key), DictionaryFromCode(t_key), Nothing)
                End If
            End If
        End Function
        Public Shared Function PrestationExists(ByVal orga As Organisme, ByVal codePrestation As String) As Boolean
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            If String.IsNullOrEmpty(codePrestation) Then
                Return False
            Else
                Dim t_key As String = BuildKey(orga, codePrestation)
                If DictionaryFromCode.ContainsKey(t_key) Then
                    Return True
                Else
                    UpdateDictionary(orga, codePrestation, t_key)
                    Return DictionaryFromCode.ContainsKey(t_key)
                End If
            End If
        End Function

        ''' <summary>
        ''' The key and the database query both use the trimmed code. Nothing is added when the load
        ''' finds no row.
        ''' </summary>
        Private Shared Sub UpdateDictionary(ByVal orga As Organisme, ByVal codePrestation As String, ByVal tkey As String)
            Dim p As Prestation = Prestation.Load(orga, codePrestation.Trim)
            If p IsNot Nothing Then
                DictionaryFromCode.Add(tkey, p)
            End If
        End Sub

        ''' <summary>
        ''' For example, organisme id "ORG01" and code " P1 " give "ORG01¤P1". A Nothing organisme
        ''' gives "¤P1", although both public callers reject a Nothing organisme before they get
        ''' here.
        ''' </summary>
        Private Shared Function BuildKey(ByVal orga As Organisme, ByVal codePrestation As String) As String
            If String.IsNullOrEmpty(codePrestation) Then Throw New ArgumentNullException("codePrestation")
            Return If(orga IsNot Nothing, orga.IdOrganisme & "¤" & codePrestation.Trim, "¤" & codePrestation.Trim)
        End Function

        ''' <summary>
        ''' Does nothing when the code cache has not been created. In that case even a Nothing
        ''' organisme does not throw. An empty code is ignored, and the id cache is left unchanged.
        ''' </summary>
        Public Shared Sub ResetDictionary(ByVal orga As Organisme, ByVal codePrestation As String)
            If _DicPrestationsCode IsNot Nothing Then
                If orga Is Nothing Then Throw New ArgumentNullException("orga")
                If Not String.IsNullOrEmpty(codePrestation) Then
                    Dim key As String = BuildKey(orga, codePrestation)
                    If _DicPrestationsCode.ContainsKey(key) Then
                        _DicPrestationsCode.Remove(key)
                    End If
                End If
            End If
        End Sub
#End Region 'Recherche par code

#Region "Nettoyage du cache"
        ''' <summary>
        ''' Drops both caches at once. Instances already handed out stay in use by their holders,
        ''' and the next lookup reloads from the database.
        ''' </summary>
        Public Shared Sub ResetDictionary()
            _DicPrestationsId = Nothing
            _DicPrestationsCode = Nothing
        End Sub
#End Region 'Nettoyage du cache
#End Region 'Gestion du cache

#End Region 'Shared

    End Class
#End Region 'Classe Prestation

End Namespace
