' Holds one numbered VersionListeCompta for a cotisation type and manages its persistence,
' validation and deletion. A new version gets its number from the database at construction time,
' as the current maximum for the cotisation type plus one, and is stamped with the current user
' and time. Rows are read by id, or by cotisation code and number, through stored procedures.
' FillEntityFromDataRow copies them in, and InternalSaveEntityToDatabase writes them back through
' one action procedure. GetMaxNumVersion is the shared pivot: the constructor, EstDernier, Delete
' and LoadLast all rely on it, and Delete accepts only the highest-numbered version.
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core
Imports Lordaren.Core.Objets
Namespace Objets
    ''' <summary>
    ''' Réprésente une version de liste pour un Type Config. cotisation
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public NotInheritable Class VersionListeCompta
        Inherits BaseLordarenUpdatableDataEntity
        Implements ICopyable(Of VersionListeCompta)

#Region "New, Serialization and Deserialization"

        Public Sub New(typeCotis As TypeCotisation)
            MyBase.New(RegleAutorisationEntite.AccordNonOuOui,
                       RegleAutorisationEntite.AccordNonOuOui,
                       RegleAutorisationEntite.AccordNonOuOui,
                       RegleAutorisationEntite.AccordNonOuOui)
            If typeCotis Is Nothing Then
                Throw New ArgumentNullException("typeCotis")
            End If
            ' Truncated to 10 characters, the size of the VarChar @Utilisateur parameter used when
            ' saving.
            _Utilisateur = CurrentUser.GetNomUtilisateurTruncated(10)
            _DtEditVersion = Date.Now()
            _Commentaire = String.Empty
            'Valeurs par défaut
            Organisme = typeCotis.Organisme
            ' The number is fixed here from the database state at construction: a maximum of 3
            ' gives 4, and no existing version (0) gives 1. Byte plus 1 is computed as Integer, so
            ' a maximum of 255 makes CByte(256) throw OverflowException.
            _NumVersion = CByte(GetMaxNumVersion(typeCotis) + 1)
            _CdTypeCotisation = typeCotis.IdTypeCotisation
        End Sub

        ''' <summary>
        ''' Used by the Load overloads; the row is handed to the base constructor.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(RegleAutorisationEntite.AccordNonOuOui,
                      RegleAutorisationEntite.AccordNonOuOui,
                      RegleAutorisationEntite.AccordNonOuOui,
                      RegleAutorisationEntite.AccordNonOuOui,
                       dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        ' This code is used for serialization.
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        'Ces champs ne seront sérialisés que lors de la copie locale d'un document brouillon
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            ' The write order must match InternalDeserializeOwnedData: base data, code, version
            ' number, edit date, user, comment. The version number is written as a plain byte and
            ' read back with ReadByte; the other fields use the optimized encodings paired with
            ' the ReadOptimized calls.
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_CdTypeCotisation)
            writer.Write(_NumVersion)
            writer.WriteOptimized(_DtEditVersion)
            writer.WriteOptimized(_Utilisateur)
            writer.WriteOptimized(_Commentaire)
        End Sub

        'Ces champs ne seront sérialisés que lors de la copie locale d'un document brouillon
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                _CdTypeCotisation = .ReadOptimizedInt32()
                _NumVersion = .ReadByte()
                _DtEditVersion = .ReadOptimizedDateTime()
                _Utilisateur = .ReadOptimizedString()
                _Commentaire = .ReadOptimizedString()
            End With
        End Sub

        Public Function Copy() As VersionListeCompta Implements ICopyable(Of VersionListeCompta).Copy
            Return DirectCast(CopyCore(), VersionListeCompta)
        End Function

