Option Explicit On
Option Infer Off

Imports GallaTor.Extensions
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.FastSerializer
Imports Lordaren.Core.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.InterServices.Objets
Imports Lordaren.Elevage.Data
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Security

Namespace Elevage.Objets.GestionCheptel

    ''' <summary>
    ''' Représente un type de complément du cheptel.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class TypeComplementCheptel
        Inherits EdeLordarenUpdatableDataEntity
        Implements ICopyable(Of TypeComplementCheptel)

#Region " Constructor "

        ''' <summary>
        ''' Instancie un nouveau type de complément de cheptel.
        ''' </summary>
        Public Sub New()
            MyBase.New(RegleAutorisationEntite.Obligatoire, RegleAutorisationEntite.Interdit, RegleAutorisationEntite.Interdit, RegleAutorisationEntite.Interdit)
            ' The identifier and label start empty rather than Nothing, so a new instance fails
            ' validation until both are set.
            _IdTypeComplement = String.Empty
            _LibTypeComplement = String.Empty
        End Sub

        ''' <summary>
        ''' Instancie un type de complément de cheptel depuis une ligne de données.
        ''' </summary>
        ''' <param name="dRow">Ligne à utiliser pour remplir l'instance.</param>
        ''' <param name="rowPosition">Position de la ligne dans la collection de résultats.</param>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Only Load uses this constructor, always with row position 1.
            MyBase.New(RegleAutorisationEntite.Obligatoire, RegleAutorisationEntite.Interdit, RegleAutorisationEntite.Interdit, RegleAutorisationEntite.Interdit, dRow, rowPosition)
        End Sub

#End Region

#Region " IDeserializationCallback & ISerializable Implementations "

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)

        End Sub

        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

#End Region

#Region " IFastSerializable "

        ''' <summary>
        ''' Sérialise les données propres du type type de complément du cheptel dans un <see cref="SerializationWriter"/>.
        ''' </summary>
        ''' <param name="writer">Le flux de sérialisation.</param>
        ''' <param name="context">Contexte de sérialisation (peut être <b>Nothing</b>).</param>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            MyBase.InternalSerializeOwnedData(writer, context)

            ' Write order must match the read order in InternalDeserializeOwnedData: base data
            ' first, then identifier, then label.
            writer.WriteOptimized(_IdTypeComplement)
            writer.WriteOptimized(_LibTypeComplement)

        End Sub

        ''' <summary>
        ''' Désérialise les données propres du type type de complément du cheptel depuis un <see cref="SerializationReader"/>.
        ''' </summary>
        ''' <param name="reader">Le flux de sérialisation.</param>
        ''' <param name="context">Contexte de sérialisation (peut être <b>Nothing</b>).</param>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            ' Base data is read before the identifier and label, mirroring
            ' InternalSerializeOwnedData. Reordering either side corrupts every stream already
            ' written.
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader

                _IdTypeComplement = .ReadOptimizedString()
                _LibTypeComplement = .ReadOptimizedString()

            End With

        End Sub

#End Region

#Region " ICopyable Implementation "

        ''' <summary>
        ''' Effectue une copie de cet instance de type type de complément du cheptel.
        ''' </summary>
        ''' <returns>Nouvelle instance de type type de complément du cheptel.</returns>
        Public Shadows Function Copy() As TypeComplementCheptel Implements ICopyable(Of TypeComplementCheptel).Copy

            ' DirectCast throws InvalidCastException if CopyCore returns an object of any other
            ' type.
            Return DirectCast(Me.CopyCore, TypeComplementCheptel)

        End Function

#End Region

