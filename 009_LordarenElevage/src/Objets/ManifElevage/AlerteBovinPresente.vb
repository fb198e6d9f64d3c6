' Represents one alert attached to a presented bovine, identified by IdAlerte and linked to the
' animal by CdBovin. Values arrive either from a database row through FillEntityFromDataRow or
' from the fast serializer. They go back through the ede.Action_MANELV_ALERTES stored procedure
' once OnValidating has passed. An alert counts as lifted when its lift date differs from
' Date.MinValue, and LeverAlerte and ReactiverAlerte switch that state by setting the date and the
' user together. The audit fields are read-only and filled only from stored data, so a new entity
' reports the current time and user instead.
Imports System.Runtime.Serialization
Imports Microsoft.Data.SqlClient
Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Objets.Core
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core

Namespace Objets.ManifElevage

    <Serializable()>
    Public NotInheritable Class AlerteBovinPresente
        Inherits EdeUpdatableDataEntity
        Implements ICopyable(Of AlerteBovinPresente)

#Region "Constructeurs (Public, privés, private ReadOnly)"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Load uses this to build an entity from a row fetched by ReadData.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Int32)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region "Implémentation de l'interface ISerializable"

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Sérialisation"

        ''' <summary>
        ''' Fields are written in a fixed order that InternalDeserializeOwnedData reads back one for
        ''' one. Adding, removing or reordering a field here without the same change there shifts
        ''' every later field out of place.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_CdBovin)
            ' The byte code uses the plain Write overload, matched by ReadByte on the reading
            ' side, unlike the optimized calls around it.
            writer.Write(_Code)
            writer.WriteOptimized(_Libelle)
            writer.WriteOptimized(_Commentaire)
            writer.WriteOptimized(_DtLevee)
            writer.WriteOptimized(_UserLevee)
            writer.WriteOptimized(_DCRE)
            writer.WriteOptimized(_UCRE)
            writer.WriteOptimized(_DMAJ)
            writer.WriteOptimized(_UMAJ)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            ' Base data is read first, mirroring the write side, so the stream position lines up
            ' with this class's fields.
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                _CdBovin = .ReadOptimizedInt32()
                _Code = .ReadByte()
                _Libelle = .ReadOptimizedString()
                _Commentaire = .ReadOptimizedString()
                _DtLevee = .ReadOptimizedDateTime()
                _UserLevee = .ReadOptimizedString()
                _DCRE = .ReadOptimizedDateTime()
                _UCRE = .ReadOptimizedString()
                _DMAJ = .ReadOptimizedDateTime()
                _UMAJ = .ReadOptimizedString()
            End With
        End Sub

#End Region

#Region "Implémentation de l'interface ICopyable"

        ''' <summary>
        ''' Delegates to the base CopyCore and casts the result back, which requires CopyCore to
        ''' return an instance of this class.
        ''' </summary>
        Public Shadows Function Copy() As AlerteBovinPresente Implements ICopyable(Of AlerteBovinPresente).Copy
            Return CType(MyBase.CopyCore, AlerteBovinPresente)
        End Function

#End Region

#Region "Implémentation des méthodes (Public, Protected, Private)"

        ''' <summary>
        ''' Re-reads the record through ReadData using the entity's current IdAlerte.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As System.Data.DataRow
            Get
                Return ReadData(IdAlerte)
            End Get
        End Property

        ''' <summary>
        ''' Initialise l'entité à partir des valeurs de l'enregistrement courant.
        ''' </summary>
        ''' <param name="dRow"></param>
        ''' <param name="rowPosition"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If
            ' The key goes into the base primary key storage, which the IdAlerte property reads
            ' back.
            SetObjectDatabasePrimaryKeyValue(CInt(dRow.Item("IdAlerte")))
            ' CdBovin, Code, DCRE and DMAJ are cast directly, so a DBNull in any of them makes
            ' CInt, CByte or CDate throw. The row must carry all four.
            _CdBovin = CInt(dRow.Item("CdBovin"))
            _Code = CByte(dRow.Item("Code"))
            _Libelle = dRow("Libelle").ToString()
            ' Nullable columns map to String.Empty or Date.MinValue, so a null DtLevee loads as a
            ' not-lifted alert, with EstLevee False.
            _Commentaire = If(Not dRow.IsNull("Commentaire"), dRow("Commentaire").ToString(), String.Empty)
            _DtLevee = If(Not dRow.IsNull("DtLevee"), CDate(dRow("DtLevee")), Date.MinValue)
            _UserLevee = If(Not dRow.IsNull("UserLevee"), dRow("UserLevee").ToString(), String.Empty)
            _DCRE = CDate(dRow("DCRE"))
            _UCRE = dRow("UCRE").ToString()
            _DMAJ = CDate(dRow("DMAJ"))
            _UMAJ = dRow("UMAJ").ToString()
        End Sub

        ''' <summary>
        ''' Enregistrement par ede.Action_MANELV_ALERTES. @CurrentUser (UCRE/UMAJ) est l'utilisateur
        ''' de l'application ; une insertion relit l'IdAlerte créé.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' On insert the key parameter starts as DBNull and is read back afterwards as the new
            ' id. In other modes it carries the current IdAlerte.
            Dim pIdAlerte As New SqlParameter("@IdAlerte", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(IdAlerte))}
            ' The audit fields are not sent; the procedure gets only @CurrentUser, which the ?.
            ' operator turns into Nothing when no user is set.
            Dim ok As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "ede.Action_MANELV_ALERTES",
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdAlerte,
                New SqlParameter("@CdBovin", SqlDbType.Int) With {.Value = FillParameter(_CdBovin)},
                New SqlParameter("@Code", SqlDbType.TinyInt) With {.Value = FillParameter(_Code)},
                New SqlParameter("@Libelle", SqlDbType.VarChar, 255) With {.Value = FillParameter(_Libelle)},
                New SqlParameter("@Commentaire", SqlDbType.VarChar, 250) With {.Value = FillParameter(_Commentaire)},
                New SqlParameter("@DtLevee", SqlDbType.DateTime) With {.Value = FillParameter(_DtLevee)},
                New SqlParameter("@UserLevee", SqlDbType.VarChar, 10) With {.Value = FillParameter(_UserLevee)},
                New SqlParameter("@CurrentUser", SqlDbType.VarChar, 10) With {.Value = FillParameter(CurrentUser?.NomUtilisateur)}))
            ' The new key is stored only after a successful insert, so a failed insert leaves the
            ' entity without an id.
            If ok AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdAlerte.Value))
            Return ok
        End Function

        ''' <summary>
        ''' Validation métier.
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            ' Base validation runs first, even before the null check on e and the rules below.
            MyBase.OnValidating(e)
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If
            ' Checks run in order and stop at the first failure, showing a single warning. For
            ' example, CdBovin 0 together with an empty Libelle reports only the missing bovine
            ' code.
            If _CdBovin = 0 Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code du bovin est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
            If _Code = 0 Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code de l'alerte est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
            ' Both Nothing and an empty string are refused.
            If String.IsNullOrEmpty(_Libelle) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le libellé de l'alerte est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
        End Sub

