' Represents a budget account: an accounting code, an account number, a label and a validity
' period, read from and saved to SQL Server through stored procedures. Single rows become entities
' through the private row constructor, and FillEntityFromDataRow maps their columns into private
' fields. The two Internal*OwnedData methods write and read the same five fields in a fixed order.
' OnValidating runs local field checks first, then asks the database about period overlaps and
' coherence. A shared dictionary caches accounts by id: a lookup miss loads one row, Delete evicts
' one entry, and ResetDictionary drops the whole cache. The collection class loads all accounts,
' those active at a date, or those active at a date for one Comptabilite.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports GallaTor.Data.SqlServer
Imports Lordaren.InterServices.Data
Imports GallaTor.Data
Imports GallaTor.UI.Core
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

Namespace Objets

	''' <summary>
    ''' Classe CompteBudgetaire correspondant.
    ''' Généré par l'Assistant Génération Code.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class CompteBudgetaire
        Inherits SqlServerUpdatableDataEntity
        Implements ICopyable(Of CompteBudgetaire)

#Region "Properties, Fields and Constructors"

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Private, so within this class only the Load methods turn a fetched row into an entity,
        ''' always passing row position 1.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)

            'A mettre dès lors que la classe a un champ --> Pas le cas ici...
        End Sub

        ''' <summary>
        ''' The order written here must match InternalDeserializeOwnedData exactly, so a field added
        ''' or moved in one method must be changed the same way in the other.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            With writer
                .WriteOptimized(_CdComptabilite)
                .WriteOptimized(_NumCompte)
                .WriteOptimized(_Libelle)
                .WriteOptimized(_DtDebValidite)
                .WriteOptimized(_DtFinValidite)
            End With
        End Sub

        ''' <summary>
        ''' Reads back in the order written: code, number, label, start date, end date. A mismatch
        ''' would shift every later value into the wrong field.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _CdComptabilite = .ReadOptimizedString()
                _NumCompte = .ReadOptimizedString()
                _Libelle = .ReadOptimizedString()
                _DtDebValidite = .ReadOptimizedDateTime()
                ' An end date of Date.MinValue round-trips unchanged and keeps its meaning of "no
                ' end date".
                _DtFinValidite = .ReadOptimizedDateTime()
            End With
        End Sub

        ''' <summary>
        ''' Shadows hides the base Copy so callers get a typed CompteBudgetaire. The object comes
        ''' from the base CopyCore and is cast back here.
        ''' </summary>
        Public Shadows Function Copy() As CompteBudgetaire Implements ICopyable(Of CompteBudgetaire).Copy
            Return DirectCast(MyBase.CopyCore(), CompteBudgetaire)
        End Function

        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' A reload goes to the database by primary key through ReadData, never to the
                ' shared dictionary, so it returns the stored state.
                Return CompteBudgetaire.ReadData(Me.IdCompteBudgetaire)
            End Get
        End Property

        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                ' Each access returns a new worker instance; no worker is kept on the entity.
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

#End Region

