Imports System.Runtime.Serialization
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Oracle.CoreData
Imports GallaTor.UI.Core
Imports Lordaren.InterServices.Objets
Imports Lordaren.Progs.Data

Imports System.ComponentModel
Imports Microsoft.Data.SqlClient
Imports System.Collections.ObjectModel

Namespace Lordaren.Progs.Objets.Security

    ''' <summary>
    ''' Classe représentant un utilisateur enregistré (habilité à se connecter à l'application) dans le package de sécurité des applications protégées
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class RegisteredUser
        Inherits ProgsUpdatableDataEntity

#Region "Builders"

        ''' <summary>
        ''' Construit un nouvel objet <see cref="RegisteredUser"/>
        ''' </summary>
        Public Sub New()
            MyBase.New()

            _AllowedOrganismes = OrganismeCollection.NewInstance()
            AddHandler _AllowedOrganismes.ListChanged, AddressOf HandleSubCollectionsListChanged

        End Sub

        ''' <summary>
        ''' Construit un nouvel objet <see cref="RegisteredUser"/>. Ce constructeur ne devrait être utilisé que par les fonctions 
        ''' de chargement basées sur un DataRow
        ''' </summary>
        ''' <param name="dRow">Objet <see cref="DataRow"/> source</param>
        ''' <param name="rowPosition">Position de la ligne pour chargement partiel</param>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)

        End Sub

        ''' <summary>
        ''' Constructeur de désérialisation
        ''' </summary>
        ''' <param name="info"><see cref="SerializationInfo" /> portant les informations d'initialisation de l'objet</param>
        ''' <param name="context">Données du contexte</param>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)

        End Sub

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Définit les informations de sérialisation de cet objet pour les méthodes de sérialisation natives du langage
        ''' </summary>
        ''' <param name="info">Données pour la sérialisation</param>
        ''' <param name="context">Contexte pour la sérialisation</param>
        <System.Security.SecurityCritical()>
        Public Overloads Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)

        End Sub

        ''' <summary>
        ''' Sérialise les données de cette classe dans le flux spécifié. Attention, l'entrée et la sortie doivent être symétriques
        ''' </summary>
        ''' <param name="writer">Flux dans lequel écrire les données de cette classe</param>
        ''' <param name="context">Objet de contexte associé à la sérialisation ; Non utilisé dans cette méthode ; Passer Nothing</param>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            MyBase.InternalSerializeOwnedData(writer, context)

            ' Pour chacune des propriétés de cet objet, inscrire la donnée portée dans le flux, en évitant si possible les appels
            ' de fonction. IL EST TRES IMPORTANT DE GERER LES TYPES NULLABLE !
            ' La règle de nommage est la suivante : pour une variable de nom m_maPropriete, ecrire `writer.Write(m_maPropriete)`
            ' Pour un objet sérialisable, me me être sérialisé via cette méthode FastSerializer, écrire avec WriteObject, car
            ' cette méthode s'occupe au préalable de l'inscription du type

            writer.Write(_Active)
            ' The order of these writes must match the reads in InternalDeserializeOwnedData field
            ' by field. The stream carries no field names, so inserting, removing or reordering
            ' one write shifts every read that follows it.
            writer.WriteOptimized(_WindowsIdentity)
            writer.WriteOptimized(_Domaine)
            writer.WriteOptimized(_NomCourt)
            writer.WriteOptimized(_Nom)
            writer.WriteOptimized(_Prenom)
            writer.WriteOptimized(_CdOrganisme)
            writer.WriteObject(_AllowedOrganismes)
            writer.WriteOptimized(_Courriel)
            writer.WriteOptimized(_IdentifiantBellemex)

            writer.Write(_Loaded_Profils)
            writer.WriteObject(_Profils)

        End Sub

        ''' <summary>
        ''' Désérialise les données de cette classe à partir du flux spécifié. Attention, l'entrée et la sortie doivent être symétriques
        ''' </summary>
        ''' <param name="reader">Flux depuis lequel lire les données de cette classe</param>
        ''' <param name="context">Objet de contexte associé à la sérialisation ; Non utilisé dans cette méthode ; Passer Nothing</param>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            ' Pour chacune des propriétés de cet objet, lire la donnée portée dans le flux, en évitant si possible les appels
            ' de fonction
            ' La règle de nommage est la suivante : pour une variable de nom m_maPropriete, lire `m_maPropriete = reader.ReadBoolean()`
            ' Pour un objet sérialisable à l'écriture avec WriteObject, lire avec ReadObject, car cette méthode s'occupe de 
            ' désérialiser avec le bon type

            With reader
                _Active = .ReadBoolean()
                _WindowsIdentity = .ReadOptimizedString()
                _Domaine = .ReadOptimizedString()
                _NomCourt = .ReadOptimizedString()
                _Nom = .ReadOptimizedString()
                _Prenom = .ReadOptimizedString()
                _CdOrganisme = .ReadOptimizedString()
                _AllowedOrganismes = CType(.ReadObject(), OrganismeCollection)
                If _AllowedOrganismes IsNot Nothing Then
                    AddHandler _AllowedOrganismes.ListChanged, AddressOf HandleSubCollectionsListChanged
                End If
                _Courriel = .ReadOptimizedString()
                _IdentifiantBellemex = .ReadOptimizedString()

                ' _Loaded_Profils is restored before _Profils. When it comes back True, the
                ' Profils getter trusts the deserialized collection and does not reload from the
                ' database.
                _Loaded_Profils = .ReadBoolean()
                _Profils = CType(.ReadObject(), AffectationUsersCollection)
                ' _Profils may have been written as Nothing when profiles were never loaded. The
                ' handler is attached only when a collection came back, so that the subscription
                ' is not made on Nothing.
                If _Profils IsNot Nothing Then
                    AddHandler _Profils.ListChanged, AddressOf HandleSubCollectionsListChanged
                End If

            End With

        End Sub

#End Region

#Region " Objet métier et persistance "

        ''' <summary>
        ''' Retourne une chaine de texte représentant cet objet
        ''' </summary>
        ''' <returns>Chaine de texte représentant cet objet</returns>
        Public Overrides Function ToString() As String
            Return "{0} {1}".ToFormatInvariant(_Nom, _Prenom).Trim

        End Function

        ''' <summary>
        ''' Each assignment is deleted first, and the loop stops at the first failure with False.
        ''' Assignments deleted before that failure stay deleted. MyBase.Delete is called directly,
        ''' so the EstUtilise check in this class's Delete override does not run.
        ''' </summary>
        Public Function DeleteWithProfils() As Boolean
            For Each profil As AffectationUsers In Profils
                If Not profil.Delete Then Return False
            Next

            Return MyBase.Delete()

        End Function

        ''' <summary>
        ''' Retourne l'identité de l'entité, souvent sous la forme d'un code ou d'un identifiant unique
        ''' </summary>
        ''' <returns>Identifiant ou code de l'entité</returns>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' An entity that has not been saved has no primary key yet, so "N/A" is shown
                ' instead.
                Return If(DatabasePrimaryKeyValue Is Nothing, "N/A", DatabasePrimaryKeyValue.ToString())
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type de l'entité (code produit, lieu, etc.)
        ''' </summary>
        ''' <returns>Type de l'entité.</returns>
        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Utilisateur enregistré"
            End Get
        End Property

        ''' <summary>
        ''' Intervention sur le moment où l'entité est validée en contrôlant les données obligatoires
        ''' </summary>
        ''' <param name="e">Arguments de l'événement</param>
        ''' <remarks>
        ''' Ne pas oublier de faire `e.Validated = False` en cas de non validation, sous peine de voir un message 
        ''' d'erreur de base de données sans connaitre la raison de l'arrêt du processus de mise à jour
        ''' </remarks>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            ' The checks run in order and stop at the first failure, so the user sees one warning
            ' at a time. e.Validated must be set to False on each failure.
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnValidating(e)

            'Identité Windows obligatoire
            If String.IsNullOrEmpty(_WindowsIdentity) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'identité Windows de l'utilisateur est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            'Nom court obligatoire
            If String.IsNullOrEmpty(_NomCourt) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le nom court de l'utilisateur est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            'Nom obligatoire
            If String.IsNullOrEmpty(_Nom) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le nom de l'utilisateur est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            'Prénom obligatoire
            If String.IsNullOrEmpty(_Prenom) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le prénom de l'utilisateur est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            'Organisme de rattachement obligatoire
            If Organisme Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'organisme de rattachement de l'utilisateur est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            'Organismes autorisés obligatoires
            If _AllowedOrganismes Is Nothing OrElse _AllowedOrganismes.Count < 1 Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'utilisateur doit avoir au moins un organisme autorisé !")
                e.Validated = False
                Exit Sub
            End If

            ' CodeOrganisme is searched in the ';'-joined text from AllowedOrganismesText, for
            ' example "A1;B2", rather than in the collection itself.
            If Not AllowedOrganismesText.Contains(CodeOrganisme) Then
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, "L'organisme principal '{0}' doit également figurer dans les organismes autorisés !", LibelleOrganismeNomLong)
                e.Validated = False
                Exit Sub
            End If

            'Courriel obligatoire
            If String.IsNullOrEmpty(_Courriel) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'adresse mail de l'utilisateur est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' The uniqueness check runs only for new users, and it costs a database round trip.
            ' Changing the identity or short name of an existing user is not checked here.
            If DataState = DataState.AddedPending AndAlso IdExists(Me) Then
                UserMessage.MessageWarning(WarnTitleUidExists, "L'identité Windows '{0}' ou le nom d'utilisateur '{1}' n'est pas valide car il est déjà utilisé au niveau d'un autre utilisateur !", _WindowsIdentity, _NomCourt)
                e.Validated = False
                Exit Sub
            End If

        End Sub

        ''' <summary>
        ''' Remplit l'objet avec les valeurs d'un <see cref="DataRow"/> (montage données objet)
        ''' </summary>
        ''' <param name="dRow">Ligne de données à traiter</param>
        ''' <param name="rowPosition">Position de la ligne pour chargement partiel</param>
        ''' <remarks>Cette méthode doit être réécrite dans les objets dérivés pour prendre en compte les caractéristiques propres</remarks>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            'Instanciation
            Dim lstCol As New HashSet(Of String)
            ' Column names are collected so that optional columns such as IdentifiantBellemex can
            ' be missing from the result set without throwing.
            For Each col As DataColumn In dRow.Table.Columns
                lstCol.Add(col.ColumnName)
            Next

            ' Montage
            _AllowedOrganismes = OrganismeCollection.NewInstance

            ' CInt throws if IdUser is DBNull. This column and the other non-optional ones below
            ' must be present in every row.
            SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdUser")))
            _Active = CBool(dRow("Active"))
            ' Identity, short name and last name are stored upper-cased (invariant culture). This
            ' keeps them consistent with the getters and with the dictionary keys used by GetUser
            ' and UserExists.
            _WindowsIdentity = dRow("WindowsIdentity").ToString.ToUpperInvariant
            _Domaine = If(dRow.IsNull("Domaine"), String.Empty, dRow("Domaine").ToString.ToUpperInvariant)
            _NomCourt = dRow("NomCourt").ToString.ToUpperInvariant
            _Nom = dRow("Nom").ToString.ToUpperInvariant
            ' Prenom, like its getter, keeps its original case.
            _Prenom = dRow("Prenom").ToString
            _CdOrganisme = dRow("CdOrganisme").ToString
            ' Codes are separated by ';'. An empty column still yields one element, "", which is
            ' passed to GetOrganisme. Adjacent separators also produce empty elements.
            For Each code As String In dRow("AllowedOrganismes").ToString.Split(";"c)
                _AllowedOrganismes.Add(Organisme.GetOrganisme(code))
            Next
            _Courriel = dRow("Courriel").ToString

            If lstCol.Contains("IdentifiantBellemex") Then
                _IdentifiantBellemex = If(dRow.IsNull("IdentifiantBellemex"), String.Empty, dRow("IdentifiantBellemex").ToString)
            Else
                _IdentifiantBellemex = String.Empty
            End If

            ' The handler is attached only after the loop above, so the adds made while filling do
            ' not reach HandleSubCollectionsListChanged. Because of that, they do not raise change
            ' notifications.
            AddHandler _AllowedOrganismes.ListChanged, AddressOf HandleSubCollectionsListChanged

            ' Fin de processus de chargement
            _Loaded_Profils = False

        End Sub

        ''' <summary>
        ''' Enregistre l'objet par progs.Action_AUTH_USERS ; une insertion relit l'IdUser créé et le
        ''' dictionnaire des utilisateurs est vidé après un enregistrement réussi.
        ''' </summary>
        ''' <remarks>Active part en '1' ou '0' : la procédure le déclare char(1) pour une colonne bit.</remarks>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            Dim pIdUser As New SqlParameter("@IdUser", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(IdUser))}
            Dim ok As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "progs.Action_AUTH_USERS",
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdUser,
                New SqlParameter("@Active", SqlDbType.Char, 1) With {.Value = FillParameter(If(_Active, "1", "0"))},
                New SqlParameter("@WindowsIdentity", SqlDbType.VarChar, 50) With {.Value = FillParameter(_WindowsIdentity)},
                New SqlParameter("@Domaine", SqlDbType.VarChar, 20) With {.Value = FillParameter(_Domaine)},
                New SqlParameter("@NomCourt", SqlDbType.VarChar, 10) With {.Value = FillParameter(_NomCourt)},
                New SqlParameter("@Nom", SqlDbType.VarChar, 30) With {.Value = FillParameter(_Nom)},
                New SqlParameter("@Prenom", SqlDbType.VarChar, 30) With {.Value = FillParameter(_Prenom)},
                New SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(_CdOrganisme)},
                New SqlParameter("@AllowedOrganismes", SqlDbType.VarChar, 255) With {.Value = FillParameter(AllowedOrganismesText)},
                New SqlParameter("@Courriel", SqlDbType.VarChar, 100) With {.Value = FillParameter(_Courriel)},
                New SqlParameter("@IdentifiantBellemex", SqlDbType.VarChar, 20) With {.Value = FillParameter(_IdentifiantBellemex)}))
            If ok AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdUser.Value))
            If ok Then ResetDictionary()
            Return ok
        End Function

        ''' <summary>
        ''' Relit les données de l'objet depuis la source de données (montage classique)
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                Return ReadData(IdUser)
            End Get
        End Property

        ''' <summary>
        ''' Déclenche les traitements des entités dépendantes lors de la mise à jour de cet objet (après sauvegarde de cet objet)
        ''' </summary>
        ''' <returns>Indique si tout s'est bien passé (True) ou s'il y a une erreur (False)</returns>
        ''' <remarks>
        ''' Cette méthode doit surcharger la méthode d'origine car les UpdateBehaviors, à partir de la v3.1.7 du package de persistance
        ''' ne gèrent que les collections liées par clé interne. Ici les affectations profils sont liées par la clé winUser
        ''' </remarks>
        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
            ' Traiter l'ajout

            For Each prof As AffectationUsers In Profils
                ' Assignments marked Deleted are skipped. The others are stamped with IdUser,
                ' which exists only after the insert. The first assignment that fails to save
                ' aborts the loop and returns False; earlier saves are not undone.
                If prof.DataState <> DataState.Deleted Then
                    prof.MajCodeUser(IdUser)
                    If Not prof.SaveToDatabase Then Return False
                End If
            Next

            ' Retour par défaut
            Return MyBase.DependanceUpdateAfterAdding
        End Function

        ''' <summary>
        ''' Déclenche les traitements des entités dépendantes avant la mise à jour de cet objet (avant sauvegarde de cet objet)
        ''' </summary>
        ''' <returns>Indique si tout s'est bien passé (True) ou s'il y a une erreur (False)</returns>
        ''' <remarks>
        ''' Cette méthode doit surcharger la méthode d'origine car les UpdateBehaviors, à partir de la v3.1.7 du package de persistance
        ''' ne gèrent que les collections liées par clé interne. Ici les affectations profils sont liées par la clé winUser
        ''' </remarks>
        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
            ' Traiter la modification
            If _Loaded_Profils AndAlso Profils IsNot Nothing AndAlso Profils.IsDirty AndAlso Not Profils.SaveToDatabase Then
                ' _Loaded_Profils is tested first because reading Profils triggers a database
                ' load. Profiles that were never loaded cannot hold pending changes, so the save
                ' is skipped for them.
                Return False
            End If

            ' Retour par défaut
            Return MyBase.DependanceUpdateBeforeModifying
        End Function

        ''' <summary>
        ''' Déclenche les traitements des entités dépendantes avant la suppression de cet objet (avant suppression de cet objet)
        ''' </summary>
        ''' <returns>Indique si tout s'est bien passé (True) ou s'il y a une erreur (False)</returns>
        ''' <remarks>
        ''' Cette méthode doit surcharger la méthode d'origine car les UpdateBehaviors, à partir de la v3.1.7 du package de persistance
        ''' ne gèrent que les collections liées par clé interne. Ici les affectations profils sont liées par la clé winUser
        ''' </remarks>
        Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
            ' Traiter la suppression
            If Profils IsNot Nothing AndAlso Profils.IsDirty AndAlso Not Profils.SaveToDatabase Then
                ' This path does not check _Loaded_Profils, so reading Profils here loads the
                ' assignments from the database if they were not yet loaded.
                Return False
            End If

            ' Retour par défaut
            Return MyBase.DependanceUpdateBeforeDeleting

        End Function

        ''' <summary>
        ''' Supprime cet objet dans la source de données
        ''' </summary>
        ''' <returns>True si la suppression est intervenue avec succès, False sinon</returns>
        Public Overrides Function Delete() As Boolean
            ' The user cannot be deleted while it is still in use. The check queries the database
            ' on every call.
            If EstUtilise Then
                UserMessage.MessageCritical(WarnTitleSuppressionImpossible, "L'utilisateur n°{0} ne peut être supprimée car il est rattaché à des profils !".ToFormat(IdUser))
                Return False
            End If


            Return MyBase.Delete()

        End Function

#End Region

#Region "Gestion propriétés et persistance"

#Region " IdUser "

        ''' <summary>
        ''' Obtient Identifiant unique de l'utilisateur
        ''' </summary>
        Public ReadOnly Property IdUser As Integer
            Get
                ' For an entity that has not been saved, DatabasePrimaryKeyValue is Nothing. CType
                ' turns Nothing into 0, so IdUser is 0 rather than throwing.
                Return CType(DatabasePrimaryKeyValue, Integer)
            End Get
        End Property