#End Region

#Region "Propriétés publiques non liées à un champ de la table"

        ''' <summary>
        ''' Obtient l'identité de l'entité métier, autrement dit l'identifiant unique de cette occurences de l'entité métier.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' The identity is the key rendered as an invariant number string.
                Return IdAlerte.ToNumberInvariantString()
            End Get
        End Property

        ''' <summary>
        ''' Obtient le type de l'entité métier.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Alerte bovin présenté"
            End Get
        End Property

#End Region

#Region "Propriétés publiques liées aux champs de la table"

        ''' <summary>
        ''' Obtient l'identifiant unique de l'objet.
        ''' </summary>
        Public ReadOnly Property IdAlerte() As Integer
            Get
                'Renvoi la valeur de la clef primaire de l'objet de base de données, c'est à dire IdAlerte ! 
                Return CInt(DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' Foreign key to the bovine. A value of 0 counts as unset and fails validation.
        ''' </summary>
        Private _CdBovin As Int32
        ''' <summary>
        ''' Obtient ou définit la clef primaire du bovin.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property CodeBovin() As Int32
            Get
                Return _CdBovin
            End Get
            Set(ByVal value As Int32)
                ' Change notifications fire only when the value really differs, so assigning the
                ' same value raises no events.
                If Not Object.Equals(_CdBovin, value) Then
                    OnPropertyChanging("CodeBovin")
                    _CdBovin = value
                    OnPropertyChanged("CodeBovin")
                End If
            End Set
        End Property

        ''' <summary>
        ''' OnValidating rejects 0, so only codes 1 to 255 can be saved.
        ''' </summary>
        Private _Code As Byte
        ''' <summary>
        ''' Obtient ou définit le code de l'alerte (0-255).
        ''' </summary>
        ''' <remarks></remarks>
        Public Property CodeAlerte() As Byte
            Get
                Return _Code
            End Get
            Set(ByVal value As Byte)
                If Not Object.Equals(_Code, value) Then
                    OnPropertyChanging("CodeAlerte")
                    _Code = value
                    OnPropertyChanged("CodeAlerte")
                End If
            End Set
        End Property

        Private _Libelle As String
        ''' <summary>
        ''' Obtient ou définit le libellé de l'alerte
        ''' </summary>
        Public Property Libelle() As String
            Get
                Return _Libelle
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_Libelle, value) Then
                    OnPropertyChanging("Libelle")
                    _Libelle = value
                    OnPropertyChanged("Libelle")
                End If
            End Set
        End Property

        Private _Commentaire As String
        ''' <summary>
        ''' Obtient ou définit le commentaire de l'alerte
        ''' </summary>
        Public Property Commentaire() As String
            Get
                Return _Commentaire
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_Commentaire, value) Then
                    OnPropertyChanging("Commentaire")
                    _Commentaire = value
                    OnPropertyChanged("Commentaire")
                End If
            End Set
        End Property

        Private _DtLevee As Date
        ''' <summary>
        ''' Obtient ou définit la date de levée de l'alerte
        ''' </summary>
        Public Property DateLevee() As Date
            Get
                Return _DtLevee
            End Get
            Set(ByVal value As Date)
                If Not Object.Equals(_DtLevee, value) Then
                    ' EstLevee is derived from this field, so its change is announced together
                    ' with DateLevee.
                    OnPropertyChanging("DateLevee", "EstLevee")
                    _DtLevee = value
                    OnPropertyChanged("DateLevee", "EstLevee")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Any date other than Date.MinValue counts as lifted. After ReactiverAlerte assigns
        ''' Nothing, the date becomes Date.MinValue and this returns False.
        ''' </summary>
        Public ReadOnly Property EstLevee As Boolean
            Get
                Return DateLevee <> Date.MinValue
            End Get
        End Property

        Private _UserLevee As [String]
        ''' <summary>
        ''' Obtient ou définit l'utilisateur qui a levé l'alerte
        ''' </summary>
        ''' <remarks></remarks>
        Public Property UtilisateurLevee() As [String]
            Get
                Return _UserLevee
            End Get
            Set(ByVal value As [String])
                If Not Object.Equals(_UserLevee, value) Then
                    OnPropertyChanging("UtilisateurLevee")
                    _UserLevee = value
                    OnPropertyChanged("UtilisateurLevee")
                End If
            End Set
        End Property

        Private _DCRE As Date
        ''' <summary>
        ''' Obtient la date de création de l'enregistrement
        ''' </summary>
        Public ReadOnly Property DateCreation() As Date
            Get
                ' The stored creation date is filled only from a row or from deserialization, so
                ' an unsaved entity reports the current time instead.
                If Me.DataState = GallaTor.Objets.Core.DataState.New Then
                    Return Now()
                Else
                    Return _DCRE
                End If
            End Get
        End Property

        Private _UCRE As [String]
        ''' <summary>
        ''' Obtient le nom de l'utilisateur qui a créé l'enregistrement
        ''' </summary>
        Public ReadOnly Property UserCreation() As [String]
            Get
                ' For a new entity the name comes from CurrentUser rather than from the stored
                ' field.
                If Me.DataState = GallaTor.Objets.Core.DataState.New Then
                    Return CurrentUser.NomUtilisateur
                Else
                    Return _UCRE
                End If
            End Get
        End Property

        Private _DMAJ As Date
        ''' <summary>
        ''' Obtient la date de dernière modification de l'enregistrement
        ''' </summary>
        Public ReadOnly Property DateMaj() As Date
            Get
                ' Same rule as DateCreation: an unsaved entity reports the current time.
                If Me.DataState = GallaTor.Objets.Core.DataState.New Then
                    Return Now()
                Else
                    Return _DMAJ
                End If
            End Get
        End Property

        Private _UMAJ As [String]
        ''' <summary>
        ''' Obtient le nom de l'utilisateur qui a modifié en dernier l'enregistrement
        ''' </summary>
        Public ReadOnly Property UserMaj() As [String]
            Get
                ' Same rule as UserCreation: an unsaved entity reports the current user.
                If Me.DataState = GallaTor.Objets.Core.DataState.New Then
                    Return CurrentUser.NomUtilisateur
                Else
                    Return _UMAJ
                End If
            End Get
        End Property

