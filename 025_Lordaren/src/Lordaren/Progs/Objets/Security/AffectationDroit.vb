' Holds one assignment of a right type to a profile: the profile code, the application code, the
' right-type code and six permission flags. Instances are built from a profile and a right, loaded
' by id through a stored procedure, or filled from a DataRow. They are saved through one action
' procedure that receives a mode code. Validation rejects missing or unknown codes and a profile
' and right from different applications. Unless the entity is being deleted, it also rejects an
' assignment with every flag off. The serialize and deserialize overrides write and read the codes
' and flags in one fixed order.
Imports Lordaren.Progs.Data
Imports GallaTor.Data
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports GallaTor.Objets.Security
Imports GallaTor.UI.Core
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Security.Permissions

Namespace Lordaren.Progs.Objets.Security

    <Serializable()> _
    Public NotInheritable Class AffectationDroit : Inherits ProgsUpdatableDataEntity
        Implements IDroitAffecte, ICopyable(Of AffectationDroit)

#Region " Constructeurs "

        ''' <summary>
        ''' The application code is copied from the right, not from the profile. OnValidating later
        ''' rejects the pair if the profile belongs to another application. No key is set here; it
        ''' is assigned only after a successful insert.
        ''' </summary>
        Public Sub New(ByVal prof As Profil, ByVal droit As TypeDroit)

            MyBase.New()

            If prof Is Nothing Then Throw New ArgumentNullException("prof")
            If droit Is Nothing Then Throw New ArgumentNullException("droit")

            Me._CdProfil = prof.IdProfil
            Me._CdTypeDroit = droit.IdTypeDroit
            Me._CdApplication = droit.CodeApplication

        End Sub

        ''' <summary>
        ''' Permet de charger une instance à partir d'un datarow
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            MyBase.New(dRow, rowPosition)

        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)

        End Sub

        <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

#End Region

        ' int en cle primaire
        Private Shared Function ReadData(ByVal idDroitAffecte As Integer) As DataRow

            ' Fetches a single row by its integer key. Both Load and ReloadDataRow use this same
            ' procedure and parameter.
            Dim prms() As SqlParameter = {New SqlParameter("@IdDroitAffecte", idDroitAffecte)}

            Return ProgsDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "progs.sp_get_AUTH_DROITAFFECTE", prms)

        End Function

        ''' <summary>
        ''' Returns Nothing when the procedure yields no row; otherwise the row is wrapped with row
        ''' position 1.
        ''' </summary>
        Public Shared Function Load(ByVal idDroitAffecte As Integer) As AffectationDroit

            Dim dRow As DataRow = AffectationDroit.ReadData(idDroitAffecte)

            If dRow IsNot Nothing Then
                Return New AffectationDroit(dRow, 1)
            Else
                Return Nothing
            End If

        End Function

#Region " Protected Overrides "

        ''' <summary>
        ''' Field order here is a contract with InternalDeserializeOwnedData: the two integer codes,
        ''' then the right-type string, then the six flags. Adding or moving a field means changing
        ''' both methods together.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            With writer
                .WriteOptimized(Me._CdProfil)
                .WriteOptimized(Me._CdApplication)
                .WriteOptimized(Me._CdTypeDroit)
                .Write(Me._Acces)
                .Write(Me._Visualisation)
                .Write(Me._Execution)
                .Write(Me._Ajout)
                .Write(Me._Modification)
                .Write(Me._Suppression)
            End With

        End Sub

        ''' <summary>
        ''' Reads back in exactly the order written, so each Read call must match the type of the
        ''' value written at the same position.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                Me._CdProfil = .ReadOptimizedInt32
                Me._CdApplication = .ReadOptimizedInt32
                Me._CdTypeDroit = .ReadOptimizedString
                Me._Acces = .ReadBoolean
                Me._Visualisation = .ReadBoolean
                Me._Execution = .ReadBoolean
                Me._Ajout = .ReadBoolean
                Me._Modification = .ReadBoolean
                Me._Suppression = .ReadBoolean
            End With

        End Sub

        ''' <summary>
        ''' The clone comes from the base CopyCore and is cast back, so the base must produce an
        ''' AffectationDroit instance.
        ''' </summary>
        Public Function Copy() As AffectationDroit Implements ICopyable(Of AffectationDroit).Copy

            Return CType(MyBase.CopyCore(), AffectationDroit)

        End Function