#Region " BaseEdeLordarenUpdatableDataEntity Overrides "

        ''' <summary>
        ''' Prépare la ligne à utiliser pour recharger cette entité depuis la source de données sous-jacente, dans le cas où
        ''' celle-ci a été rechargée par un autre poste de travail ou un autre utilisateur.
        ''' </summary>
        ''' <remarks>
        ''' Le cas échéant, cette méthode est appelée avant l'exécution de la méthode de remplissage 
        ''' <see cref="M:BaseDataEntity.FillEntityFromDataRow(System.Data.DataRow, System.Int32)"/>.
        ''' </remarks>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Reloads by the current identifier and organisation code. If IdTypeComplement was
                ' changed since loading, this reads a different row, or none.
                Return ReadData(IdTypeComplement, CodeOrganisme)
            End Get
        End Property

        ''' <summary>
        ''' Enregistre les modifications des données de l'instance de type type de complément du cheptel en cours
        ''' dans la source de données sous-jacente.
        ''' </summary>
        ''' <param name="mode">Mode d'enregistrement.</param>
        ''' <returns><b>True</b> si les données ont correctement été enregistrées, <b>False</b> sinon.</returns>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean

            Dim result As QueryResult

            ' Définition des entrées 
            Dim pMODE As New SqlParameter("@MODE", SqlDbType.Char, 1)
            ' The identifier goes out as VarChar 10 and the label as VarChar 100. The organisation
            ' code is a fixed Char 5.
            Dim pIdTypeComplement As New SqlParameter("@IdTypeComplement", SqlDbType.VarChar, 10)
            Dim pCDORGANISME As New SqlParameter("@CdOrganisme", SqlDbType.Char, 5)
            Dim pLibTypeComplement As New SqlParameter("@LibTypeComplement", SqlDbType.VarChar, 100)

            pMODE.Value = FillParameter(mode)
            pIdTypeComplement.Value = FillParameter(IdTypeComplement)
            pCDORGANISME.Value = FillParameter(CodeOrganisme)
            pLibTypeComplement.Value = FillParameter(LibelleTypeComplement)

            ' One procedure serves every save action; the one-character mode tells it which one to
            ' perform.
            result = ExecuteNonQuery(CommandType.StoredProcedure, _
                        "ref.Action_CHEP_TYPE_COMPLEMENT", _
                        pMODE, pIdTypeComplement, pCDORGANISME, pLibTypeComplement)

            ' How the query result counts as success is decided by the base class.
            Return ProcessEntityWithUpdateResults(result)
        End Function

        ''' <summary>
        ''' Remplit les données de l'instance de type type de complément du cheptel en cours depuis la ligne correspondante 
        ''' issue de la requête de détail, dans le cas où cette instance est chargée par identifiant.
        ''' </summary>
        ''' <param name="dRow">Ligne à utiliser pour remplir l'instance.</param>
        ''' <param name="rowPosition">Position de la ligne à utiliser dans la collection de résultats de la requête de détail.</param>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            With dRow

                ' Column names must match the result set of the detail procedure. A DBNull column
                ' becomes an empty string through ToString, which then fails validation.
                _IdTypeComplement = .Item("IdTypeComplement").ToString()
                ' Set through the base class because the CodeOrganisme shadowed here is read-only.
                MyBase.CodeOrganisme = .Item("CdOrganisme").ToString()
                _LibTypeComplement = .Item("LibTypeComplement").ToString()

            End With

        End Sub

#End Region

