Imports GallaTor.Objets.Core
Imports Lordaren.ComptaMuse.Objets
Imports Lordaren.Data
Imports Lordaren.InterServices
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

Namespace Lordaren.Bellemex.Objets

    ''' <summary>
    ''' Farm enterprise record read through stored procedures. It carries legal form, status,
    ''' cessation dates, direct-debit flags, creation and modification info, and four addresses
    ''' loaded lazily. Its own fields travel through the fast serializer, while GetObjectData only
    ''' defers to the base.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class EntrepriseBellemex
        Inherits Tiers
        Implements IBellemexUpdateInfo

        Private _EntCleRDO As String
        Private _EntCodeInt As String
        Private _EntFormeJur As String
        Private _EntFormeJurLibelle As String
        Private _EntDateCessJur As Date
        Private _EntDateCessEco As Date
        Private _EntStatFiche As String
        Private _EntStatFicheLibelle As String

        Private _Actif As Boolean
        Private _EntCrDt As Date
        Private _EntCreId As String
        Private _EntUpD As Date
        Private _EntModId As String

        Private _EntPrelAutoR44 As String
        Private _EntPrelAutoR44Libelle As String
        Private _PrelAutoR44 As Boolean

        Private _EntPrelAutoCaraR44 As String
        Private _EntPrelAutoCaraR44Libelle As String
        Private _PrelAutoCaraR44 As Boolean

        Private _AdrJuridique As AdresseBellemex
        Private _Loaded_AdrJuridique As Boolean
        Private _AdrCorrespondance As AdresseBellemex
        Private _Loaded_AdrCorrespondance As Boolean
        Private _AdrFacturation As AdresseBellemex
        Private _Loaded_AdrFacturation As Boolean
        Private _AdrLivraison As AdresseBellemex
        Private _Loaded_AdrLivraison As Boolean

        ' Déclaration du construteur "complexe" de la classe
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Instances are built only from a DataRow by the shared Load functions, so callers
            ' cannot create an empty entity.
            MyBase.New(dRow, rowPosition)
        End Sub

#Region " Constructeur pour la DeSérialization"

        ''' <summary>
        ''' Constructeur pour la DeSérialisation (DeSerialization Ctor)
        ''' </summary>
        ''' <param name="info">Contient les informations nécessaires pour instancier l'objet dé-sérialisé</param>
        ''' <param name="context">Décrit la source et la destination du flux sérialisé</param>
        ''' <remarks>Ce constructeur est nécessaire car la classe implémente l'interface ISerializable</remarks>
        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            ' The base restores the state, including the data handled by
            ' InternalDeserializeOwnedData.
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Implémente <see cref="Runtime.Serialization.ISerializable">ISerializable</see>
        ''' Populates a <see cref="Runtime.Serialization.SerializationInfo" /> with the data needed to serialize the target object.
        ''' </summary>
        ''' <param name="info">The object to populate with data.</param>
        ''' <param name="context">context (see <see cref="Runtime.Serialization.StreamingContext" />) for this serialization.</param>
        ''' <remarks>Override cette méthode pour vous assurer de sérialiser toutes les propriétés qui en ont besoin
        ''' lors de la sérialisation de l'objet. Rappellez vous que la méthode de base sérialise toutes les autres propriétés</remarks>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Security", "CA2123:OverrideLinkDemandsShouldBeIdenticalToBase")>
        <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2236:CallBaseClassMethodsOnISerializableTypes")>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            ' Il faut tjs appeler le méthode de base 
            MyBase.GetObjectData(info, context)
        End Sub


#End Region

#Region " Serialization Support Methods "

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            ' The check comes before any write, so a Nothing writer leaves the stream untouched.
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            ' The base data is written first and read first on the way back, so the base layout
            ' must stay in front of this class's fields.
            MyBase.InternalSerializeOwnedData(writer, context)

            ' The fields below are written in a fixed order that InternalDeserializeOwnedData
            ' reads back one for one. A field added, removed or moved here must change at the same
            ' position there, or every later field is read into the wrong member.
            writer.WriteOptimized(_EntCleRDO)
            writer.WriteOptimized(_EntCodeInt)
            writer.WriteOptimized(_EntFormeJur)
            writer.WriteOptimized(_EntFormeJurLibelle)
            writer.WriteOptimized(_EntDateCessJur)
            writer.WriteOptimized(_EntDateCessEco)
            writer.WriteOptimized(_EntStatFiche)
            writer.WriteOptimized(_EntStatFicheLibelle)

            writer.Write(_Actif)
            writer.WriteOptimized(_EntCrDt)
            writer.WriteOptimized(_EntCreId)
            writer.WriteOptimized(_EntUpD)
            writer.WriteOptimized(_EntModId)

            writer.WriteOptimized(_EntPrelAutoR44)
            writer.WriteOptimized(_EntPrelAutoR44Libelle)
            writer.Write(_PrelAutoR44)

            writer.WriteOptimized(_EntPrelAutoCaraR44)
            writer.WriteOptimized(_EntPrelAutoCaraR44Libelle)
            writer.Write(_PrelAutoCaraR44)

            ' Each address is stored with its loaded flag. A copy restored from the stream then
            ' keeps what was already fetched and does not query the database again. A Nothing
            ' address with its flag True means the lookup ran and found nothing.
            writer.WriteObject(_AdrJuridique)
            writer.Write(_Loaded_AdrJuridique)
            writer.WriteObject(_AdrCorrespondance)
            writer.Write(_Loaded_AdrCorrespondance)
            writer.WriteObject(_AdrFacturation)
            writer.Write(_Loaded_AdrFacturation)
            writer.WriteObject(_AdrLivraison)
            writer.Write(_Loaded_AdrLivraison)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            ' The check comes before any read, so a Nothing reader consumes nothing from the
            ' stream.
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader

                ' The reads mirror the writes in InternalSerializeOwnedData exactly, after the
                ' base data. The types must match as well: a string written with WriteOptimized is
                ' read with ReadOptimizedString, and a Boolean written with Write is read with
                ' ReadBoolean.
                _EntCleRDO = .ReadOptimizedString
                _EntCodeInt = .ReadOptimizedString
                _EntFormeJur = .ReadOptimizedString
                _EntFormeJurLibelle = .ReadOptimizedString
                _EntDateCessJur = .ReadOptimizedDateTime
                _EntDateCessEco = .ReadOptimizedDateTime
                _EntStatFiche = .ReadOptimizedString
                _EntStatFicheLibelle = .ReadOptimizedString

                _Actif = .ReadBoolean
                _EntCrDt = .ReadOptimizedDateTime
                _EntCreId = .ReadOptimizedString
                _EntUpD = .ReadOptimizedDateTime
                _EntModId = .ReadOptimizedString

                _EntPrelAutoR44 = .ReadOptimizedString
                _EntPrelAutoR44Libelle = .ReadOptimizedString
                _PrelAutoR44 = .ReadBoolean

                _EntPrelAutoCaraR44 = .ReadOptimizedString
                _EntPrelAutoCaraR44Libelle = .ReadOptimizedString
                _PrelAutoCaraR44 = .ReadBoolean

                ' DirectCast fails if the stream holds an object of another type at this position,
                ' so the address slots must keep their order.
                _AdrJuridique = DirectCast(.ReadObject, AdresseBellemex)
                _Loaded_AdrJuridique = .ReadBoolean
                _AdrCorrespondance = DirectCast(.ReadObject, AdresseBellemex)
                _Loaded_AdrCorrespondance = .ReadBoolean
                _AdrFacturation = DirectCast(.ReadObject, AdresseBellemex)
                _Loaded_AdrFacturation = .ReadBoolean
                _AdrLivraison = DirectCast(.ReadObject, AdresseBellemex)
                _Loaded_AdrLivraison = .ReadBoolean

            End With
        End Sub

#End Region


        ''' <summary>
        ''' This is a fixed label for this entity type and does not depend on the data.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Entreprise BELLEMEX"
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then
                Throw New NullReferenceException("dRow")
            End If

            MyBase.FillEntityFromDataRow(dRow, rowPosition)

            ' The key is set from ExternalTableId. ReloadDataRow passes the same value to
            ' ReadData, so a reload queries sp_get_ENTERPRISE_Id with this key.
            SetObjectDatabasePrimaryKeyValue(ExternalTableId)

            ' Nullable text columns become String.Empty and are trimmed, so after a fill these
            ' properties return an empty string rather than Nothing for a missing value.
            _EntCleRDO = If(Not dRow.IsNull("EntCleRDO"), dRow.Item("EntCleRDO").ToString.Trim, String.Empty)
            _EntCodeInt = If(Not dRow.IsNull("EntCodeInt"), dRow.Item("EntCodeInt").ToString.Trim, String.Empty)
            _EntFormeJur = If(Not dRow.IsNull("EntFormeJur"), dRow.Item("EntFormeJur").ToString.Trim, String.Empty)
            _EntFormeJurLibelle = If(Not dRow.IsNull("EntFormeJurLibelle"), dRow.Item("EntFormeJurLibelle").ToString.Trim, String.Empty)
            ' A null cessation date is stored as Date.MinValue. Callers tell "no cessation" apart
            ' from a real date by testing against Date.MinValue.
            _EntDateCessJur = If(Not dRow.IsNull("EntDateCessJur"), CDate(dRow.Item("EntDateCessJur")), Date.MinValue)
            _EntDateCessEco = If(Not dRow.IsNull("EntDateCessEco"), CDate(dRow.Item("EntDateCessEco")), Date.MinValue)
            ' These columns are read without an IsNull test, so the row must carry them. ToString
            ' turns DBNull into an empty string, but CBool and CDate below throw on DBNull.
            _EntStatFiche = dRow.Item("EntStatFiche").ToString.Trim
            _EntStatFicheLibelle = dRow.Item("EntStatFicheLibelle").ToString.Trim

            _Actif = CBool(dRow.Item("Actif"))
            _EntCrDt = CDate(dRow.Item("EntCrDt"))
            _EntCreId = dRow.Item("EntCreId").ToString.Trim
            _EntUpD = CDate(dRow.Item("EntUpD"))
            _EntModId = dRow.Item("EntModId").ToString.Trim

            _EntPrelAutoR44 = If(Not dRow.IsNull("EntPrelAutoR44"), dRow.Item("EntPrelAutoR44").ToString.Trim, String.Empty)
            _EntPrelAutoR44Libelle = If(Not dRow.IsNull("EntPrelAutoR44Libelle"), dRow.Item("EntPrelAutoR44Libelle").ToString.Trim, String.Empty)
            _PrelAutoR44 = CBool(dRow.Item("PrelAutoR44"))

            _EntPrelAutoCaraR44 = If(Not dRow.IsNull("EntPrelAutoCaraR44"), dRow.Item("EntPrelAutoCaraR44").ToString.Trim, String.Empty)
            _EntPrelAutoCaraR44Libelle = If(Not dRow.IsNull("EntPrelAutoCaraR44Libelle"), dRow.Item("EntPrelAutoCaraR44Libelle").ToString.Trim, String.Empty)
            _PrelAutoCaraR44 = CBool(dRow.Item("PrelAutoCaraR44"))

            ' The address caches are cleared on every fill. After a reload the addresses are
            ' fetched again for the new data instead of keeping those loaded from the previous
            ' row.
            _AdrJuridique = Nothing
            _Loaded_AdrJuridique = False
            _AdrCorrespondance = Nothing
            _Loaded_AdrCorrespondance = False
            _AdrFacturation = Nothing
            _Loaded_AdrFacturation = False
            _AdrLivraison = Nothing
            _Loaded_AdrLivraison = False

        End Sub

        ''' <summary>
        ''' Reloads by ExternalTableId. It returns Nothing when the key is empty or the row no
        ''' longer exists.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Return ReadData(ExternalTableId)
            End Get
        End Property