#End Region

#Region " IEntityObject "

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String

            Get
                ' Before the first insert there is no key, and the identity shown is N/A.
                If Me.DatabasePrimaryKeyValue IsNot Nothing Then
                    Return Me.DatabasePrimaryKeyValue.ToString
                Else
                    Return "N/A"
                End If
            End Get

        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String

            Get
                Return "Affectation de profil"
            End Get

        End Property

#End Region

        ''' <summary>
        ''' The checks run after the base checks and stop at the first failure, so at most one
        ''' warning is shown per validation. Each failing branch sets e.Validated to False.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnValidating(e)
            ' A profile code of zero is treated as unset and is reported as missing rather than
            ' unknown.
            If Me._CdProfil = 0 Then
                UserMessage.MessageWarning(MyBase.WarnTitleSaisieIncomplete, "Le profil affecté est obligatoire !")
                e.Validated = False
            ElseIf Not Profil.ProfilExists(Me._CdProfil) Then
                UserMessage.MessageWarning(MyBase.WarnTitleSaisieNonValide, "Le code profil <{0}> est inconnu !", Me._CdProfil)
                e.Validated = False

            ElseIf String.IsNullOrEmpty(Me._CdTypeDroit) Then
                UserMessage.MessageWarning(MyBase.WarnTitleSaisieIncomplete, "Le type de droit est obligatoire !")
                e.Validated = False
            ElseIf Not TypeDroit.TypeDroitExists(Me._CdTypeDroit, Me._CdApplication) Then
                ' A right type is identified by its code together with its application. The same
                ' code under another application therefore counts as unknown.
                UserMessage.MessageWarning(MyBase.WarnTitleSaisieNonValide, "Le type de droit <[App_{0}]{1}> est inconnu !", Me._CdApplication, Me._CdTypeDroit)
                e.Validated = False
            ElseIf Me.Profil.CodeApplication <> Me.TypeDroit.CodeApplication Then
                UserMessage.MessageWarning(MyBase.WarnTitleSaisieNonValide, _
                                           "L'application correspondant au profil ({0}) n'est pas identique à celle correspondant au type de droit ({1}) !", _
                                           Me.Profil.CodeApplication, Me.TypeDroit.CodeApplication)
                e.Validated = False
            ElseIf Me.DataState <> DataState.Delete AndAlso
                (Not Me._Acces And Not Me._Visualisation And Not Me._Execution _
                And Not Me._Ajout And Not Me._Modification And Not Me._Suppression) Then
                ' Reached only when the entity is not being deleted and all six flags are False. A
                ' deletion may carry an all-off assignment.
                UserMessage.MessageWarning(MyBase.WarnTitleSaisieNonValide, "Aucune autorisation n'a été définie pour cette affection de droit.")
                e.Validated = False
            End If
        End Sub

        ''' <summary>
        ''' Column names must match those returned by the stored procedures. DirectCast needs each
        ''' column to hold exactly an Integer or a Boolean, so a DBNull in any of those columns
        ''' throws.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")
            MyBase.SetObjectDatabasePrimaryKeyValue(CInt(dRow.Item("IdDroitAffecte")))
            Me._CdProfil = DirectCast(dRow.Item("CdProfil"), Integer)
            Me._CdApplication = DirectCast(dRow.Item("CdApplication"), Integer)
            ' ToString turns a DBNull type code into an empty string, which validation then
            ' reports as missing.
            Me._CdTypeDroit = dRow.Item("CdTypeDroit").ToString()
            Me._Acces = DirectCast(dRow.Item("Acces"), Boolean)
            Me._Visualisation = DirectCast(dRow.Item("Visualisation"), Boolean)
            Me._Execution = DirectCast(dRow.Item("Execution"), Boolean)
            Me._Ajout = DirectCast(dRow.Item("Ajout"), Boolean)
            Me._Modification = DirectCast(dRow.Item("Modification"), Boolean)
            Me._Suppression = DirectCast(dRow.Item("Suppression"), Boolean)

        End Sub

        ''' <summary>
        ''' Enregistrement par progs.Action_AUTH_DROITAFFECTE ; une insertion relit l'IdDroitAffecte créé.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' The key is sent as DBNull for an insert and is filled in by the procedure on the way
            ' back. For every other mode it carries the current key.
            Dim pIdDroitAffecte As New SqlParameter("@IdDroitAffecte", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, Me.FillParameter(Me.IdDroitAffecte))}
            Dim ok As Boolean = Me.ProcessEntityWithUpdateResults(Me.ExecuteNonQuery(CommandType.StoredProcedure, "progs.Action_AUTH_DROITAFFECTE",
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = Me.FillParameter(mode)},
                pIdDroitAffecte,
                New SqlParameter("@CdProfil", SqlDbType.Int) With {.Value = Me.FillParameter(Me._CdProfil)},
                New SqlParameter("@CdApplication", SqlDbType.Int) With {.Value = Me.FillParameter(Me._CdApplication)},
                New SqlParameter("@CdTypeDroit", SqlDbType.VarChar, 50) With {.Value = Me.FillParameter(Me._CdTypeDroit)},
                New SqlParameter("@Acces", SqlDbType.Bit) With {.Value = Me.FillParameter(Me._Acces)},
                New SqlParameter("@Visualisation", SqlDbType.Bit) With {.Value = Me.FillParameter(Me._Visualisation)},
                New SqlParameter("@Execution", SqlDbType.Bit) With {.Value = Me.FillParameter(Me._Execution)},
                New SqlParameter("@Ajout", SqlDbType.Bit) With {.Value = Me.FillParameter(Me._Ajout)},
                New SqlParameter("@Modification", SqlDbType.Bit) With {.Value = Me.FillParameter(Me._Modification)},
                New SqlParameter("@Suppression", SqlDbType.Bit) With {.Value = Me.FillParameter(Me._Suppression)}))
            ' Only a successful insert stores the returned key, so IdDroitAffecte and
            ' IdentiteEntiteMetier point at the new row after the first save.
            If ok AndAlso mode = ModeInsert Then MyBase.SetObjectDatabasePrimaryKeyValue(CInt(pIdDroitAffecte.Value))
            Return ok
        End Function

        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Rereads the row stored under the current key, through the same procedure as
                ' Load.
                Return AffectationDroit.ReadData(Me.IdDroitAffecte)
            End Get
        End Property

#Region " Propriétés publiques "

        Public ReadOnly Property IdDroitAffecte() As Integer
            Get
                ' CInt turns a Nothing key into 0, so an assignment that has not yet been inserted
                ' reports 0.
                Return CInt(MyBase.DatabasePrimaryKeyValue)
            End Get
        End Property

        Public ReadOnly Property Profil() As Profil
            Get
                ' Checks existence first so that an unknown code yields Nothing instead of
                ' reaching GetProfil. NomProfil calls this getter twice, repeating both lookups
                ' each time.
                If Not Profil.ProfilExists(Me._CdProfil) Then Return Nothing
                Return Profil.GetProfil(Me._CdProfil)
            End Get
        End Property
        Public ReadOnly Property CodeProfil() As Integer
            Get
                Return Me._CdProfil
            End Get
        End Property
        Public ReadOnly Property NomProfil() As String
            Get
                If Me.Profil IsNot Nothing Then
                    Return Me.Profil.NomProfil
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property TypeDroit() As TypeDroit
            Get
                ' The lookup uses the code and the application together, the same pair that
                ' validation checks.
                If Not TypeDroit.TypeDroitExists(Me._CdTypeDroit, Me._CdApplication) Then Return Nothing
                Return TypeDroit.GetTypeDroit(Me._CdTypeDroit, Me._CdApplication)
            End Get
        End Property
        Public ReadOnly Property TypeDroitUniqueId() As String
            Get
                If Me.TypeDroit IsNot Nothing Then
                    Return Me.TypeDroit.UniqueId
                Else
                    Return String.Empty
                End If
            End Get
        End Property
        Public ReadOnly Property CodeTypeDroit() As String
            Get
                Return Me._CdTypeDroit
            End Get
        End Property

        Public ReadOnly Property Application() As LordarenApplication
            Get
                ' Same guard as Profil: an unknown application code gives Nothing.
                If Not LordarenApplication.ApplicationExists(Me._CdApplication) Then Return Nothing
                Return LordarenApplication.GetApplication(Me._CdApplication)
            End Get
        End Property
        Public ReadOnly Property CodeApplication() As Integer
            Get
                Return Me._CdApplication
            End Get
        End Property

        Public ReadOnly Property LibelleTypeDroit() As String
            Get
                If Me.TypeDroit IsNot Nothing Then
                    Return Me.TypeDroit.Libelle
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public Property Acces() As Boolean Implements IDroitAffecte.Acces
            Get
                Return Me._Acces
            End Get
            Set(ByVal value As Boolean)
                ' Every flag setter follows the same pattern. The change events fire only when the
                ' value actually differs, so assigning a flag its current value raises nothing.
                Dim valueClone As Boolean = value
                If Not Object.Equals(Me._Acces, valueClone) Then
                    MyBase.OnPropertyChanging("Acces")
                    Me._Acces = valueClone
                    MyBase.OnPropertyChanged("Acces")
                End If
            End Set
        End Property
        Public Property Visualisation() As Boolean Implements IDroitAffecte.Visualisation
            Get
                Return Me._Visualisation
            End Get
            Set(ByVal value As Boolean)
                Dim valueClone As Boolean = value
                If Not Object.Equals(Me._Visualisation, valueClone) Then
                    MyBase.OnPropertyChanging("Visualisation")
                    Me._Visualisation = valueClone
                    MyBase.OnPropertyChanged("Visualisation")
                End If
            End Set
        End Property
        Public Property Execution() As Boolean Implements IDroitAffecte.Execution
            Get
                Return Me._Execution
            End Get
            Set(ByVal value As Boolean)
                Dim valueClone As Boolean = value
                If Not Object.Equals(Me._Execution, valueClone) Then
                    MyBase.OnPropertyChanging("Execution")
                    Me._Execution = valueClone
                    MyBase.OnPropertyChanged("Execution")
                End If
            End Set
        End Property
        Public Property Ajout() As Boolean Implements IDroitAffecte.Ajout
            Get
                Return Me._Ajout
            End Get
            Set(ByVal value As Boolean)
                Dim valueClone As Boolean = value
                If Not Object.Equals(Me._Ajout, valueClone) Then
                    MyBase.OnPropertyChanging("Ajout")
                    Me._Ajout = valueClone
                    MyBase.OnPropertyChanged("Ajout")
                End If
            End Set
        End Property
        Public Property Modification() As Boolean Implements IDroitAffecte.Modification
            Get
                Return Me._Modification
            End Get
            Set(ByVal value As Boolean)
                Dim valueClone As Boolean = value
                If Not Object.Equals(Me._Modification, valueClone) Then
                    MyBase.OnPropertyChanging("Modification")
                    Me._Modification = valueClone
                    MyBase.OnPropertyChanged("Modification")
                End If
            End Set
        End Property
        Public Property Suppression() As Boolean Implements IDroitAffecte.Suppression
            Get
                Return Me._Suppression
            End Get
            Set(ByVal value As Boolean)
                Dim valueClone As Boolean = value
                If Not Object.Equals(Me._Suppression, valueClone) Then
                    MyBase.OnPropertyChanging("Suppression")
                    Me._Suppression = valueClone
                    MyBase.OnPropertyChanged("Suppression")
                End If
            End Set
        End Property

#End Region

#Region " Méthodes internes "

        ''' <summary>
        ''' Sets the code directly, with no change events and no check. Validation still requires
        ''' the new profile's application to equal the right type's application.
        ''' </summary>
        Friend Sub MajCodeProfil(ByVal cdProfil As Integer)

            Me._CdProfil = cdProfil

        End Sub

        ''' <summary>
        ''' Changes only the type code and leaves _CdApplication as it is, so the new code must
        ''' exist under that same application to pass validation.
        ''' </summary>
        Friend Sub MajCodeTypeDroit(ByVal cdTypeDroit As String)

            Me._CdTypeDroit = cdTypeDroit

        End Sub

#End Region

        ''' <summary>
        ''' Zero means no profile is set; OnValidating rejects it.
        ''' </summary>
        Private _CdProfil As Integer
        Private _CdApplication As Integer
        ''' <summary>
        ''' Used together with _CdApplication to find the TypeDroit.
        ''' </summary>
        Private _CdTypeDroit As String
        ''' <summary>
        ''' Six independent flags. At least one must be True for an assignment that is not being
        ''' deleted to pass validation.
        ''' </summary>
        Private _Acces As Boolean
        Private _Visualisation As Boolean
        Private _Execution As Boolean
        Private _Ajout As Boolean
        Private _Modification As Boolean
        Private _Suppression As Boolean

    End Class

End Namespace