#End Region

#Region " Active "

        ''' <summary>
        ''' Variable (Boolean) déterminant si l'utilisateur peut se connecter à l'application
        ''' </summary>
        Private _Active As Boolean
        ''' <summary>
        ''' Obtient ou définit la variable (Boolean) déterminant si l'utilisateur peut se connecter à l'application
        ''' </summary>
        Public Property Active As Boolean
            Get
                Return _Active
            End Get
            Set(value As Boolean)
                If Not Object.Equals(_Active, value) Then
                    OnPropertyChanging(NameOf(Active))
                    _Active = value
                    OnPropertyChanged(NameOf(Active))
                End If
            End Set
        End Property

#End Region

#Region " WindowsIdentity "

        ''' <summary>
        ''' Variable contenant la chaine de caractère qui est l'identifiant (ou identité) de l'utilisateur dans Windows, c'est à dire la 
        ''' réponse à la requete SELECT USERNAME FROM USER_CONNECTION_INFO
        ''' </summary>
        Private _WindowsIdentity As String
        ''' <summary>
        ''' Obtient ou définit la chaine de caractère qui est l'identifiant (ou identité) de l'utilisateur dans Windows, c'est à dire la 
        ''' réponse à la requete SELECT USERNAME FROM USER_CONNECTION_INFO
        ''' </summary>
        Public Property WindowsIdentity As String
            Get
                ' Callers always get upper case, and get "" instead of Nothing.
                If _WindowsIdentity IsNot Nothing Then
                    Return _WindowsIdentity.ToUpperInvariant()
                Else
                    Return String.Empty
                End If
            End Get
            Set(ByVal value As String)
                ' The raw field is compared, not the upper-cased getter value. Setting "dupont"
                ' over a stored "DUPONT" therefore counts as a change and raises notifications.
                If Not Object.Equals(_WindowsIdentity, value) Then
                    OnPropertyChanging(NameOf(WindowsIdentity))
                    _WindowsIdentity = value
                    OnPropertyChanged(NameOf(WindowsIdentity))
                End If
            End Set
        End Property