#Region "Données Propres"

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            '' Care!!! Key mapping
            MyBase.SetObjectDatabasePrimaryKeyValue(CType(dRow("IdCompteBudgetaire"), Int32))

            '' Mapping Data properties and fields
            _CdComptabilite = dRow("CdComptabilite").ToString.Trim
            ' Only the accounting code is trimmed; the number and label are kept as stored, so any
            ' trailing spaces stay in the values that validation and the overlap check use.
            _NumCompte = dRow("NumCompte").ToString
            _Libelle = dRow("Libelle").ToString
            ' The start date is read without a null check, so a DBNull here makes CDate throw.
            _DtDebValidite = CDate(dRow("DtDebValidite"))
            ' A null end date becomes Date.MinValue. EstActif, IsValidForDate and OnValidating all
            ' read that value as an open-ended period.
            _DtFinValidite = If(dRow.IsNull("DtFinValidite"), Date.MinValue, CDate(dRow("DtFinValidite")))
        End Sub

        ''' <summary>
        ''' The base validation runs first. After that, only the first failing rule is reported, and
        ''' the two database checks run only once every local field check has passed, so incomplete
        ''' input never reaches the server.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnValidating(e)

            ' The Comptabilite setter stores an empty string when given Nothing, so clearing the
            ' accounting this way is caught here.
            If String.IsNullOrEmpty(Me.CodeComptabilite) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code comptabilite de ce compte est obligatoire !")
                e.Validated = False
            ElseIf String.IsNullOrEmpty(_NumCompte) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le numéro de ce compte est obligatoire !")
                e.Validated = False
            ElseIf String.IsNullOrEmpty(_Libelle) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le libellé de ce compte est obligatoire !")
                e.Validated = False
            ElseIf _DtDebValidite = Date.MinValue Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La date de début de validité de ce compte est obligatoire !")
                e.Validated = False
            ElseIf _DtFinValidite <> Date.MinValue AndAlso _DtFinValidite <= _DtDebValidite Then
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, "La date de fin de validité de ce compte ne peut être inférieure ou égale à la date de début de validité !")
                e.Validated = False
                'Control Chevauchements
            ElseIf EstChevauchement(Me) Then
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, "La période de validité de ce compte est incompatible avec les autres périodes de ce type de compte !")
                e.Validated = False
                'Control Cohérence des compte budgetaire utilisé
            ElseIf EstIncoherent(Me) Then
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, "La période de validité de ce compte est incompatible avec d'autres éléments utilisants ce compte !")
                e.Validated = False
            End If

        End Sub

        ''' <summary>
        ''' A used account is refused before any database delete is attempted, and it returns False
        ''' rather than throwing.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            If Me.EstUtilise Then
                UserMessage.MessageCritical(WarnTitleSuppressionImpossible, "Le compte budgetaire '{0} ({1})' ne peut être supprimé car il est utilisé dans des tarifications !", Me.LibelleComplet, Me.IdCompteBudgetaire)
                Return False
            End If

            ' The key is read before the base delete, so the cache eviction below uses the id the
            ' entity had when the delete began.
            Dim id As Integer = Me.IdCompteBudgetaire
            Dim deleted As Boolean = MyBase.Delete
            ' Only a successful delete evicts the entry, and only for this id; other cached
            ' accounts are left untouched.
            If deleted Then ResetDictionary(id)
            Return deleted
        End Function

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The business identity is the numeric key formatted with the invariant culture,
                ' so its text does not depend on the user's regional settings.
                Return Me.IdCompteBudgetaire.ToNumberInvariantString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Compte Budgetaire"
            End Get
        End Property

        Public ReadOnly Property IdCompteBudgetaire() As Integer
            Get
                ' The key lives in the base class as an untyped value and is converted to Integer
                ' on each read.
                Return CType(MyBase.DatabasePrimaryKeyValue, Integer)
            End Get
        End Property

        Private _CdComptabilite As String
        Public ReadOnly Property CodeComptabilite As String
            Get
                Return _CdComptabilite
            End Get
        End Property
        ''' <summary>
        ''' No Comptabilite object is stored: the getter looks one up from the code on each read.
        ''' The setter compares codes rather than objects and raises both property names, because
        ''' both derive from the one field.
        ''' </summary>
        Public Property Comptabilite As Comptabilite
            Get
                Return Comptabilite.GetComptabilite(_CdComptabilite)
            End Get
            Set(value As Comptabilite)
                Dim newCodeComptabilite As String = If(value Is Nothing, String.Empty, value.IdComptabilite)
                If Not Object.Equals(_CdComptabilite, newCodeComptabilite) Then
                    MyBase.OnPropertyChanging("CodeComptabilite", "Comptabilite")
                    _CdComptabilite = newCodeComptabilite
                    MyBase.OnPropertyChanged("CodeComptabilite", "Comptabilite")
                End If
            End Set
        End Property

        Private _NumCompte As String
        Public Property NumeroCompte() As String
            Get
                ' Turns a Nothing field into an empty string for callers; the field itself can
                ' still hold Nothing.
                If Not String.IsNullOrEmpty(_NumCompte) Then Return _NumCompte
                Return String.Empty
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_NumCompte, value) Then
                    ' LibelleComplet is also notified because it is built from this field.
                    MyBase.OnPropertyChanging("NumeroCompte", "LibelleComplet")
                    _NumCompte = value
                    MyBase.OnPropertyChanged("NumeroCompte", "LibelleComplet")
                End If
            End Set
        End Property

        Private _Libelle As String
        Public Property Libelle() As String
            Get
                Return _Libelle
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_Libelle, value) Then
                    ' LibelleComplet is notified here too, because it is built from the label.
                    MyBase.OnPropertyChanging("Libelle", "LibelleComplet")
                    _Libelle = value
                    MyBase.OnPropertyChanged("Libelle", "LibelleComplet")
                End If
            End Set
        End Property

        Public ReadOnly Property LibelleComplet() As String
            Get
                ' It reads the raw fields rather than the properties. For example, number "6061"
                ' and label "Fournitures" give "6061 - Fournitures".
                Return "{0} - {1}".ToFormatInvariant(_NumCompte, _Libelle)
            End Get
        End Property

        Private _DtDebValidite As Date
        Public Property DateDebutValidite() As Date
            Get
                Return _DtDebValidite
            End Get
            Set(ByVal value As Date)
                ' Object.Equals compares the boxed Date values, so assigning the same date again
                ' raises no change events.
                If Not Object.Equals(_DtDebValidite, value) Then
                    MyBase.OnPropertyChanging("DateDebutValidite")
                    _DtDebValidite = value
                    MyBase.OnPropertyChanged("DateDebutValidite")
                End If
            End Set
        End Property

        Private _DtFinValidite As Date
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

        Public ReadOnly Property EstActif() As Boolean
            Get
                ' Active here means no end date at all. An account whose end date is still in the
                ' future counts as not active by this property.
                Return _DtFinValidite = Date.MinValue
            End Get
        End Property

        Public ReadOnly Property EstUtilise() As Boolean
            Get
                ' Each read runs a stored procedure; the result is not cached on the entity.
                Return CompteBudgetaire.IsUsed(Me)
            End Get
        End Property

        ''' <summary>
        ''' Only the date parts are compared, and both bounds are inclusive. With a start on the 1st
        ''' and an end on the 31st, the 31st at 18:00 passes, but the following day fails the second
        ''' test.
        ''' </summary>
        Public Function IsValidForDate(ByVal dt As Date) As Boolean
            If dt.Date < Me.DateDebutValidite.Date Then
                Return False
            ElseIf Me.DateFinValidite <> Date.MinValue AndAlso dt.Date > Me.DateFinValidite.Date Then
                Return False
            Else
                Return True
            End If
        End Function

#End Region

        ''' <summary>
        ''' Reads one row by id directly from the database. Load treats a Nothing result as "no such
        ''' account".
        ''' </summary>
        Private Shared Function ReadData(ByVal idCompteBudgetaire As Integer) As DataRow
            Dim ProcStoredName As String = "dbo.sp_get_FAC_COMPTE_BUDGETAIRE_id"
            Dim dbParams As SqlParameter() = {
                New SqlParameter("@IdCompteBudgetaire", idCompteBudgetaire)
            }

            Return InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, ProcStoredName, dbParams)
        End Function

        ''' <summary>
        ''' Always reads from the database and skips the dictionary. UpdateDictionary uses it to
        ''' fill a cache miss.
        ''' </summary>
        Private Shared Function Load(ByVal idCompteBudgetaire As Integer) As CompteBudgetaire
            Dim dRow As DataRow = CompteBudgetaire.ReadData(idCompteBudgetaire)
            If dRow IsNot Nothing Then Return New CompteBudgetaire(dRow, 1)
            Return Nothing
        End Function

        ''' <summary>
        ''' Looks up the account matching the code and number that the procedure finds active at
        ''' dtActif. It returns Nothing when there is no row, and the result is not added to the
        ''' dictionary.
        ''' </summary>
        Public Shared Function Load(ByVal dtActif As Date, ByVal cdComptabilite As String, ByVal numCompte As String) As CompteBudgetaire
            Dim ProcStoredName As String = "dbo.sp_get_FAC_COMPTE_BUDGETAIRE_ActifNumComptabilite"
            Dim dbParams As SqlParameter() = {
                New SqlParameter("@Dt", dtActif),
                New SqlParameter("@NumCompte", numCompte),
                New SqlParameter("@CdComptabilite", cdComptabilite)
            }

            Dim dRow As DataRow = InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, ProcStoredName, dbParams)
            If dRow IsNot Nothing Then Return New CompteBudgetaire(dRow, 1)

            Return Nothing
        End Function

        Public Shared Function IsUsed(ByVal compt As CompteBudgetaire) As Boolean
            If compt Is Nothing Then Throw New ArgumentNullException("compt")

            Dim ProcStoredName As String = "dbo.sp_getUsed_FAC_COMPTE_BUDGETAIRE"
            Dim dbParams As SqlParameter() = {
                New SqlParameter("@CdCompteBudgetaire", compt.IdCompteBudgetaire)
            }

            Return CInt(InterServicesDataWorker.NewInstance.ExecuteScalar(CommandType.StoredProcedure, ProcStoredName, dbParams)) > 0
        End Function

        Public Shared Function EstChevauchement(ByVal compt As CompteBudgetaire) As Boolean
            If compt Is Nothing Then Throw New ArgumentNullException("compt")

            Dim ProcStoredName As String = "dbo.sp_getchevauchement_FAC_COMPTE_BUDGETAIRE"
            ' The parameters are declared with explicit SQL types and lengths; their values are
            ' filled in afterwards through FillParameter.
            Dim prmIdent As New SqlParameter("@IdCompteBudgetaire", SqlDbType.Int)
            Dim prmDebValid As New SqlParameter("@DtDebValidite", SqlDbType.DateTime)
            Dim prmFinValid As New SqlParameter("@DtFinValidite", SqlDbType.DateTime)
            Dim prmCodeCompt As New SqlParameter("@CdComptabilite", SqlDbType.VarChar, 3)
            Dim prmNumCompte As New SqlParameter("@NumCompte", SqlDbType.VarChar, 10)
            Dim dbParams As SqlParameter() = {prmIdent, prmDebValid, prmFinValid, prmCodeCompt, prmNumCompte}
            ' The worker from the With block is used only for ExecuteScalar; the parameter values
            ' are assigned inside the block but do not depend on it.
            With InterServicesDataWorker.NewInstance
                prmIdent.Value = SqlServerWorker.FillParameter(compt.IdCompteBudgetaire)
                prmDebValid.Value = SqlServerWorker.FillParameter(compt.DateDebutValidite)
                prmFinValid.Value = SqlServerWorker.FillParameter(compt.DateFinValidite)
                prmCodeCompt.Value = SqlServerWorker.FillParameter(compt.CodeComptabilite)
                prmNumCompte.Value = SqlServerWorker.FillParameter(compt.NumeroCompte)
                ' A count above zero means at least one conflicting period.
                Return CInt(.ExecuteScalar(CommandType.StoredProcedure, ProcStoredName, dbParams)) > 0
            End With
        End Function
        Public Shared Function EstIncoherent(ByVal compt As CompteBudgetaire) As Boolean
            If compt Is Nothing Then Throw New ArgumentNullException("compt")

            Dim ProcStoredName As String = "dbo.sp_getIncoherent_FAC_COMPTE_BUDGETAIRE"
            Dim prmIdent As New SqlParameter("@CdCompteBudgetaire", SqlDbType.Int)
            Dim prmDebValid As New SqlParameter("@DtDebValidite", SqlDbType.DateTime)
            Dim prmFinValid As New SqlParameter("@DtFinValidite", SqlDbType.DateTime)
            Dim dbParams As SqlParameter() = {prmIdent, prmDebValid, prmFinValid}

            With InterServicesDataWorker.NewInstance
                prmIdent.Value = SqlServerWorker.FillParameter(compt.IdCompteBudgetaire)
                prmDebValid.Value = SqlServerWorker.FillParameter(compt.DateDebutValidite)
                prmFinValid.Value = SqlServerWorker.FillParameter(compt.DateFinValidite)
                Return CInt(.ExecuteScalar(CommandType.StoredProcedure, ProcStoredName, dbParams)) > 0

            End With

        End Function