#End Region

        'Used On Load, On Reload and After Update
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Re-reads the row by the current IdVersion, through the same ReadData call used
                ' by Load(idVersion).
                Return ReadData(Me.IdVersion)
            End Get
        End Property

        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If
            ' CInt, CByte and CDate throw on DBNull, so IdVersion, CdTypeCotisation, NumVersion
            ' and DtEditVersion must be present. CdOrganisme and Utilisateur become empty strings
            ' through ToString.
            SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdVersion")))
            _CdTypeCotisation = CInt(dRow("CdTypeCotisation"))
            ' Goes through the CodeOrganisme property, which forwards to the base class.
            CodeOrganisme = dRow("CdOrganisme").ToString
            _NumVersion = CByte(dRow("NumVersion"))
            _DtEditVersion = CDate(dRow("DtEditVersion"))
            _Utilisateur = dRow("Utilisateur").ToString
            ' A null comment becomes an empty string, matching the constructor's default value.
            _Commentaire = If(Not dRow.IsNull("Commentaire"), dRow("Commentaire").ToString, String.Empty)
        End Sub

        ''' <summary>Sauvegarder en base cette entité métier</summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' The key parameter is InputOutput: an insert sends DBNull and receives the new key
            ' back, and other modes send the current IdVersion.
            Dim pIdVersion As New Microsoft.Data.SqlClient.SqlParameter("@IdVersion", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdVersion))}
            Dim qr As GallaTor.Data.QueryResult = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_VERSION_LISTE_COMPTA",
                New Microsoft.Data.SqlClient.SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdVersion,
                New Microsoft.Data.SqlClient.SqlParameter("@CdTypeCotisation", SqlDbType.Int) With {.Value = FillParameter(Me._CdTypeCotisation)},
                New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(Me.CodeOrganisme)},
                New Microsoft.Data.SqlClient.SqlParameter("@NumVersion", SqlDbType.TinyInt) With {.Value = FillParameter(Me._NumVersion)},
                New Microsoft.Data.SqlClient.SqlParameter("@DtEditVersion", SqlDbType.DateTime) With {.Value = FillParameter(Me._DtEditVersion)},
                New Microsoft.Data.SqlClient.SqlParameter("@Utilisateur", SqlDbType.VarChar, 10) With {.Value = FillParameter(Me._Utilisateur)},
                New Microsoft.Data.SqlClient.SqlParameter("@Commentaire", SqlDbType.VarChar, 255) With {.Value = FillParameter(Me._Commentaire)})
            ' The new key is read back only when the base class reports success on an insert.
            Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
            ' Sur une insertion, la procédure rend la clé créée.
            If success AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdVersion.Value))
            Return success
        End Function

        Protected Overrides Sub OnValidating(e As GallaTor.Objets.Core.ValidatingEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If
            ' Base checks run first. The checks below then stop at the first failure and show a
            ' single warning, in this order: cotisation type, user, version number, edit date.
            ' TypeCotisation does a lookup by code on every read.
            MyBase.OnValidating(e)
            'Controles
            If (Me.TypeCotisation Is Nothing) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le type de la cotisation n'est pas défini !")
                e.Validated = False
                Exit Sub
            End If

            ' A user name made only of whitespace fails as well as an empty one.
            If String.IsNullOrWhiteSpace(_Utilisateur) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'utilisateur qui a créé cette liste est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' Zero is refused because GetMaxNumVersion uses 0 to mean that no version exists.
            If _NumVersion = 0 Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le numéro de version pour cette liste est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' Comparing a Date to Nothing tests for the type's default value, DateTime.MinValue,
            ' not for a missing object.
            If _DtEditVersion = Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La date d'édition pour cette liste est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
        End Sub

        Public Overrides Function Delete() As Boolean
            ' Only the highest-numbered version can be deleted. Example: with versions 1 to 3,
            ' deleting 2 shows the critical message and returns False without calling the base,
            ' while deleting 3 proceeds. If the cotisation type cannot be resolved, EstDernier is
            ' False and deletion is refused as well.
            If Me.EstDernier = False Then
                UserMessage.MessageCritical(WarnTitleSuppressionImpossible, "La version '{0}' de la liste pour le type de cotisation n°{1} ne peut être supprimée car ce n'est pas la dernière version de cette campagne !", _NumVersion, _CdTypeCotisation)
                Return False
            End If
            Return MyBase.Delete()
        End Function

#Region "Propriétés Métiers"

        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return Me.IdVersion.ToNumberInvariantString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Version d'une liste compta."
            End Get
        End Property

        Public ReadOnly Property IdVersion As Integer
            Get
                Return CInt(Me.DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' Re-exposes the base Organisme; reads and writes go straight to the base class.
        ''' </summary>
        Public Overloads Property Organisme As Lordaren.InterServices.Objets.Organisme
            Get
                Return MyBase.Organisme
            End Get
            Set(value As Lordaren.InterServices.Objets.Organisme)
                MyBase.Organisme = value
            End Set
        End Property

        ''' <summary>
        ''' Propriété qui peut être modifiée directement par l'utilisateur,
        ''' et que le framework réplique dans la propriété Organisme
        ''' </summary>
        '''
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044:PropertiesShouldNotBeWriteOnly")>
        Public Overloads Property CodeOrganisme() As String
            Get
                Return MyBase.CodeOrganisme
            End Get
            Set(value As String)
                MyBase.CodeOrganisme = value
            End Set
        End Property

        Public ReadOnly Property CodeTypeCotisation As Integer
            Get
                Return _CdTypeCotisation
            End Get
        End Property
        Private _CdTypeCotisation As Integer

        ''' <summary>
        ''' Read-only, so the number is changed only by the constructor, a row load or
        ''' deserialization.
        ''' </summary>
        Public ReadOnly Property NumeroVersion As Byte
            Get
                Return _NumVersion
            End Get
        End Property
        Private _NumVersion As Byte

        Public Property DateEditionVersion() As Date
            Get
                Return _DtEditVersion
            End Get
            Set(value As Date)
                If Not Object.Equals(_DtEditVersion, value) Then
                    OnPropertyChanging("DateEditionVersion")
                    _DtEditVersion = value
                    OnPropertyChanged("DateEditionVersion")
                End If
            End Set
        End Property
        Private _DtEditVersion As Date

        ''' <summary>
        ''' Read-only as well; it is filled by the constructor from the current user, by a row load
        ''' or by deserialization.
        ''' </summary>
        Public ReadOnly Property Utilisateur() As String
            Get
                Return _Utilisateur
            End Get
        End Property
        Private _Utilisateur As String

        Public Property Commentaire() As String
            Get
                Return _Commentaire
            End Get
            Set(value As String)
                If Not Object.Equals(_Commentaire, value) Then
                    OnPropertyChanging("Commentaire")
                    _Commentaire = value
                    OnPropertyChanged("Commentaire")
                End If
            End Set
        End Property
        Private _Commentaire As String

        Public ReadOnly Property EstDernier As Boolean
            Get
                ' Each read costs a cotisation type lookup plus a maximum query, and an unresolved
                ' type gives False.
                If Me.TypeCotisation Is Nothing Then
                    Return False
                End If
                Dim n As Byte = GetMaxNumVersion(Me.TypeCotisation)
                ' Example: with a database maximum of 4, a loaded version 4 gives True and version
                ' 3 gives False. A new unsaved version numbered 5 also gives False until its row
                ' is saved.
                Return _NumVersion = n
            End Get
        End Property

        ''' <summary>
        ''' Type de cotisation auquel appartient la liste
        ''' </summary>
        Public ReadOnly Property TypeCotisation As TypeCotisation
            Get
                ' Not cached: each read looks the object up again from the code.
                Return TypeCotisation.GetTypeCotisation(_CdTypeCotisation)
            End Get
        End Property

        Public ReadOnly Property LibelleTypeCotisation As String
            Get
                ' Read once into a local so the lookup runs a single time per call.
                Dim typeCot As Objets.TypeCotisation = Me.TypeCotisation
                If typeCot IsNot Nothing Then
                    Return typeCot.Libelle
                End If
                Return String.Empty
            End Get
        End Property
