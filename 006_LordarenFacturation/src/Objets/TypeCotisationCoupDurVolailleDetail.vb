' Holds one TypeCotisationCoupDurVolailleDetail row, which links a cotisation type code to a
' TypeVolaille code, and moves it between the database, UI validation and a compact binary stream.
' Rows come in through Load or ReloadDataRow via ReadData, and FillEntityFromDataRow copies the
' columns into private fields. InternalSaveEntityToDatabase writes them back through one action
' procedure, with the mode parameter selecting the operation. Only the integer cotisation code is
' stored and serialized. The TypeCotisation object is resolved lazily from that code, and a loaded
' flag decides when LoadRelatedTypeCotisation must look it up again. The TypeVolaille label is
' recomputed from a dictionary on every read.
Imports Lordaren.Core.Objets
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports GallaTor.Objets.Core

Namespace Objets
    <Serializable()>
    Public NotInheritable Class TypeCotisationCoupDurVolailleDetail
        Inherits BaseLordarenUpdatableDataEntity
        Implements ICopyable(Of TypeCotisationCoupDurVolailleDetail)

        Public Sub New()
            'On autorise la création et la suppression, mais pas la lecture de tous les objets
            'sauf par ID et sauf si on a accès à la cotisation et au type balnc
            MyBase.New(RegleAutorisationEntite.AccordNonOuOui,
                                    RegleAutorisationEntite.AccordOui,
                       RegleAutorisationEntite.AccordOui,
                       RegleAutorisationEntite.AccordOui)
        End Sub

        ''' <summary>
        ''' Used by Load to build an entity from a fetched row. The row and its position go to the
        ''' base constructor, with the same authorization rules as the public constructor.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(RegleAutorisationEntite.AccordNonOuOui,
                                    RegleAutorisationEntite.AccordOui,
                       RegleAutorisationEntite.AccordOui,
                       RegleAutorisationEntite.AccordOui,
                       dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Deserialization constructor; restoring the state is left entirely to the base class.
        ''' </summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Builds a detail already attached to typeCotis. The object and its code are set and the
        ''' loaded flag is raised, so a later read of TypeCotisation returns this instance without a
        ''' lookup by code. A Nothing argument throws before any field is touched.
        ''' </summary>
        Friend Sub New(typeCotis As TypeCotisation)
            If typeCotis Is Nothing Then
                Throw New ArgumentNullException("typeCotis")
            End If
            _TypeCotisation = typeCotis
            _CdTypeCotisation = typeCotis.IdTypeCotisation
            _Loaded_TypeCotisation = True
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
            ' Base data is written first. InternalDeserializeOwnedData reads back in the same
            ' order (base, then the code, then TypeVolaille), so a field added here must be added
            ' at the same position there.
            MyBase.InternalSerializeOwnedData(writer, context)

            'On doit utiliser l'écriture des champ privés pour utiliser le mécanisme d'écriture optimisée sur les entiers
            writer.WriteOptimized(_CdTypeCotisation)

            writer.WriteOptimized(_TypeVolaille)
        End Sub

        'Ces champs ne seront sérialisés que lors de la copie locale d'un document brouillon
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            'On doit utiliser l'écriture des champ privés pour utiliser le mécanisme d'écriture optimisée sur les entiers
            With reader
                ' Only the cotisation code is restored from the stream; the related TypeCotisation
                ' object is not part of it and is looked up from this code by
                ' LoadRelatedTypeCotisation when the loaded flag is false.
                _CdTypeCotisation = .ReadOptimizedInt32()

                _TypeVolaille = .ReadOptimizedString()
            End With
        End Sub

        Public Function Copy() As TypeCotisationCoupDurVolailleDetail Implements ICopyable(Of TypeCotisationCoupDurVolailleDetail).Copy
            Return DirectCast(CopyCore(), TypeCotisationCoupDurVolailleDetail)
        End Function

        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Re-reads this entity's row by its current primary key, through the same ReadData
                ' call that Load uses.
                Return ReadData(Me.IdTypeCotisationDetailCoupDurVolaille)
            End Get
        End Property

        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                ' A fresh InterServices worker is returned on each access, so saves target that
                ' source only.
                Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            ' The key column goes through CInt, so a DBNull key throws InvalidCastException.
            SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdTypeCotisationDetailCoupDurVolaille")))
            'Note : les ID à 0 ne doivent pas être résolus à un type coupure, ni à un type balnc
            Dim cd As Integer = CInt(dRow("CdTypeCotisation"))
            ' The loaded flag is cleared only when the code changes, so a cached TypeCotisation
            ' survives a reload of the same row. Example: with a cached object for code 12, an
            ' incoming row with 15 drops the flag and the next TypeCotisation read calls
            ' GetTypeCotisation(15). A row with 12 keeps the cached object.
            If cd <> _CdTypeCotisation Then _Loaded_TypeCotisation = False
            _CdTypeCotisation = cd

            ' ToString turns a DBNull column into an empty string, which OnValidating then
            ' rejects.
            _TypeVolaille = dRow("TypeVolaille").ToString
        End Sub

        ''' <summary>Sauvegarder en base cette entité métier</summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' The key parameter is InputOutput. An insert sends DBNull and the procedure hands
            ' back the new key in the same parameter, while other modes send the existing key.
            Dim pIdTypeCotisationDetailCoupDurVolaille As New Microsoft.Data.SqlClient.SqlParameter("@IdTypeCotisationDetailCoupDurVolaille", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdTypeCotisationDetailCoupDurVolaille))}
            Dim qr As QueryResult = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_TYPE_COTISATION_DETAIL_CDVOL",
                New Microsoft.Data.SqlClient.SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdTypeCotisationDetailCoupDurVolaille,
                New Microsoft.Data.SqlClient.SqlParameter("@CdTypeCotisation", SqlDbType.Int) With {.Value = FillParameter(Me._CdTypeCotisation)},
                New Microsoft.Data.SqlClient.SqlParameter("@TypeVolaille", SqlDbType.VarChar, 4) With {.Value = FillParameter(Me._TypeVolaille)})
            ' The key is taken from the parameter only after the base class reports success, so a
            ' failed insert leaves the primary key as it was.
            Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
            ' Sur une insertion, la procédure rend la clé créée.
            If success AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdTypeCotisationDetailCoupDurVolaille.Value))
            Return success
        End Function

        Protected Overrides Sub OnValidating(e As GallaTor.Objets.Core.ValidatingEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If
            ' Base checks run first. The checks below stop at the first failure, so the user sees
            ' one warning at a time. Reading TypeCotisation may trigger the lookup by code, so a
            ' code that resolves to nothing fails validation.
            MyBase.OnValidating(e)

            'Controles
            If Me.TypeCotisation Is Nothing Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code du type de cotisation rattaché à cet élément est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' Both Nothing and an empty string fail here; a string of spaces passes.
            If String.IsNullOrEmpty(Me.TypeVolaille) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le type de volaille rattaché à cet élément est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
        End Sub

#Region "Propriétés spécifiques aux entités Donneur d'ordre"

        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return Me.IdTypeCotisationDetailCoupDurVolaille.ToNumberString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Détail Coup Dur Volaille"
            End Get
        End Property

#End Region 'Propriétés spécifiques aux entités métier

#Region "Propriétés Métiers"

        Public ReadOnly Property IdTypeCotisationDetailCoupDurVolaille As Integer
            Get
                ' The base keeps the key as an object; CInt converts it on every read.
                Return CInt(Me.DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' Tells whether _TypeCotisation reflects _CdTypeCotisation. While it is false,
        ''' LoadRelatedTypeCotisation refreshes the object before it is used.
        ''' </summary>
        <NonSerialized()>
        Private _Loaded_TypeCotisation As Boolean
        <NonSerialized()>
        Private _TypeCotisation As TypeCotisation
        ''' <summary>
        ''' Type de cotisation
        ''' </summary>
        ''' <remarks></remarks>
        Public Property TypeCotisation() As TypeCotisation
            Get
                LoadRelatedTypeCotisation()
                Return _TypeCotisation
            End Get
            Set(ByVal value As TypeCotisation)
                ' Loading first makes the comparison below run against the real current object
                ' rather than an unresolved Nothing, so change events fire only on a real change.
                LoadRelatedTypeCotisation()
                If Not Object.Equals(_TypeCotisation, value) Then
                    OnPropertyChanging("TypeCotisation")
                    _TypeCotisation = value
                    _Loaded_TypeCotisation = True
                    OnPropertyChanged("TypeCotisation")
                End If

                ' The code is resynchronized on every set, even when the object is unchanged, and
                ' Nothing maps to code 0. Example: with code 7 and value Nothing, TypeCotisation
                ' change events fire, then CodeTypeCotisation events as the code goes from 7 to 0.
                Dim cd As Integer = If(_TypeCotisation Is Nothing, 0, _TypeCotisation.IdTypeCotisation)
                If Not Object.Equals(_CdTypeCotisation, cd) Then
                    OnPropertyChanging("CodeTypeCotisation")
                    _CdTypeCotisation = cd
                    OnPropertyChanged("CodeTypeCotisation")
                End If
            End Set
        End Property
        Public ReadOnly Property CodeTypeCotisation As Integer
            Get
                Return _CdTypeCotisation
            End Get
        End Property
        ''' <summary>
        ''' This code is what persistence and serialization use; _TypeCotisation is a cache derived
        ''' from it.
        ''' </summary>
        Private _CdTypeCotisation As Integer

        ''' <summary>
        ''' Type du Produit concernant l'élément de la liste
        ''' </summary>
        Public Property TypeVolaille As String
            Get
                Return _TypeVolaille
            End Get
            Set(value As String)
                If Not Object.Equals(_TypeVolaille, value) Then
                    ' LibelleTypeVolaille is notified together with TypeVolaille because the label
                    ' is computed from this code.
                    OnPropertyChanging("TypeVolaille", "LibelleTypeVolaille")
                    _TypeVolaille = value
                    OnPropertyChanged("TypeVolaille", "LibelleTypeVolaille")
                End If
            End Set
        End Property
        Private _TypeVolaille As String

        Public ReadOnly Property LibelleTypeVolaille As String
            Get
                ' Nothing and empty codes return an empty label without touching the dictionary.
                If String.IsNullOrEmpty(_TypeVolaille) Then
                    Return String.Empty
                End If
                ' A dictionary instance is obtained on each read. An unknown code yields an empty
                ' label instead of an exception, thanks to the ContainsKey check.
                Dim dico As EspeceAtmVolailleDictionary = EspeceAtmVolailleDictionary.NewInstance
                If dico.ContainsKey(_TypeVolaille) Then
                    Return dico.Item(_TypeVolaille).LibRef
                End If
                Return String.Empty
            End Get
        End Property

        Private Sub LoadRelatedTypeCotisation()
            If Not _Loaded_TypeCotisation Then
                ' The flag is raised even when the lookup returns Nothing, so an unresolved code
                ' is not looked up again until FillEntityFromDataRow sees a different code.
                _TypeCotisation = TypeCotisation.GetTypeCotisation(Me.CodeTypeCotisation)
                _Loaded_TypeCotisation = True
            End If
        End Sub

#End Region 'Propriétés Métiers

#Region "Méthodes de classe spécifiques aux entités documents"

        Private Shared Function ReadData(idTypeCotisationDetailCoupDurVolaille As Integer) As DataRow
            Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance().GetDataRow(
                CommandType.StoredProcedure,
                "dbo.sp_get_FAC_TYPE_COTISATION_DETAIL_CDVOL",
                New Microsoft.Data.SqlClient.SqlParameter("@IdTypeCotisationDetailCoupDurVolaille", idTypeCotisationDetailCoupDurVolaille))
        End Function

        Public Shared Function Load(idTypeCotisationDetailCoupDurVolaille As Integer) As TypeCotisationCoupDurVolailleDetail
            Dim dRow As DataRow = ReadData(idTypeCotisationDetailCoupDurVolaille)
            ' A missing row gives Nothing rather than an exception; the single fetched row is
            ' passed as position 1.
            If dRow IsNot Nothing Then
                Return New TypeCotisationCoupDurVolailleDetail(dRow, 1)
            End If
            Return Nothing
        End Function

#End Region

    End Class 'TypeCotisationCoupDurVolailleDetail

End Namespace 'Lordaren.Facturation.Objets