#Region " Methode approximative de chargement des adresses"

        Protected Overrides Sub LoadAdresseCourrier()
            ' Reading AdresseCorrespondance triggers its lazy load. The mailing address must be
            ' set before the base method runs.
            SetAdresseCourrier(AdresseCorrespondance)
            MyBase.LoadAdresseCourrier()
        End Sub

        ''' <summary>
        ''' L'adresse de facturation n'existe pas sur la table ENTERPRISE ( adresse juridique mais non éditable dans Octave )
        ''' on charge donc l'adresse indexée de type FACTURATION
        ''' </summary>
        Protected Overrides Sub LoadAdresseFacturation()

            ' Reading AdresseFacturation loads the indexed FACTURATION address on first use. That
            ' address is handed to the base before the base method runs.
            SetAdresseFacturation(AdresseFacturation)

            MyBase.LoadAdresseFacturation()
        End Sub

        Protected Overrides Sub LoadInfoCheptel()
            ' This entity sets no livestock information. Nothing is handed to the base before it
            ' runs.
            SetInfoCheptel(Nothing)
            MyBase.LoadInfoCheptel()
        End Sub

#End Region

#Region " IBellemexUpdateInfo Implementation "

        Public ReadOnly Property DateCreation() As Date Implements IBellemexUpdateInfo.DateCreation
            Get
                Return Me._EntCrDt
            End Get
        End Property
        Public ReadOnly Property CodeUserCreation() As String Implements IBellemexUpdateInfo.CodeUserCreation
            Get
                Return Me._EntCreId
            End Get
        End Property

        Public ReadOnly Property ActeurCreation() As Acteur Implements IBellemexUpdateInfo.ActeurCreation
            Get
                ' The user is looked up on every access and is not cached here.
                Return Acteur.GetActeur(Me._EntCreId)
            End Get
        End Property

        Public ReadOnly Property UserCreation() As String Implements IBellemexUpdateInfo.UserCreation
            Get
                ' Returns an empty string when no user is found for the creation code.
                Dim usr As Acteur = Acteur.GetActeur(Me._EntCreId)
                If usr IsNot Nothing Then
                    Return usr.NomPrenom
                End If
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property DateModification() As Date Implements IBellemexUpdateInfo.DateModification
            Get
                Return Me._EntUpD
            End Get
        End Property
        Public ReadOnly Property CodeUserModification() As String Implements IBellemexUpdateInfo.CodeUserModification
            Get
                Return Me._EntModId
            End Get
        End Property

        Public ReadOnly Property ActeurModification() As Acteur Implements IBellemexUpdateInfo.ActeurModification
            Get
                Return Acteur.GetActeur(Me._EntModId)
            End Get
        End Property

        Public ReadOnly Property UserModification() As String Implements IBellemexUpdateInfo.UserModification
            Get
                ' Returns an empty string when no user is found for the modification code.
                Dim usr As Acteur = Acteur.GetActeur(Me._EntModId)
                If usr IsNot Nothing Then
                    Return usr.NomPrenom
                End If
                Return String.Empty
            End Get
        End Property