#End Region

#Region "Domaine"

        ''' <summary>
        ''' Variable contenant la chaine de caractère qui est le domaine ou est lié l'utilisateur
        ''' </summary>
        Private _Domaine As String
        ''' <summary>
        ''' Obtient ou définit la chaine de caractère qui est le domaine ou est lié l'utilisateur
        ''' </summary>
        Public Property Domaine As String
            Get
                If _Domaine IsNot Nothing Then
                    Return _Domaine.ToUpperInvariant()
                Else
                    Return String.Empty
                End If
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_Domaine, value) Then
                    OnPropertyChanging(NameOf(Domaine))
                    _Domaine = value
                    OnPropertyChanged(NameOf(Domaine))
                End If
            End Set
        End Property

#End Region

#Region " NomCourt "

        ''' <summary>
        ''' Variable contenant la chaine de caractère qui est l'identifiant court de l'utilisateur dans l'application
        ''' </summary>
        Private _NomCourt As String
        ''' <summary>
        ''' Obtient ou définit la chaine de caractère qui est l'identifiant court de l'utilisateur dans l'application
        ''' </summary>
        Public Property NomCourt As String
            Get
                If _NomCourt IsNot Nothing Then
                    Return _NomCourt.ToUpperInvariant()
                Else
                    Return String.Empty
                End If
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_NomCourt, value) Then
                    OnPropertyChanging(NameOf(NomCourt))
                    _NomCourt = value
                    OnPropertyChanged(NameOf(NomCourt))
                End If
            End Set
        End Property