#End Region

#Region "Méthodes de classe spécifiques aux entités documents"

        ''' <summary>
        ''' Writes the cotisation code and its organisme id into the row inside BeginEdit/EndEdit. A
        ''' Nothing cotisation type leaves the row untouched.
        ''' </summary>
        Private Shared Sub SetDefaultValues(ByVal dRow As DataRow, typeCotis As TypeCotisation)
            If typeCotis Is Nothing Then
                Exit Sub
            End If
            dRow.BeginEdit()
            dRow("CdTypeCotisation") = typeCotis.IdTypeCotisation
            dRow("CdOrganisme") = typeCotis.Organisme.IdOrganisme
            dRow.EndEdit()
        End Sub

        Private Shared Function ReadData(idVersion As Integer) As DataRow
            Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance().GetDataRow(
                CommandType.StoredProcedure,
                "dbo.sp_get_FAC_VERSION_LISTE_COMPTA",
                New Microsoft.Data.SqlClient.SqlParameter("@IdVersion", idVersion))
        End Function

        Public Shared Function Load(idVersion As Integer) As VersionListeCompta
            ' Returns Nothing when no row matches the id.
            Dim dRow As DataRow = ReadData(idVersion)
            If dRow IsNot Nothing Then
                Return New VersionListeCompta(dRow, 1)
            End If
            Return Nothing
        End Function

        Public Shared Function Load(typeCotis As TypeCotisation,
                                     numVersion As Byte) As VersionListeCompta
            ' Unlike Load(idVersion), a Nothing argument throws. The row is looked up by
            ' cotisation code and version number.
            If typeCotis Is Nothing Then
                Throw New ArgumentNullException("typeCotis")
            End If
            Dim dRow As DataRow = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance().GetDataRow(
                CommandType.StoredProcedure,
                "dbo.sp_get_FAC_VERSION_LISTE_COMPTA_TypeCotisationVersion",
                New Microsoft.Data.SqlClient.SqlParameter("@CdTypeCotisation", typeCotis.IdTypeCotisation),
                New Microsoft.Data.SqlClient.SqlParameter("@NumVersion", numVersion))
            If dRow IsNot Nothing Then
                Return New VersionListeCompta(dRow, 1)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Le numéro de version commence à 1. 0 indique qu'aucune version de liste n'a été trouvée
        ''' </summary>
        ''' <param name="typeCotis">Type Cotisation</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetMaxNumVersion(typeCotis As TypeCotisation) As Byte
            If typeCotis Is Nothing Then
                Throw New ArgumentNullException("typeCotis")
            End If
            Dim res As Object = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance().ExecuteScalar(
                                                    CommandType.StoredProcedure,
                                                    "dbo.sp_getmax_FAC_VERSION_LISTE_COMPTA",
                                                    New Microsoft.Data.SqlClient.SqlParameter("@CdTypeCotisation", typeCotis.IdTypeCotisation))
            ' A Nothing or DBNull scalar becomes 0. Any other value goes through CByte, which
            ' throws OverflowException above 255.
            Return If(res Is Nothing OrElse res Is DBNull.Value, CByte(0), CByte(res))
        End Function

        ''' <summary>
        ''' Charge la dernière version de liste existante pour le type de cotisation donnée
        ''' </summary>
        ''' <param name="typeCotis">Type de cotisation</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function LoadLast(typeCotis As TypeCotisation) As VersionListeCompta
            If typeCotis Is Nothing Then
                Throw New ArgumentNullException("typeCotis")
            End If
            Dim lastvers As Byte = GetMaxNumVersion(typeCotis)
            ' A zero maximum returns Nothing without a second query. Otherwise two round trips are
            ' made, first the maximum and then the row, and the result is Nothing if the second
            ' call finds no row.
            If lastvers = 0 Then
                Return Nothing
            End If
            Return Load(typeCotis, lastvers)
        End Function

#End Region

    End Class

End Namespace