#End Region

#Region " MetaData Properties "

        ''' <summary>
        ''' Returns the base value unchanged. Through this type the member is read-only.
        ''' </summary>
        Public Shadows ReadOnly Property NumeroTiers As IdentifiantTiers
            Get
                Return MyBase.NumeroTiers
            End Get
        End Property

        Public ReadOnly Property CleRdo As String
            Get
                Return _EntCleRDO
            End Get
        End Property

        Public ReadOnly Property CodeInterne As String
            Get
                Return _EntCodeInt
            End Get
        End Property

        Public ReadOnly Property FormeJuridique As String
            Get
                Return _EntFormeJur
            End Get
        End Property

        Public ReadOnly Property FormeJuridiqueLibelle As String
            Get
                Return _EntFormeJurLibelle
            End Get
        End Property

        Public ReadOnly Property DateCessationJuridique As Date
            Get
                Return _EntDateCessJur
            End Get
        End Property

        Public ReadOnly Property DateCessationEconomique As Date
            Get
                Return _EntDateCessEco
            End Get
        End Property

        Public ReadOnly Property StatutFiche As String
            Get
                Return _EntStatFiche
            End Get
        End Property

        Public ReadOnly Property StatutFicheLibelle As String
            Get
                Return _EntStatFicheLibelle
            End Get
        End Property

        ''' <summary>
        ''' Comes from the Actif column as it stands and does not take the cessation dates into
        ''' account.
        ''' </summary>
        Public ReadOnly Property EstActif As Boolean
            Get
                Return _Actif
            End Get
        End Property
        Public ReadOnly Property PrelAutoR44 As String
            Get
                Return _EntPrelAutoR44
            End Get
        End Property
        Public ReadOnly Property PrelAutoR44Libelle As String
            Get
                Return _EntPrelAutoR44Libelle
            End Get
        End Property

        ''' <summary>
        ''' Comes from the PrelAutoR44 column. It is read separately from the PrelAutoR44 code and
        ''' label and is not derived from them.
        ''' </summary>
        Public ReadOnly Property EstPrelAutoR44() As Boolean
            Get
                Return _PrelAutoR44
            End Get
        End Property
        Public ReadOnly Property PrelAutoCaraR44 As String
            Get
                Return _EntPrelAutoCaraR44
            End Get
        End Property

        Public ReadOnly Property PrelAutoCaraR44Libelle As String
            Get
                Return _EntPrelAutoCaraR44Libelle
            End Get
        End Property

        ''' <summary>
        ''' Comes from the PrelAutoCaraR44 column. It is read separately from its code and label.
        ''' </summary>
        Public ReadOnly Property EstPrelAutoCaraR44() As Boolean
            Get
                Return _PrelAutoCaraR44
            End Get
        End Property