#End Region

#Region " Nom et prénom de l'utilisateur "

#Region " Nom "

        ''' <summary>
        ''' Variable contenant la chaine de caractère qui est le nom de l'utilisateur
        ''' </summary>
        Private _Nom As String
        ''' <summary>
        ''' Obtient ou définit la chaine de caractère qui est le nom de l'utilisateur
        ''' </summary>
        Public Property Nom As String
            Get
                If _Nom IsNot Nothing Then
                    Return _Nom.ToUpperInvariant()
                Else
                    Return String.Empty
                End If
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_Nom, value) Then
                    OnPropertyChanging(NameOf(Nom))
                    _Nom = value
                    OnPropertyChanged(NameOf(Nom))
                End If
            End Set
        End Property

#End Region

#Region " Prénom "

        ''' <summary>
        ''' Variable contenant la chaine de caractère qui est le prénom de l'utilisateur
        ''' </summary>
        Private _Prenom As String
        ''' <summary>
        ''' Obtient ou définit la chaine de caractère qui est le prénom de l'utilisateur
        ''' </summary>
        Public Property Prenom As String
            Get
                Return _Prenom
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_Prenom, value) Then
                    OnPropertyChanging(NameOf(Prenom))
                    _Prenom = value
                    OnPropertyChanged(NameOf(Prenom))
                End If
            End Set
        End Property