#Region " BaseDataEntity Overrides "

        ''' <summary>
        ''' Contrôle la validité des données avant sauvegarde.
        ''' </summary>
        ''' <param name="e">Arguments de l'événement permettant le contrôle de validation.</param>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)

            ' Checks run in order and stop at the first failure, so the user sees one message at a
            ' time.
            If e Is Nothing Then Throw New ArgumentNullException("e")

            MyBase.OnValidating(e)

            ' L'organisme doit toujours être renseigné.
            If String.IsNullOrEmpty(Me.CodeOrganisme) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code orgganisme propiétaire de ce type de complément est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' L'identifiant du type de complément doit toujours être renseigné.
            If String.IsNullOrEmpty(_IdTypeComplement) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code de ce type de complément est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' Le libellé du type de complément doit toujours être renseigné.
            If String.IsNullOrEmpty(_LibTypeComplement) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le libellé de ce type de complément est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' Seulement pour un nouveau type de complément
            If Me.DataState = DataState.[New] Then

                ' On ne peut pas ajouter un type de complément avec un identifiant déjà utilisé.
                If IdExists(Me.Organisme, Me) Then
                    UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code '{0}' n'est pas valide car il est déjà utilisé dans une autre type de complément !", _IdTypeComplement)
                    e.Validated = False
                    Exit Sub
                End If

            End If

        End Sub

        ''' <summary>
        ''' Supprime le type de complément du cheptel dans la source de données sous-jacente.
        ''' </summary>
        ''' <returns><b>True</b> si la suppression a eu lieu, <b>False</b> sinon.</returns>
        Public Overrides Function Delete() As Boolean

            ' EstUtilise queries the database and throws ArgumentNullException when Organisme is
            ' Nothing.
            If Me.EstUtilise Then

                UserMessage.MessageCritical(WarnTitleSuppressionImpossible, _
                                            "Le type de complément '" & _IdTypeComplement & _
                                            "' ne peut être supprimée car il y a des compléments rattachées !")

                Return False

            End If

            ' The base deletion is reached only when no complement uses this type.
            Return MyBase.Delete

        End Function

#End Region

#Region " BaseLordarenEntity Overrides "

        ''' <summary>
        ''' Retourne l'identité métier de l'objet métier est courant.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return IdTypeComplement
            End Get
        End Property

        ''' <summary>
        ''' Retourne le libellé de l'objet métier est courant.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Type de complement cheptel"
            End Get
        End Property

#End Region