#End Region

#Region " MetaData du cahier Bellemex déléguée pour une clé de recherche"

#Region " MetaData N° Detenteur"

        Public ReadOnly Property NumeroDetenteur() As String
            Get
                ' Returns an empty string when there is no tiers number, so callers never get
                ' Nothing.
                If Me.NumeroTiers IsNot Nothing Then
                    Return Me.NumeroTiers.NumeroDetenteur
                End If
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property NombreOccurencesDetenteur() As Integer
            Get
                ' Each read of this property runs a count query against the database. It returns 0
                ' without a query when the holder number is empty.
                If Not String.IsNullOrEmpty(Me.NumeroDetenteur) Then
                    Return GetCountNumDetenteur(Me.NumeroTiers.NumeroDetenteur)
                End If
                Return 0
            End Get
        End Property

#End Region


#End Region

#Region " Adresse Properties"

        ''' <summary>
        ''' Addresses are loaded by the owning entity and the address type.
        ''' </summary>
        Private Function LoadAdresse(ByVal typeAdresse As BellemexAdresseType) As AdresseBellemex
            Return AdresseBellemex.Load(Me, typeAdresse)
        End Function


        ''' <summary>
        ''' L'adresse juridique de l'entreprise
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property AdresseJuridique() As AdresseBellemex
            Get
                ' The flag is set even when the load returns Nothing. A missing address is
                ' therefore queried once, not on every access.
                If Not Me._Loaded_AdrJuridique Then
                    Me._AdrJuridique = LoadAdresse(BellemexAdresseType.Juridique)
                    Me._Loaded_AdrJuridique = True
                End If
                Return Me._AdrJuridique
            End Get
        End Property

        ''' <summary>
        ''' L'adresse de correspondance de l'entreprise - Autrement dit l'adresse indexée n°CORRESPONDANCE
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property AdresseCorrespondance() As AdresseBellemex
            Get
                ' Same lazy pattern as AdresseJuridique. LoadAdresseCourrier relies on this
                ' property.
                If Not Me._Loaded_AdrCorrespondance Then
                    Me._AdrCorrespondance = LoadAdresse(BellemexAdresseType.Correspondance)
                    Me._Loaded_AdrCorrespondance = True
                End If
                Return Me._AdrCorrespondance
            End Get
        End Property

        ''' <summary>
        ''' L'adresse de facturation de l'entreprise - Autrement dit l'adresse indexée n°FACTURATION '
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property AdresseFacturation() As AdresseBellemex
            Get
                ' Same lazy pattern. LoadAdresseFacturation relies on this property.
                If Not Me._Loaded_AdrFacturation Then
                    Me._AdrFacturation = LoadAdresse(BellemexAdresseType.Facturation)
                    Me._Loaded_AdrFacturation = True
                End If
                Return Me._AdrFacturation
            End Get
        End Property


        ''' <summary>
        ''' L'adresse de livraison de l'entreprise - Autrement dit l'adresse indexée n LIVRAISON
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property AdresseLivraison() As AdresseBellemex
            Get
                ' Same lazy pattern as the other addresses.
                If Not Me._Loaded_AdrLivraison Then
                    Me._AdrLivraison = LoadAdresse(BellemexAdresseType.Livraison)
                    Me._Loaded_AdrLivraison = True
                End If
                Return Me._AdrLivraison
            End Get
        End Property

        Public Overloads Function GetTiersMuse(ByVal compta As InterServices.Objets.Comptabilite) As TiersMuse
            ' The accounting tiers is found from CodeBellemex. It returns whatever TiersMuse.Load
            ' gives for this accounting.
            Return TiersMuse.Load(compta, "M", Me.CodeBellemex)
        End Function

        Public Function GetTiersExterneMuse(ByVal compta As InterServices.Objets.Comptabilite) As TiersExterneMuse
            ' Looked up by CodeBellemex alone within the given accounting.
            Return TiersExterneMuse.Load(compta, Me.CodeBellemex)
        End Function

#End Region

#Region "Méthodes de chargement"

#Region " Méthodes de chargements privées"

        ''' <summary>
        ''' Lecture de la DataTable en base
        ''' </summary>
        ''' <param name="entId">clef unique de table</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function ReadData(ByVal entId As String) As DataRow
            ' An empty or Nothing key returns Nothing without a database call. In that case
            ' ReloadDataRow also yields Nothing.
            If String.IsNullOrEmpty(entId) Then Return Nothing

            Return InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "octave.sp_get_ENTERPRISE_Id",
                                                    New SqlParameter("@EntId", entId))
        End Function

#End Region

        ''' <summary>
        ''' Chargement d'une entité à partir de sa clef primaire 
        ''' </summary>
        ''' <param name="entId">Clef primaire de la table ENTERPRISE</param>
        ''' <returns>
        ''' Un objet <see cref="EntrepriseBellemex">Oc</see> OU 
        ''' Nothing SI la ligne n'existe plus sur la base 
        ''' </returns>
        ''' <remarks></remarks>
        Public Shared Function LoadEntId(ByVal entId As String) As EntrepriseBellemex
            Dim dRow As DataRow = ReadData(entId)
            If dRow IsNot Nothing Then
                ' A single row is loaded, so the row position is always 1.
                Return New EntrepriseBellemex(dRow, 1)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Chargement d'un tiers à partir de son N° Détenteur
        ''' </summary>
        ''' <param name="numDetenteur">N° détenteur recheché</param>
        ''' <returns>
        ''' Un objet <see cref="Tiers">Tiers</see> OU 
        ''' Nothing SI la ligne n'existe plus sur la base ou le N° détenteur n'est pas trouvé
        ''' </returns>
        ''' <remarks></remarks>
        Public Shared Function LoadNumDetenteur(ByVal numDetenteur As String) As EntrepriseBellemex
            ' An empty holder number returns Nothing without a database call.
            If String.IsNullOrEmpty(numDetenteur) Then Return Nothing
            Dim dRow As DataRow = InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "octave.sp_get_ENTERPRISE_NumDet",
                                                    New SqlParameter("@NumDetenteur", numDetenteur))

            ' Nothing from the data worker means no row matched, and the caller gets Nothing
            ' rather than an empty entity.
            If dRow Is Nothing Then Return Nothing
            Return New EntrepriseBellemex(dRow, 1)
        End Function

        ''' <summary>
        ''' Chargement d'un tiers à partir d'un <see cref="IdentifiantTiers">N° unique de tiers</see> 
        ''' </summary>
        ''' <param name="numTiers">N° de tiers recherché </param>
        ''' <returns>
        ''' Un objet <see cref="Tiers">Tiers</see> OU 
        ''' Nothing SI la ligne n'existe plus sur la base ou le N° de tiers n'est pas trouvé
        ''' </returns>
        ''' <remarks></remarks>
        Public Shared Function LoadNumTiers(ByVal numTiers As IdentifiantTiers) As EntrepriseBellemex
            ' A Nothing tiers number returns Nothing without a database call.
            If numTiers Is Nothing Then Return Nothing
            ' A tiers number is resolved through its DBQueryNumber by the same code lookup as
            ' LoadCodeBellemex.
            Return LoadCodeBellemex(numTiers.DBQueryNumber)
        End Function

        ''' <summary>
        ''' Chargement d'un tiers à partir d'un code BELLEMEX
        ''' </summary>
        ''' <param name="codeBellemex">code BELLEMEX recherché</param>
        ''' <returns>
        ''' Un objet <see cref="Tiers">Tiers</see> OU 
        ''' Nothing SI la ligne n'existe plus sur la base ou le code bellemex n'est pas trouvé
        ''' </returns>
        ''' <remarks></remarks>
        Public Shared Function LoadCodeBellemex(ByVal codeBellemex As String) As EntrepriseBellemex
            ' An empty code returns Nothing without a database call.
            If String.IsNullOrEmpty(codeBellemex) Then Return Nothing
            Dim dRow As DataRow = InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "octave.sp_get_ENTERPRISE_CodeOctave",
                                                    New SqlParameter("@CodeOctave", codeBellemex))

            If dRow Is Nothing Then Return Nothing
            Return New EntrepriseBellemex(dRow, 1)
        End Function


#End Region

#Region " Fonction de chargement du compteur d'enregistrement par clef "

        ''' <summary>
        ''' Retourne le nombre d'enregistrement pour la clef fournie
        ''' </summary>
        ''' <param name="numDetenteur">N° détenteur recheché</param> 
        ''' <returns>Une <see cref="Int32">valeur numérique entière</see> </returns>
        ''' <remarks></remarks>
        Private Shared Function GetCountNumDetenteur(ByVal numDetenteur As String) As Integer
            ' An empty holder number counts as 0 without a database call.
            If String.IsNullOrEmpty(numDetenteur) Then Return 0

            Dim rslt As Object = InterServicesDataWorker.NewInstance.ExecuteScalar(CommandType.StoredProcedure, "octave.sp_getcount_ENTERPRISE_NumDet",
                                                    New SqlParameter("@NumDetenteur", numDetenteur))
            ' ExecuteScalar gives Nothing when the procedure returns no rows, and this counts as
            ' 0.
            If rslt Is Nothing Then Return 0

            ' The scalar must convert to Integer. CInt throws on a value it cannot convert.
            Return CInt(rslt)
        End Function


#End Region

    End Class


    ''' <summary>
    ''' A typed collection of EntrepriseBellemex. Instances are created only through NewInstance.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class EntrepriseBellemexCollection
        Inherits BaseDataEntityCollection(Of EntrepriseBellemex)

        ''' <summary>
        ''' Kept private so that instances come from NewInstance.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

#Region " Serialization Support "

        ''' <summary>
        ''' Constructeur utilisé pour la déserialisation de la classe 
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' The base restores the items.
            MyBase.New(info, context)
        End Sub


        ''' <summary>
        ''' Implémente ISerializable
        ''' Populates a <see cref="SerializationInfo" /> with the data needed to serialize the target object.
        ''' </summary>
        ''' <param name="info">The object to populate with data.</param>
        ''' <param name="context">context (see <see cref="StreamingContext" />) for this serialization.</param>
        ''' <remarks>Override cette méthode pour vous assurer de sérialiser toutes les propriétés qui en ont besoin
        ''' lors de la sérialisation de l'objet. Rappellez vous que la méthode de base sérialise toutes les autres propriétés</remarks>
        <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2236:CallBaseClassMethodsOnISerializableTypes")> _
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Méthode de création de la collection "

        ''' <summary>
        ''' Permet de créer une instance non initialisée de la classe
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function NewInstance() As EntrepriseBellemexCollection
            Return New EntrepriseBellemexCollection
        End Function

        ''' <summary>
        ''' Permet de créer une instance initialisée avec le résultat d'une requête
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of EntrepriseBellemex)) As EntrepriseBellemexCollection
            Dim res As EntrepriseBellemexCollection = NewInstance()
            ' The collection is filled from the query result as it is passed in.
            res.InitializeCollection(queryResult)
            Return res
        End Function

#End Region

    End Class

End Namespace