#End Region

#End Region

#Region " Dans quel organisme travaille cet utilisateur "

        ''' <summary>
        ''' Variable contenant le code de l'organisme de rattachement de l'utilisateur
        ''' </summary>
        Private _CdOrganisme As String

        ''' <summary>
        ''' Obtient ou définit Dans quel organisme travaille cet utilisateur
        ''' </summary>
        Public Property Organisme As Organisme
            Get
                ' Every read looks the code up again through GetOrganisme, so the value reflects
                ' the current organisation list.
                Return Organisme.GetOrganisme(_CdOrganisme)
            End Get
            Set(ByVal value As Organisme)
                ' Nothing is stored as "" so that the field never holds Nothing after a set. The
                ' four dependent property names are notified together because each one is derived
                ' from _CdOrganisme.
                Dim val As String = If(value Is Nothing, String.Empty, value.IdOrganisme)
                If Not Object.Equals(_CdOrganisme, val) Then
                    OnPropertyChanging(NameOf(CodeOrganisme), NameOf(Organisme), NameOf(LibelleOrganismeNomCourt), NameOf(LibelleOrganismeNomLong))
                    _CdOrganisme = val
                    OnPropertyChanged(NameOf(CodeOrganisme), NameOf(Organisme), NameOf(LibelleOrganismeNomCourt), NameOf(LibelleOrganismeNomLong))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Obtient Dans quel organisme travaille cet utilisateur (code sur 6 caractères)
        ''' </summary>
        Public ReadOnly Property CodeOrganisme As String
            Get
                Return _CdOrganisme
            End Get
        End Property

        ''' <summary>
        ''' Obtient Dans quel organisme travaille cet utilisateur (nom court)
        ''' </summary>
        Public ReadOnly Property LibelleOrganismeNomCourt As String
            Get
                If Organisme IsNot Nothing Then Return Organisme.LibelleCourt
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Obtient Dans quel organisme travaille cet utilisateur (nom long)
        ''' </summary>
        Public ReadOnly Property LibelleOrganismeNomLong As String
            Get
                If Organisme IsNot Nothing Then Return Organisme.LibelleLong
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Variable contenant la liste des organisme pour lesquels l'utilisateur a des droits
        ''' </summary>
        Private _AllowedOrganismes As OrganismeCollection

        ''' <summary>
        ''' Obtient la liste des organisme pour lesquels l'utilisateur a des droits
        ''' </summary>
        Public ReadOnly Property AllowedOrganismes As OrganismeCollection
            Get
                Return _AllowedOrganismes
            End Get
        End Property

        ''' <summary>
        ''' Obtient la liste des organisme pour lesquels l'utilisateur a des droits
        ''' </summary>
        Public ReadOnly Property AllowedOrganismesText As String
            Get
                ' Each code is followed by ';', then ¤ is appended so that the trailing ";¤" can
                ' be stripped in one Replace. For example, "A1;B2;" becomes "A1;B2¤", then
                ' "A1;B2". An empty list returns "".
                Dim resultAllowOrg As New System.Text.StringBuilder()

                For Each o As Organisme In _AllowedOrganismes
                    resultAllowOrg.Append(o.IdOrganisme + ";")
                Next

                If resultAllowOrg.Length > 0 Then
                    resultAllowOrg.Append("¤"c)
                    resultAllowOrg = resultAllowOrg.Replace(";¤", "")
                End If

                Return resultAllowOrg.ToString()
            End Get
        End Property

#End Region

#Region " Courriel de l'utilisateur "

        ''' <summary>
        ''' Variable contenant l'adresse email de l'utilisateur
        ''' </summary>
        Private _Courriel As String
        ''' <summary>
        ''' Obtient ou définit l'adresse email de l'utilisateur
        ''' </summary>
        Public Property Courriel As String
            Get
                Return _Courriel
            End Get
            Set(value As String)
                If Not Object.Equals(_Courriel, value) Then
                    OnPropertyChanging(NameOf(Courriel))
                    _Courriel = value
                    OnPropertyChanged(NameOf(Courriel))
                End If
            End Set
        End Property

#End Region

#Region " Identifiant Bellemex (= Code IUP) "

        ''' <summary>
        ''' Variable contenant l'identifiant dans Bellemex de l'utilisateur : seuls les utilisateurs connus d'Bellemex peuvent avoir un code IUP
        ''' </summary>
        Private _IdentifiantBellemex As String
        ''' <summary>
        ''' Obtient ou définit l'identifiant dans Bellemex de l'utilisateur : seuls les utilisateurs connus d'Bellemex peuvent avoir un code IUP
        ''' </summary>
        Public Property IdentifiantBellemex As String
            Get
                Return _IdentifiantBellemex
            End Get
            Set(value As String)
                If Not Object.Equals(_IdentifiantBellemex, value) Then
                    OnPropertyChanging(NameOf(IdentifiantBellemex))
                    _IdentifiantBellemex = value
                    OnPropertyChanged(NameOf(IdentifiantBellemex))
                End If
            End Set
        End Property

#End Region

#Region " Autres systemes "