#End Region

#Region "Méthodes publiques et privées, Protégées"

        ''' <summary>
        ''' On lève l'alerte
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub LeverAlerte()
            ' Lifting an alert that is already lifted does nothing, so the first lift date and
            ' user are kept.
            If Not EstLevee Then
                DateLevee = Now
                UtilisateurLevee = CurrentUser.NomUtilisateur
            End If
        End Sub

        ''' <summary>
        ''' On réactive (lève le mode "levé") l'alerte
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ReactiverAlerte()
            If EstLevee Then
                ' Assigning Nothing to a Date yields Date.MinValue, exactly the value EstLevee
                ' treats as not lifted. The user is cleared to match.
                DateLevee = Nothing
                UtilisateurLevee = String.Empty
            End If
        End Sub

        ''' <summary>
        ''' Charge une alerte relative à un bovin présenté depuis la base de données dans une nouvelle occurence.
        ''' </summary>
        ''' <returns>Une nouvelle occurence de l'objet BovinPresente</returns>
        ''' <remarks></remarks>
        Private Shared Function ReadData(ByVal idAlerte As Int32) As DataRow
            ' Fetches the record for one id. Load treats a Nothing row as a missing alert and
            ' returns Nothing.
            Return EdeDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "ede.sp_get_MANELV_ALERTES_Id", _
                                                           New SqlParameter("@IdAlerte", idAlerte))
        End Function

        ''' <summary>
        ''' Charge une alerte bovin présenté depuis la base de données dans une nouvelle occurence.
        ''' </summary>
        ''' <returns>Une nouvelle occurence de l'objet </returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal idAlerte As Int32) As AlerteBovinPresente
            Dim dRow As DataRow = ReadData(idAlerte)
            If dRow Is Nothing Then
                Return Nothing
            Else
                ' The row position 1 is passed unchanged to the private row constructor.
                Return New AlerteBovinPresente(dRow, 1)
            End If
        End Function

#End Region

    End Class

End Namespace