#Region "Fonctions d'accès au Dictionnaire mis à jour à la volée"

        ''' <summary>
        ''' The cache type maps each account id to its entity. Its second constructor keys every
        ''' item by IdCompteBudgetaire, so two items with the same id make Dictionary.Add throw.
        ''' </summary>
        <Serializable()> _
        Private NotInheritable Class CompteBudgetaireDictionary
            Inherits System.Collections.Generic.Dictionary(Of Integer, CompteBudgetaire)

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal queryResult As IEnumerable(Of CompteBudgetaire))
                MyBase.New()

                Dim EnumResult As IEnumerator(Of CompteBudgetaire) = Nothing
                Try
                    EnumResult = queryResult.GetEnumerator()
                    Do While EnumResult.MoveNext
                        Me.Add(EnumResult.Current.IdCompteBudgetaire, EnumResult.Current)
                    Loop
                Finally
                    ' The enumerator is disposed in Finally, so it is released even when Add
                    ' throws on a duplicate key.
                    If EnumResult IsNot Nothing Then EnumResult.Dispose()
                End Try
            End Sub

            Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
            End Sub

            <Security.SecurityCritical()> _
            Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

        End Class

        ''' <summary>
        ''' A single cache shared by every caller in the process. It stays Nothing until first
        ''' accessed through Dictionary.
        ''' </summary>
        Private Shared _DicCompte As CompteBudgetaireDictionary
        Private Shared ReadOnly Property Dictionary() As CompteBudgetaireDictionary
            Get
                ' The cache is created lazily and empty. After ResetDictionary sets the field to
                ' Nothing, the next access starts again from an empty cache.
                If _DicCompte Is Nothing Then
                    _DicCompte = New CompteBudgetaireDictionary()
                End If
                Return _DicCompte
            End Get
        End Property

        ''' <summary>
        ''' On a miss, one row is loaded and cached, then the lookup is retried. An id with no row
        ''' returns Nothing and is not remembered, so every later call for it queries the database
        ''' again.
        ''' </summary>
        Public Shared Function GetCompteBudgetaire(ByVal idCompteBudgetaire As Integer) As CompteBudgetaire
            If Dictionary.ContainsKey(idCompteBudgetaire) Then
                Return Dictionary(idCompteBudgetaire)
            Else
                CompteBudgetaire.UpdateDictionary(idCompteBudgetaire)
                If Dictionary.ContainsKey(idCompteBudgetaire) Then
                    Return Dictionary(idCompteBudgetaire)
                Else
                    Return Nothing
                End If
            End If
        End Function

        ''' <summary>
        ''' Takes the same miss path as GetCompteBudgetaire, so a successful check also leaves the
        ''' account in the cache.
        ''' </summary>
        Public Shared Function CompteBudgetaireExists(ByVal idCompteBudgetaire As Integer) As Boolean
            If Dictionary.ContainsKey(idCompteBudgetaire) Then
                Return True
            Else
                CompteBudgetaire.UpdateDictionary(idCompteBudgetaire)
                Return Dictionary.ContainsKey(idCompteBudgetaire)
            End If
        End Function

        ''' <summary>
        ''' Dictionary.Add would throw if the id were already present. Both callers reach this only
        ''' after ContainsKey has returned False.
        ''' </summary>
        Private Shared Sub UpdateDictionary(ByVal idCompteBudgetaire As Integer)
            Dim Compte As CompteBudgetaire = CompteBudgetaire.Load(idCompteBudgetaire)
            If Compte IsNot Nothing Then Dictionary.Add(idCompteBudgetaire, Compte)
        End Sub

        ''' <summary>
        ''' Drops the whole cache. Entities already handed to callers stay alive, but later lookups
        ''' load fresh copies.
        ''' </summary>
        Public Shared Sub ResetDictionary()
            CompteBudgetaire._DicCompte = Nothing
        End Sub

        ''' <summary>
        ''' Used by Delete. It does nothing when the cache has never been created or does not hold
        ''' the id.
        ''' </summary>
        Private Shared Sub ResetDictionary(ByVal idCompteBudgetaire As Integer)
            If CompteBudgetaire._DicCompte IsNot Nothing AndAlso CompteBudgetaire._DicCompte.ContainsKey(idCompteBudgetaire) Then
                CompteBudgetaire._DicCompte.Remove(idCompteBudgetaire)
            End If
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Classe de collection de CompteBudgetaire correspondante.
    ''' Généré par l'Assistant Génération Code.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class CompteBudgetaireCollection
        Inherits BaseUpdatableDataEntityCollection(Of CompteBudgetaire)