#Region " Est utilisé ? "

        ''' <summary>
        ''' Obtient un booléen indiquant s'ils sont utilisés dans un autre processus de l'application
        ''' </summary>
        Public ReadOnly Property EstUtilise As Boolean
            Get
                ' Each read runs a stored procedure; nothing is cached here.
                Return IsUsed(Me)
            End Get
        End Property

#End Region

#Region " Profils de l'utilisateur "

        ''' <summary>
        ''' Variable avec indication sur si les profils de l'utilisateur ont été directement chargés 
        ''' (i.e : pas un seul accès en base de données pour sapees demandé dans l'application client)
        ''' </summary>
        Private _Loaded_Profils As Boolean

        ''' <summary>
        ''' Variable contenant les profils de l'utilisateur
        ''' </summary>
        Private _Profils As AffectationUsersCollection

        ''' <summary>
        ''' Obtient les profils de l'utilisateur
        ''' </summary>
        Public ReadOnly Property Profils As AffectationUsersCollection
            Get
                ' The first read loads the assignments from the database, and later reads return
                ' the cached collection until ReloadProfils is called.
                LoadRelatedProfils()
                Return _Profils
            End Get
        End Property

        ''' <summary>
        ''' Renvoie le nombre de profils de cet utilisateur (permet de griser le bouton d'édition des profils si Zero)
        ''' </summary>
        Public ReadOnly Property NombreProfils As Integer
            Get
                ' Reading the count also triggers the lazy load of the assignments.
                If Profils IsNot Nothing Then Return Profils.Count
                Return 0
            End Get
        End Property

#End Region

#End Region

#End Region

#Region " Accès aux données et chargement "

        ''' <summary>
        ''' Déclenche le rechargement des profils
        ''' </summary>
        Public Sub ReloadProfils()
            ' The flag is cleared so that LoadRelatedProfils replaces the current collection. Any
            ' unsaved changes in it are dropped.
            _Loaded_Profils = False
            LoadRelatedProfils()

        End Sub

        Private Sub LoadRelatedProfils()
            If Not _Loaded_Profils Then
                OnPropertyChanging(New String() {NameOf(Profils), NameOf(NombreProfils)})

                If _Profils IsNot Nothing Then
                    ' The handler is removed from the old collection so that it no longer raises
                    ' changes on this entity once it is replaced.
                    RemoveHandler _Profils.ListChanged, AddressOf HandleSubCollectionsListChanged
                End If
                _Profils = AffectationUsersCollection.Load(Me)
                If _Profils Is Nothing Then
                    ' An empty collection is used when nothing is returned, so Profils is never
                    ' Nothing after a load.
                    _Profils = AffectationUsersCollection.NewInstance()
                End If
                AddHandler _Profils.ListChanged, AddressOf HandleSubCollectionsListChanged

                _Loaded_Profils = True
                ' The DataState is kept, so loading assignments does not mark the user as
                ' modified.
                OnPropertyChangedWithKeepDatastate(New String() {NameOf(Profils), NameOf(NombreProfils)})
            End If

        End Sub

        ''' <summary>
        ''' Traite les changements de profils demandés par l'UI
        ''' </summary>
        ''' <param name="updateElements">Liste des changements à prendre en compte</param>
        Public Sub TraiterAffectationProfils(ByVal updateElements As IEnumerable(Of AffectationUsers))
            If updateElements Is Nothing Then Throw New ArgumentNullException(NameOf(updateElements))

            'Synthèse actuelle
            Dim actElements As New Dictionary(Of Integer, AffectationUsers)

            ' Reading Profils triggers the lazy load. Dictionary.Add throws if two current
            ' assignments share a CodeProfil.
            For Each actElement As AffectationUsers In Profils
                actElements.Add(actElement.CodeProfil, actElement)
            Next

            'Analyse des updates
            For Each updateElement As AffectationUsers In updateElements
                Select Case updateElement.DataState
                    Case DataState.AddedPending, DataState.Updated
                        ' An added or updated assignment is appended only if its profile code is
                        ' not already present. Removing it from actElements marks that code as
                        ' kept.
                        If Not actElements.ContainsKey(updateElement.CodeProfil) Then Profils.Add(updateElement)
                        actElements.Remove(updateElement.CodeProfil)
                    Case DataState.Unchanged
                        'Selection des données non modifiées
                        actElements.Remove(updateElement.CodeProfil)
                    ' Deleted entries are left in actElements on purpose, so they are removed
                    ' below. So is any current assignment whose code does not appear in
                    ' updateElements.
                    Case DataState.Deleted
                End Select
            Next

            'Et pour supprimer, ça se complique ! Traitement des données pas modifiées
            For Each deleteElement As AffectationUsers In actElements.Values
                ' The Boolean returned by Delete is not checked. The entry is removed from Profils
                ' in either case.
                deleteElement.Delete()
                Profils.Remove(deleteElement)
            Next

        End Sub

        Private Sub HandleSubCollectionsListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
            ' Or evaluates both operands. When a sync update or a data load is under way, the
            ' change is notified without altering the DataState, so the entity is not marked
            ' dirty.
            Dim inIsUpdatingSilently As Boolean = GetElementIsProcessingMajSync(e) Or IsDataLoading

            'Organismes autorisés
            If sender Is _AllowedOrganismes Then
                If inIsUpdatingSilently Then
                    OnPropertyChangedWithKeepDatastate(New String() {NameOf(AllowedOrganismes), NameOf(AllowedOrganismesText)})
                Else
                    OnPropertyChanged(New String() {NameOf(AllowedOrganismes), NameOf(AllowedOrganismesText)})
                End If
            End If

            'Profils de l'utilisateur
            If sender Is _Profils Then
                If inIsUpdatingSilently Then
                    OnPropertyChangedWithKeepDatastate(NameOf(Profils))
                Else
                    OnPropertyChanged(NameOf(Profils))
                End If
            End If

        End Sub

        Private Shared Function ReadData(ByVal idUser As Integer) As DataRow
            Return ProgsDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "progs.sp_get_AUTH_USERS",
                                                          New SqlParameter("@IdUser", idUser))
        End Function

        Public Shared Function IsUsed(ByVal util As RegisteredUser) As Boolean
            If util Is Nothing Then
                Throw New ArgumentNullException("util")
            End If

            ' Interroge la base pour voir si une autre classe utilise l'entité
            Dim result As Object = ProgsDataWorker.NewInstance.ExecuteScalar(CommandType.StoredProcedure, "progs.sp_getused_AUTH_USERS",
                                                                            New SqlParameter("@CdUser", util.IdUser))

            ' Transformer le résultat en valeur booléenne
            Return CType(result, Integer) > 0

        End Function

        ''' <summary>
        ''' Renvoie vrai si l'identité Windows ou le nom court de l'utilisateur passé en paramètre est déjà présent en base de données
        ''' </summary>
        ''' <param name="util">Utilisateur à comparer</param>
        ''' <returns>True si un utilisateur quelconque possède déjà la même identité Windows ou Nom court, ou False sinon</returns>
        ''' <remarks>
        ''' Si functionUser.IdUser vaut 0 et qu'un utilisateur possède la même IdentityWindows ou NomCourt non 0 en base, la 
        ''' méthode renvoie True
        ''' </remarks>
        Private Shared Function IdExists(ByVal util As RegisteredUser) As Boolean
            ' The upper-cased getter values are sent. For a new user IdUser is 0, so any existing
            ' row with the same identity or short name counts as a match.
            If util Is Nothing Then Throw New ArgumentNullException("util")

            ' Interroge la base pour voir s'il y a un autre utilisateur qui possède la même identité Windows
            Dim result As Object = ProgsDataWorker.NewInstance.ExecuteScalar(CommandType.StoredProcedure, "progs.sp_getexists_AUTH_USERS",
                                                                            New SqlParameter("@WindowsIdentity", util.WindowsIdentity),
                                                                            New SqlParameter("@NomCourt", util.NomCourt))

            ' Transformer le résultat en valeur booléenne
            Return CType(result, Integer) > 0

        End Function

        ''' <summary>
        ''' Renvoie vrai si l'identifiant de l'utilisateur passé en paramètre est déjà présent en base de données
        ''' </summary>
        ''' <param name="idUser">Identifiant de l'utilisateur à comparer</param>
        ''' <returns>True si un utilisateur possède cet identifiant, ou False sinon</returns>
        Private Shared Function IdExists(ByVal idUser As Integer) As Boolean
            ' Interroge la base pour voir s'il y a un utilisateur qui possède cet identifiant
            Dim result As Object = ProgsDataWorker.NewInstance.ExecuteScalar(CommandType.StoredProcedure, "progs.sp_getexists_AUTH_USERS_From_ID",
                                                                            New SqlParameter("@IdUser", idUser))

            ' Transformer le résultat en valeur booléenne
            Return CType(result, Integer) > 0

        End Function

        ''' <summary>
        ''' The cache is loaded on first access and then shared by every caller until
        ''' ResetDictionary clears it.
        ''' </summary>
        Private Shared _DicRefUsers As RegisteredUserDictionaryWinUser
        Private Shared ReadOnly Property DictionaryWinUser As RegisteredUserDictionaryWinUser
            Get
                If _DicRefUsers Is Nothing Then
                    _DicRefUsers = RegisteredUserDictionaryWinUser.Load()
                End If

                Return _DicRefUsers
            End Get
        End Property

        Private Shared _DicRefUsersID As RegisteredUserDictionaryID
        Private Shared ReadOnly Property DictionaryID As RegisteredUserDictionaryID
            Get
                If _DicRefUsersID Is Nothing Then
                    _DicRefUsersID = RegisteredUserDictionaryID.Load()
                End If

                Return _DicRefUsersID
            End Get
        End Property


        ''' <summary>
        ''' Renvoie l'objet <see cref="RegisteredUser"/> dont la <paramref name="windowsIdentity" /> est passée en paramètre
        ''' </summary>
        ''' <param name="windowsIdentity">Identité Windows de l'utilisateur, c'est à dire la réponse à la requete SELECT USERNAME FROM USER_CONNECTION_INFO</param>
        ''' <returns>Objet de type <see cref="RegisteredUser"/> contenant les informations de l'utilisateur ; Nothing si non trouvé</returns>
        Public Shared Function GetUser(ByVal windowsIdentity As String) As RegisteredUser
            ' The argument is trimmed and upper-cased to match the dictionary keys.
            If Not String.IsNullOrEmpty(windowsIdentity) Then windowsIdentity = windowsIdentity.Trim.ToUpperInvariant

            ' An exact key match comes first. A Nothing argument makes TryGetValue throw.
            Dim util As RegisteredUser = Nothing
            If DictionaryWinUser.TryGetValue(windowsIdentity, util) Then
                Return util
            End If

            ' Otherwise a prefix match, for names stored cut short (Facture.UserCreation keeps 10
            ' characters). An empty argument matches no one.
            For Each util In DictionaryWinUser.Values
                If windowsIdentity.Length > 0 AndAlso util.WindowsIdentity.StartsWith(windowsIdentity) Then
                    Return util
                End If
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Renvoie l'objet <see cref="RegisteredUser"/> dont la <paramref name="idUser" /> est passée en paramètre
        ''' </summary>
        ''' <param name="idUser">Identifiant de l'utilisateur</param>
        ''' <returns>Objet de type <see cref="RegisteredUser"/> contenant les informations de l'utilisateur ; Nothing si non trouvé</returns>
        Public Shared Function GetUser(ByVal idUser As Integer) As RegisteredUser
            If Not DictionaryID.ContainsKey(idUser) Then
                Return Nothing
            Else
                Return DictionaryID(idUser)
            End If
        End Function

        ''' <summary>
        ''' Verifie si un <see cref="RegisteredUser"/> dont la <paramref name="windowsIdentity" /> est passée en paramètre est référencé dans l'application.
        ''' </summary>
        ''' <param name="windowsIdentity">identité Windows de l'utilisateur, c'est à dire la réponse à la requete SELECT USERNAME FROM USER_CONNECTION_INFO</param>
        ''' <returns>True si l'utilisateur est habilité, False sinon.</returns>
        Public Shared Function UserExists(ByVal windowsIdentity As String) As Boolean
            If Not String.IsNullOrEmpty(windowsIdentity) Then windowsIdentity = windowsIdentity.Trim.ToUpperInvariant

            ' Unlike GetUser, this requires an exact key match. A Nothing argument makes
            ' ContainsKey throw.
            Return DictionaryWinUser.ContainsKey(windowsIdentity)

        End Function

        ''' <summary>
        ''' Renvoie vrai si l'utilisateur dont <paramref name="IdUser" /> passé en paramètre est référencé dans l'application
        ''' </summary>
        ''' <param name="idUser">Identifiant de l'utilisateur</param>
        ''' <returns>True si l'utilisateur est réfèrencé, False sinon.</returns>
        Public Shared Function UserExists(ByVal idUser As Integer) As Boolean
            ' This queries the database rather than the cached DictionaryID, so users added since
            ' the cache was loaded are found.
            Return IdExists(idUser)
        End Function

        ''' <summary>
        ''' Réinitialise le dictionnaire des utilisateurs indexé par leur WindowsIdentity
        ''' </summary>
        Private Shared Sub ResetDictionary()
            ' Only the cache keyed by identity is cleared here; DictionaryID keeps its entries.
            _DicRefUsers = Nothing

        End Sub

#Region " Sources de données en IEnumerable "

        ''' <summary>
        ''' Renvoie une instance d'un dictionnaire d'utilisateurs indexé par leur WindowsIdentity
        ''' </summary>
        <SerializableAttribute()>
        Private NotInheritable Class RegisteredUserDictionaryWinUser
            Inherits Dictionary(Of String, RegisteredUser)

            Private Sub New()
                ' Empêche l'appel à ce constructeur
            End Sub

            ''' <summary>
            ''' Ce constructeur crée un dictionnaire des utilisateurs à partir d'une collection
            ''' </summary>
            ''' <param name="queryResult">Liste de résultat d'une requete sur les utilisateurs</param>
            Public Sub New(ByVal queryResult As IEnumerable(Of RegisteredUser))
                For Each util As RegisteredUser In queryResult
                    ' Keys are trimmed and upper-cased, the same way GetUser and UserExists
                    ' normalise their argument. A duplicate identity makes Add throw.
                    Add(util.WindowsIdentity.Trim.ToUpperInvariant(), util)
                Next
            End Sub

            ''' <summary>
            ''' Constructeur de désérialisation
            ''' </summary>
            ''' <param name="info"><see cref="System.Runtime.Serialization.SerializationInfo" /> portant les informations d'initialisation de l'objet</param>
            ''' <param name="context">Données du contexte</param>
            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)

            End Sub

            ''' <summary>
            ''' Définit les informations de sérialisation de cet objet pour les méthodes de sérialisation natives du langage
            ''' </summary>
            ''' <param name="info">Données pour la sérialisation</param>
            ''' <param name="context">Contexte pour la sérialisation</param>
            <System.Security.SecurityCritical()>
            Public Overloads Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As _
                StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

            Public Shared Function Load() As RegisteredUserDictionaryWinUser
                ' Every user is read from the database to build the cache.
                Return New RegisteredUserDictionaryWinUser(RegisteredUserCollection.Load())
            End Function
        End Class

        ''' <summary>
        ''' Renvoie une instance d'un dictionnaire d'utilisateurs indexé par leur ID
        ''' </summary>
        <SerializableAttribute()>
        Private NotInheritable Class RegisteredUserDictionaryID
            Inherits Dictionary(Of Integer, RegisteredUser)

            Private Sub New()
                ' Empêche l'appel à ce constructeur
            End Sub

            ''' <summary>
            ''' Ce constructeur crée un dictionnaire des utilisateurs à partir d'une collection
            ''' </summary>
            ''' <param name="queryResult">Liste de résultat d'une requete sur les utilisateurs</param>
            Public Sub New(ByVal queryResult As IEnumerable(Of RegisteredUser))
                For Each util As RegisteredUser In queryResult
                    ' A duplicate IdUser makes Add throw.
                    Add(util.IdUser, util)
                Next
            End Sub

            ''' <summary>
            ''' Constructeur de désérialisation
            ''' </summary>
            ''' <param name="info"><see cref="System.Runtime.Serialization.SerializationInfo" /> portant les informations d'initialisation de l'objet</param>
            ''' <param name="context">Données du contexte</param>
            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)

            End Sub

            ''' <summary>
            ''' Définit les informations de sérialisation de cet objet pour les méthodes de sérialisation natives du langage
            ''' </summary>
            ''' <param name="info">Données pour la sérialisation</param>
            ''' <param name="context">Contexte pour la sérialisation</param>
            <System.Security.SecurityCritical()>
            Public Overloads Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As _
                StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

            Public Shared Function Load() As RegisteredUserDictionaryID
                Return New RegisteredUserDictionaryID(RegisteredUserCollection.Load())
            End Function
        End Class

#End Region

#End Region

    End Class

End Namespace