#Region " Properties "

        Private _IdTypeComplement As String

        ''' <summary>
        ''' Obtient ou définit l'identifiant du type de complément de cheptel.
        ''' </summary>
        Public Property IdTypeComplement() As String
            Get
                Return _IdTypeComplement
            End Get
            Set(ByVal value As String)
                ' Object.Equals also handles Nothing. Notifications fire only on a real change:
                ' changing before the assignment, changed after it.
                If Not [Object].Equals(_IdTypeComplement, value) Then
                    OnPropertyChanging(New String() {"IdTypeComplement"})
                    _IdTypeComplement = value
                    OnPropertyChanged(New String() {"IdTypeComplement"})
                End If
            End Set
        End Property

        ''' <summary>
        ''' Obtient le code de l'organisme du type de complément de cheptel.
        ''' </summary>
        Public Shadows ReadOnly Property CodeOrganisme() As String
            Get
                ' No setter: the code changes only through Organisme or when a row is loaded.
                Return MyBase.CodeOrganisme
            End Get
        End Property

        ''' <summary>
        ''' Obtient ou définit l'organisme du type de complément de cheptel.
        ''' </summary>
        Public Shadows Property Organisme() As Organisme
            Get
                Return MyBase.Organisme
            End Get
            Set(ByVal value As Organisme)
                MyBase.Organisme = value
            End Set
        End Property

        Private _LibTypeComplement As String

        ''' <summary>
        ''' Obtient ou définit le libelle du type de complément de cheptel.
        ''' </summary>
        Public Property LibelleTypeComplement() As String
            Get
                Return _LibTypeComplement
            End Get
            Set(ByVal value As String)
                If Not [Object].Equals(_LibTypeComplement, value) Then
                    OnPropertyChanging(New String() {"LibelleTypeComplement"})
                    _LibTypeComplement = value
                    OnPropertyChanged(New String() {"LibelleTypeComplement"})
                End If
            End Set
        End Property

        ''' <summary>
        ''' Indique si des compléments utilisent ce type de complément.
        ''' </summary>
        Public ReadOnly Property EstUtilise() As Boolean
            Get
                ' Every read runs a stored procedure; cache the value if it is needed repeatedly.
                Return IsUsed(Organisme, Me)
            End Get
        End Property

#End Region

#Region " Functions "

        ''' <summary>
        ''' Retourne le nombre de compléments de ce type pour un cheptel à une date donnée.
        ''' </summary>
        ''' <param name="chept">Le cheptel concerné.</param>
        ''' <param name="dt">Le date de consultation.</param>
        ''' <returns>Nombre de compléments trouvés.</returns>
        Public Function GetComplementCount(ByVal chept As Cheptel, ByVal dt As Date) As Integer

            ' The count itself is delegated to ComplementCheptel, for this type and the given
            ' date.
            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            Return ComplementCheptel.GetCount(chept, Me, dt)

        End Function

        ''' <summary>
        ''' Indique si un complément est actif pour cet instance de type de complément chez un cheptel donné.
        ''' </summary>
        ''' <param name="chept">Le cheptel concerné.</param>
        ''' <param name="dt">La date de consultation.</param>
        ''' <returns><b>True</b> si un complément est actif, <b>False</b> sinon.</returns>
        Public Function IsComplementActif(ByVal chept As Cheptel, ByVal dt As Date) As Boolean

            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            Return ComplementCheptel.IsActif(chept, Me, dt)

        End Function

#End Region

#Region " Shared "

        Private Shared Function ReadData(ByVal idTypeComplement As String, ByVal codeOrganisme As String) As DataRow

            Return EdeDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, _
                   "ref.sp_get_CHEP_TYPE_COMPLEMENT", _
                   New SqlParameter("@IdTypeComplement", idTypeComplement), _
                   New SqlParameter("@CdOrganisme", codeOrganisme))

        End Function

        ''' <summary>
        ''' Charge un type de complément du cheptel.
        ''' </summary>
        ''' <param name="idTypeComplement">Identifiant du type de complément.</param>
        ''' <param name="codeOrganisme">Code de l'organisme</param>
        ''' <returns>Instance ayant les données rechargées.</returns>
        Public Shared Function Load(ByVal idTypeComplement As String, ByVal codeOrganisme As String) As TypeComplementCheptel

            Dim dr As DataRow = ReadData(idTypeComplement, codeOrganisme)
            ' Returns Nothing when no row matches the identifier and organisation.
            If dr IsNot Nothing Then
                Return New TypeComplementCheptel(dr, 1)
            End If
            Return Nothing

        End Function

        Public Shared Function IsUsed(ByVal orga As Organisme, ByVal typCompl As TypeComplementCheptel) As Boolean

            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            If typCompl Is Nothing Then Throw New ArgumentNullException("typCompl")

            ' The procedure returns a count of uses; any value above zero means in use. Its
            ' parameter is named @CdTypeComplement, unlike the @IdTypeComplement of the other
            ' procedures.
            Return CInt(EdeDataWorker.NewInstance() _
                   .ExecuteScalar(CommandType.StoredProcedure, _
                          "ref.sp_getused_CHEP_TYPE_COMPLEMENT", _
                          New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                          New SqlParameter("@CdTypeComplement", typCompl.IdTypeComplement))) > 0

        End Function

        Public Shared Function IdExists(ByVal orga As Organisme, ByVal typCompl As TypeComplementCheptel) As Boolean

            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            If typCompl Is Nothing Then Throw New ArgumentNullException("typCompl")

            ' Matches on organisation and identifier only. The instance's own saved row therefore
            ' also counts.
            Return CInt(EdeDataWorker.NewInstance() _
                   .ExecuteScalar(CommandType.StoredProcedure, _
                          "ref.sp_getexists_CHEP_TYPE_COMPLEMENT", _
                          New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                          New SqlParameter("@IdTypeComplement", typCompl.IdTypeComplement))) > 0

        End Function

#End Region

    End Class

End Namespace