#Region "Properties, Fields and Constructors"

        ''' <summary>
        ''' Private, so new collections come only from the NewInstance factories.
        ''' </summary>
        Private Sub New()
            MyBase.New
        End Sub

        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Constructeurs de Collection"

        Public Shared Function NewInstance() As CompteBudgetaireCollection
            Return New CompteBudgetaireCollection()
        End Function

        ''' <summary>
        ''' The collection is filled from the given sequence through the base InitializeCollection.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of CompteBudgetaire)) As CompteBudgetaireCollection
            Dim newCol As CompteBudgetaireCollection = CompteBudgetaireCollection.NewInstance()
            newCol.InitializeCollection(queryResult)
            Return newCol
        End Function

        ''' <summary>
        ''' The public Load overloads lead to three private loaders: all accounts, those active at a
        ''' date, and those active at a date for one Comptabilite.
        ''' </summary>
        Public Shared Function Load() As CompteBudgetaireCollection
            Return CompteBudgetaireCollection.LoadAll(Nothing)
        End Function

        Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CompteBudgetaireCollection
            Return CompteBudgetaireCollection.LoadAll(handler)
        End Function

        Public Shared Function Load(ByVal dtActif As Date) As CompteBudgetaireCollection
            Return CompteBudgetaireCollection.LoadDt(dtActif, Nothing)
        End Function

        Public Shared Function Load(ByVal dtActif As Date, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CompteBudgetaireCollection
            Return CompteBudgetaireCollection.LoadDt(dtActif, handler)
        End Function

        ''' <summary>
        ''' compta is checked here because LoadDtOrga reads compta.IdComptabilite to build its
        ''' parameter.
        ''' </summary>
        Public Shared Function Load(ByVal dtActif As Date, ByVal compta As Comptabilite) As CompteBudgetaireCollection
            If compta Is Nothing Then Throw New ArgumentNullException("compta")
            Return CompteBudgetaireCollection.LoadDtOrga(dtActif, compta, Nothing)
        End Function

        Public Shared Function Load(ByVal dtActif As Date, ByVal compta As Comptabilite, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CompteBudgetaireCollection
            If compta Is Nothing Then Throw New ArgumentNullException("compta")
            Return CompteBudgetaireCollection.LoadDtOrga(dtActif, compta, handler)
        End Function

        ''' <summary>
        ''' Every loader follows the same order: connect the progress events, fetch the table, fill
        ''' the collection, disconnect the events. When the worker returns no table, the result is
        ''' Nothing rather than an empty collection.
        ''' </summary>
        Private Shared Function LoadAll(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CompteBudgetaireCollection
            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim newCol As CompteBudgetaireCollection = CompteBudgetaireCollection.NewInstance()

            BaseDataEntityCollection(Of CompteBudgetaire).ConnectDataProcessingEvents(newCol, worker, handler)
            ' The handler is also passed to GetDataTable, so progress reporting covers the fetch
            ' itself.
            Dim Data As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_COMPTE_BUDGETAIRE_All")
            If Data Is Nothing Then
                newCol = Nothing
            Else
                newCol.Fill(True, False, Data)
            End If
            BaseDataEntityCollection(Of CompteBudgetaire).DisconnectDataProcessingEvents(newCol, worker, handler)
            Return newCol

        End Function

        Private Shared Function LoadDt(ByVal dtActif As Date, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CompteBudgetaireCollection
            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim newCol As CompteBudgetaireCollection = CompteBudgetaireCollection.NewInstance()

            BaseDataEntityCollection(Of CompteBudgetaire).ConnectDataProcessingEvents(newCol, worker, handler)
            Dim dbParams As SqlParameter() = {
                New SqlParameter("@Dt", dtActif)
            }
            ' @Dt is the only filter; the procedure selects the accounts active at that date.
            Dim Data As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_COMPTE_BUDGETAIRE_Actif", dbParams)
            If Data Is Nothing Then
                newCol = Nothing
            Else
                newCol.Fill(True, False, Data)
            End If
            BaseDataEntityCollection(Of CompteBudgetaire).DisconnectDataProcessingEvents(newCol, worker, handler)
            Return newCol

        End Function



        Private Shared Function LoadDtOrga(ByVal dtActif As Date, ByVal compta As Comptabilite, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CompteBudgetaireCollection
            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim newCol As CompteBudgetaireCollection = CompteBudgetaireCollection.NewInstance()

            BaseDataEntityCollection(Of CompteBudgetaire).ConnectDataProcessingEvents(newCol, worker, handler)
            Dim dbParams As SqlParameter() = {
                New SqlParameter("@Dt", dtActif),
                New SqlParameter("@CdComptabilite", compta.IdComptabilite)
            }
            ' Adds the accounting code taken from compta to the date filter, so only that
            ' accounting's accounts active at dtActif are returned.
            Dim Data As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_COMPTE_BUDGETAIRE_ActifComptabilite", dbParams)
            If Data Is Nothing Then
                newCol = Nothing
            Else
                newCol.Fill(True, False, Data)
            End If
            BaseDataEntityCollection(Of CompteBudgetaire).DisconnectDataProcessingEvents(newCol, worker, handler)
            Return newCol

        End Function


#End Region


    End Class

End Namespace
