Imports GallaTor.UI.Core
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Security
Imports GallaTor.FastSerializer
Imports Lordaren.Progs.Data
Imports Microsoft.Data.SqlClient

Namespace Lordaren.Progs.Objets.Security

    ''' <summary>
    '''   Définition d'un type de droit utilisateur.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class TypeDroit : Inherits ProgsUpdatableDataEntity

#Region " Champs "

        ''' <summary>
        ''' (Champ) Identifiant unique du type de droit utilisateur.
        ''' </summary>
        Private _IdTypeDroit As String

        ''' <summary>
        ''' (Champ) Code de l'application pour lequel  
        ''' le type de droit utilisateur est défini.
        ''' </summary>
        Private _CdApplication As Integer

        ''' <summary>
        ''' (Champ) Application pour lequel 
        ''' le type de droit utilisateur est défini.
        ''' </summary>
        Private _Application As LordarenApplication

        ''' <summary>
        ''' (Champ) Libellé du type de droit utilisateur.
        ''' </summary>
        Private _Libelle As String

        ''' <summary>
        ''' (Champ) Etat du chargement de la collection 
        ''' des profils utilisateurs.
        ''' </summary>
        Private _Loaded_Profils As Boolean = False

        ''' <summary>
        ''' (Champ) Collection des affectations de ce droit 
        ''' sur les profils utilisateurs.
        ''' </summary>
        Private _Profils As AffectationDroitCollection

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' (constructeur) Crée une nouvelle instance de la classe <see cref="TypeDroit" />.
        ''' </summary>
        ''' <remarks>
        ''' Utilisé pour créer une nouvelle instance dont les propriétés sont directement
        ''' initialisées par les propriétés exposées.
        ''' </remarks>
        Public Sub New()
            ' A new instance starts with no id and application code 0. Validation refuses to save
            ' it until id, application and label are set.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' (constructeur) Crée une nouvelle instance de la classe <see cref="TypeDroit" />.
        ''' </summary>
        ''' <param name="dRow">Objet <see cref="DataRow" /> contenant les données à charger</param>
        ''' <param name="rowPosition">Position de la ligne dans le <see cref="DataTable" />
        ''' d'origine</param>
        ''' <remarks>
        ''' Utilisé pour créer une nouvelle instance dont les propriétés sont initialisées
        ''' à l'aide des valeurs contenues dans la source de données passées en paramètres.
        ''' </remarks>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Private, so no outside code can build a TypeDroit directly from a row.
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' (constructeur) Crée une nouvelle instance de la classe <see cref="TypeDroit" />.
        ''' </summary>
        ''' <param name="info"><see cref="System.Runtime.Serialization.SerializationInfo"/></param>
        ''' <param name="context"><see cref="System.Runtime.Serialization.StreamingContext"/></param>
        ''' <remarks>
        ''' Utilisé pour la désérialisation.
        ''' </remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Runtime serialization needs this signature. The fast serialization fields are
            ' handled separately in InternalSerializeOwnedData.
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Accumule les données supplémentaires spécifiques pour la sérialisation.
        ''' </summary>
        ''' <param name="info">Données de sérialisation/désérialisation d'un objet</param>
        ''' <param name="context">Contexte de sérialisation/désérialisation</param>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' No extra state is written here. The class's own fields travel through the fast
            ' serialization methods below.
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Sérialisation Rapide "

        ''' <summary>
        ''' Accumule les champs de sérialisation dans la classe dérivée
        ''' </summary>
        ''' <param name="writer"><see cref="SerializationWriter"/></param>
        ''' <param name="context">Objet supplémentaire spécifiant une information complémentaire
        ''' issue d'un serviceur tiers.</param>
        ''' <remarks>
        ''' Redéfinir cette méthode pour tout champ supplémentaire non hérité de la classe de base.
        ''' </remarks>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            ' Vérifier si valide
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' Appeler la méthode de base
            MyBase.InternalSerializeOwnedData(writer, context)

            ' Accumuler les données spécifiques à cette classe dérivée
            writer.WriteOptimized(Me._IdTypeDroit)
            ' From here on, the order must match the reads in InternalDeserializeOwnedData
            ' exactly. Inserting, removing or reordering a write on one side shifts every later
            ' read.
            writer.WriteOptimized(Me._CdApplication)
            ' Both the code and the application object are stored, so a restored instance needs no
            ' GetApplication lookup.
            writer.WriteObject(Me._Application)
            writer.WriteOptimized(Me._Libelle)
            ' The load flag travels with the collection. A copy made after loading keeps its
            ' profiles without querying again, and a copy made before loading still loads on first
            ' access.
            writer.Write(Me._Loaded_Profils)
            writer.WriteObject(Me._Profils)
        End Sub

        ''' <summary>
        ''' Désérialise les données spécifiques à la classe dérivée
        ''' </summary>
        ''' <param name="reader"><see cref="SerializationReader"/></param>
        ''' <param name="context">Objet supplémentaire spécifiant une information complémentaire
        ''' issue d'un serviceur tiers.</param>
        ''' <remarks>
        ''' Redéfinir cette méthode pour tout champ supplémentaire non hérité de la classe de base.
        ''' </remarks>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            ' Vérifier si valide
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            ' Appeler la méthode de base
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Récupérer les données spécifiques à cette classe dérivée
                Me._IdTypeDroit = .ReadOptimizedString()
                ' Must pair with WriteOptimized of an Integer, in the same position as on the
                ' writing side.
                Me._CdApplication = .ReadOptimizedInt32()
                ' The application is taken from the stream as written, not looked up again by its
                ' code.
                Me._Application = CType(.ReadObject(), LordarenApplication)
                Me._Libelle = .ReadOptimizedString()
                Me._Loaded_Profils = .ReadBoolean()
                ' May come back Nothing when the profiles were never loaded before serialization.
                Me._Profils = CType(.ReadObject(), AffectationDroitCollection)

                ' S'abonner aux évènements d'arbre de collection
                If Not Me._Profils Is Nothing Then
                    ' Reattached after reading, so that changes to a restored Profils collection
                    ' still reach this entity through HandleSubCollectionsListChanged.
                    AddHandler Me._Profils.ListChanged, AddressOf Me.HandleSubCollectionsListChanged
                End If
            End With
        End Sub

#End Region

#Region " Interface "

        ''' <summary>
        ''' Retourne une chaîne de caractère représentant l'objet <see cref="TypeDroit" />.
        ''' </summary>
        ''' <returns>Chaîne de caractère représentant l'objet.</returns>
        Public Overrides Function ToString() As String
            ' With id "ADM" and label "Gestion" this gives "ADM - Gestion". With neither set it
            ' gives " - ".
            Return _IdTypeDroit & " - " & _Libelle
        End Function

        ''' <summary>
        ''' Lecture seule de l'identifiant unique de cette entité métier.
        ''' </summary>
        ''' <returns>La valeur retournée par la propriété <see cref="UniqueId" />.</returns>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The identity includes the application code, so the same id in two applications
                ' gives two different identities.
                Return Me.UniqueId
            End Get
        End Property

        ''' <summary>
        ''' Lecture seule du string de définition du type d'entité métier.
        ''' </summary>
        ''' <returns>La valeur <i>"Type de droit"</i></returns>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                ' Constant text; it does not depend on the instance.
                Return "Type de droit"
            End Get
        End Property

        ''' <summary>
        ''' Redéfinit la validation au contrôle <br/>
        ''' 1) de l'identifiant<br/>
        ''' 2) de l'application<br/>
        ''' 3) du libellé<br/>
        ''' 4) de l'existence d'un type de droit de même identifiant dans la même application
        ''' pour la création d'un nouveau type de droit.
        ''' </summary>
        ''' <param name="e">Données de traitement de l'évènement</param>
        ''' <remarks>
        ''' Si la validation échoue, la valeur <strong>Validated</strong>
        ''' contenue dans <strong>e</strong> est positionnée à <strong>False</strong> 
        ''' et le traitement d'enregistrement est annulé.
        ''' </remarks>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            ' Vérifier si valide
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' Appeler la méthode de base
            Call MyBase.OnValidating(e)

            ' Vérifier que l'identifiant unique est renseigné
            ' et qu'il n'existe pas déjà.
            If String.IsNullOrEmpty(Me._IdTypeDroit) Then
                ' Emettre le message et annuler l'enregistrement
                Call UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, _
                                                "L'identifiant est obligatoire !")
                ' Demander à annuler le traitement d'enregistrement
                e.Validated = False
                ' Each check shows one warning and stops, so the user sees only the first missing
                ' item. The base validation has already run, and its result may already be False.
                Exit Sub

            ElseIf Me._Application Is Nothing Then
                ' Emettre le message et annuler l'enregistrement
                Call UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, _
                                                "Le code de l'application est obligatoire !")
                ' Demander à annuler le traitement d'enregistrement
                e.Validated = False
                ' The application must be checked before the uniqueness test below. That test
                ' passes Me.Application to IdExists, which throws ArgumentNullException on
                ' Nothing.
                Exit Sub

            ElseIf String.IsNullOrEmpty(Me._Libelle) Then
                ' Emettre le message et annuler l'enregistrement
                Call UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, _
                                                "Le libellé est obligatoire !")
                ' Demander à annuler le traitement d'enregistrement
                e.Validated = False
                ' An empty label, or a NULL label read from the database as an empty string, stops
                ' the save here.
                Exit Sub

            ElseIf Me.DataState = DataState.Added AndAlso IdExists(Me.Application, Me) Then
                ' Emettre le message et annuler l'enregistrement
                Call UserMessage.MessageWarning(Me.WarnTitleUidExists, _
                                                "Le code '" & Me._IdTypeDroit & _
                                                "' n'est pas valide car il est " & _
                                                "déjà utilisé dans une autre type de droit de cette application !")
                ' Demander à annuler le traitement d'enregistrement
                e.Validated = False
                ' Only Added entities query the database for duplicates. The id cannot change
                ' after Added (see the IdTypeDroit setter), so it was already checked when the
                ' entity was created.
                Exit Sub

            End If
        End Sub

        ''' <summary>
        ''' Enregistre l'état de l'entité dans la source de données en fonction de la valeur de
        ''' l'état <strong>DataState</strong> :<br/>
        ''' - <strong>Added</strong> : 
        ''' crée un nouvel enregistrement dans la source de données,<br/>
        ''' - <strong>Modified</strong> : 
        ''' met à jour un enregistrement existant,<br/>
        ''' - <strong>Deleted</strong> : 
        ''' supprime l'enregistrement existant de la source de données.<br/>
        ''' </summary>
        ''' <param name="mode">Mode de mise à jour de l'enregistrement :
        ''' <list type="table">
        ''' <listheader>
        ''' <term>Valeur</term>
        ''' <description>Description</description>
        ''' </listheader>
        ''' <item>
        ''' <term><strong>A</strong></term>
        ''' <description>un nouveau type de droit</description>
        ''' </item>
        ''' <item>
        ''' <term><strong>M</strong></term>
        ''' <description>une mise à jour d'un type de droit</description>
        ''' </item>
        ''' <item>
        ''' <term><strong>S</strong></term>
        ''' <description>une suppression d'un type de droit</description>
        ''' </item>
        ''' </list>
        ''' </param>
        ''' <returns><strong>True</strong> si l'enregistrement s'est correctement déroulé, 
        ''' <strong>False</strong> sinon</returns>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' Déclarer les paramètres de la requête
            Dim PrmMode As New SqlParameter("@MODE", SqlDbType.Char, 1)
            ' The declared sizes bound what is sent: SqlClient cuts a longer id or label to 50 or
            ' 100 characters. Keep these sizes in step with the procedure's parameters.
            Dim PrmIdTypeDroit As New SqlParameter("@IdTypeDroit", SqlDbType.VarChar, 50)
            Dim PrmCdApplication As New SqlParameter("@CdApplication", SqlDbType.Int)
            Dim PrmLibelle As New SqlParameter("@Libelle", SqlDbType.VarChar, 100)

            ' Valorisation des paramètres
            PrmMode.Value = Me.FillParameter(mode)
            ' mode is the single letter A, M or S described above, which fits the Char(1)
            ' parameter.
            PrmIdTypeDroit.Value = Me.FillParameter(Me.IdTypeDroit)
            ' CodeApplication is kept in step with Application by both setters. It would be 0 for
            ' a missing application, but validation stops that case first.
            PrmCdApplication.Value = Me.FillParameter(Me.CodeApplication)
            PrmLibelle.Value = Me.FillParameter(Me.Libelle)

            ' Exécuter la mise à jour
            Dim Result As QueryResult = Me.ExecuteNonQuery(CommandType.StoredProcedure, _
                                                           "progs.Action_AUTH_TYPEDROITS", _
                                                           PrmMode, PrmIdTypeDroit, PrmCdApplication, PrmLibelle)

            ' Traiter les résultats de l'enregistrement
            Dim ProcessOK As Boolean = Me.ProcessEntityWithUpdateResults(Result)

            ' Remettre en cache les données de table si ok
            If ProcessOK Then
                ' Purger la collection en cache
                Call ResetDictionary()
            End If
            ' The shared cache is cleared only after a successful save. The next GetTypeDroit or
            ' TypeDroitExists then reloads it with this change, while a failed save leaves it
            ' untouched.
            Return ProcessOK
        End Function

        ''' <summary>
        ''' Charge l'entité à partir d'une ligne de la source de données 
        ''' <see cref="Lordaren.Progs.Data.ProgsDataWorker" />.
        ''' </summary>
        ''' <param name="dRow"><see cref="DataRow" /> contenant les données</param>
        ''' <param name="rowPosition">Position de la ligne dans le <see cref="DataTable" /> d'origine</param>
        ''' <remarks>Utilisé pour remplir l'entité à partir d'une source de données.</remarks>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Vérifier si valide
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' Charger les données spécifiques à la classe
            Me._IdTypeDroit = dRow.Item("IdTypeDroit").ToString()
            ' DirectCast needs the column to hold a boxed Int32. A DBNull or any other numeric
            ' type throws InvalidCastException.
            Me._CdApplication = DirectCast(dRow.Item("CdApplication"), Integer)
            ' The application is resolved from the code just read, so both fields agree after a
            ' load.
            Me._Application = LordarenApplication.GetApplication(Me._CdApplication)
            ' DBNull.ToString gives an empty string, so a NULL label loads as "" instead of
            ' failing.
            Me._Libelle = dRow.Item("Libelle").ToString()
            ' Reset so the next Profils access reloads the assignments for the freshly read row
            ' instead of keeping earlier ones.
            Me._Loaded_Profils = False
        End Sub

        ''' <summary>
        ''' (Propriété) Rechargement de la ligne de données dans le cache de manière
        ''' forcée (sans accès au cache). </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Lire directement la source de données
                Return ReadData(Me._IdTypeDroit, Me._CdApplication)
            End Get
        End Property

        ''' <summary>
        ''' Appel la suppression de cette instance dans la source de 
        ''' données si aucune autre donnée ne fait référence à cette
        ''' valeur de type de droit utilisateur.
        ''' </summary>
        ''' <returns><strong>False</strong> si la suppression n'est
        ''' pas autorisée ou si la suppression a échoué, 
        ''' <strong>True</strong> si la suppression de l'entité a été
        ''' correctement enregistrée.</returns>
        Public Overrides Function Delete() As Boolean
            ' Vérifier si la suppression autorisée
            If Me.EstUtilise Then
                ' Emettre le message
                Call UserMessage.MessageCritical(Me.WarnTitleSuppressionImpossible, _
                                                 "Le type de droit '" & Me._IdTypeDroit & _
                                                 "' ne peut être supprimé car il est affecté à des profils !")
                ' La suppression n'est pas autorisée
                Return False
            End If

            ' Appeler le traitement de suppression  classique
            Return MyBase.Delete()
        End Function

        ''' <summary>
        ''' Appel la suppression de cette instance dans la source de 
        ''' données de cette instance ainsi que tous ses objets dépendant
        ''' dans la source de données (descendants <strong>Profils</strong>).
        ''' </summary>
        ''' <returns><strong>False</strong> si la suppression a échoué, 
        ''' <strong>True</strong> si la suppression de l'entité a été
        ''' correctement enregistrée.</returns>
        Friend Function DeleteWithProfils() As Boolean
            ' La collection des profils sera d'abord supprimée,
            ' ensuite seulement le parent sera supprimé.

            ' Supprimer tous les objets descendants
            For Each AffectDroit As AffectationDroit In Me.Profils
                ' The first failed child deletion returns False and the parent is never deleted.
                ' Assignments deleted before the failure are not restored by this method.
                If Not AffectDroit.Delete() Then Return False
            Next

            ' Appeler le traitement de suppression  classique
            Return MyBase.Delete()
        End Function

        ''' <summary>
        ''' Appelé lorsqu'une action nécessite une mise à jour des dépendances, 
        ''' notamment la mise à jour des propriétés clés d'entités dépendantes, 
        ''' après l'ajout de cet objet dans la source de données.
        ''' </summary>
        ''' <returns><strong>True</strong> si la mise à jour a réussie et que l'opération de sauvegarde
        ''' peut se poursuivre, <strong>False</strong> si une erreur est survenue ou que la mise à jour a
        ''' été abandonnée.</returns>
        ''' <remarks><para>
        ''' Cette méthode ne modifie pas l'état de l'objet en cours (<strong>Me</strong>).
        ''' Elle ne fait qu'enregistrer les objets descendants, l'instance en cours 
        ''' a été elle-même enregistrée juste avant d'appeler cette méthode.
        ''' </para><para>
        ''' Ne pas directement appeler cette méthode dans le code du programme.
        ''' </para></remarks>
        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
            ' Mettre à jour la collection des profils
            For Each AffectDroit As AffectationDroit In Me.Profils
                ' Vérifier si à ajouter (objet non supprimé)
                If AffectDroit.DataState <> DataState.Deleted Then
                    ' Ecrire la valeur mise à jour dans l'affectation
                    AffectDroit.MajCodeTypeDroit(Me.IdTypeDroit)
                    ' Sauvegarder l'enregistrement dans la source de données
                    If Not AffectDroit.SaveToDatabase() Then
                        ' Annuler la mise à jour
                        Return False
                    End If
                End If
            Next

            ' Appeler la méthode parent
            Return MyBase.DependanceUpdateAfterAdding()
        End Function

        ''' <summary>
        ''' Appelé lorsqu'une action nécessite une mise à jour des dépendances, 
        ''' notamment la mise à jour des propriétés clés d'entités dépendantes,
        ''' avant le traitement de modification de données dans la source de données.
        ''' </summary>
        ''' <returns><strong>True</strong> si la mise à jour a réussie et que l'opération de sauvegarde
        ''' peut se poursuivre, <strong>False</strong> si une erreur est survenue ou que la mise à jour a
        ''' été abandonnée.</returns>
        ''' <remarks>
        ''' Ne pas directement appeler cette méthode dans le code du programme.
        ''' </remarks>
        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
            ' Vérifier si les objets descendants dans le cache sont à mettre à jour
            If Me._Loaded_Profils AndAlso _
                        Not Me.Profils Is Nothing AndAlso Me.Profils.IsDirty AndAlso _
                        Not Me.Profils.SaveToDatabase() Then Return False

            ' Appeler la méthode parent
            Return MyBase.DependanceUpdateBeforeModifying()
        End Function

        ''' <summary>
        ''' Appelée par les infrastructures lorsqu'une action nécessite une 
        ''' mise à jour des dépendances avant la suppresion dans la source de données de 
        ''' cette entité.
        ''' </summary>
        ''' <returns><strong>True</strong> si la mise à jour a réussie et que l'opération de sauvegarde
        ''' peut se poursuivre, <strong>False</strong> si une erreur est survenue ou que la mise à jour a
        ''' été abandonnée.</returns>
        ''' <remarks>
        ''' Ne pas directement appeler cette méthode dans le code du programme.
        ''' </remarks>
        Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
            ' Vérifier si les objets descendants dans le cache sont à mettre à jour
            If Not Me.Profils Is Nothing AndAlso Me.Profils.IsDirty AndAlso _
                        Not Me.Profils.SaveToDatabase() Then Return False

            ' Appeler la méthode parent
            Return MyBase.DependanceUpdateBeforeDeleting()
        End Function

#End Region

#Region " Accesseurs "

        ''' <summary>
        ''' Propriété d'accès à l'identifiant unique du type de droit utilisateur.
        ''' </summary>
        Public Property IdTypeDroit() As String
            Get
                ' The id alone is not unique across applications; UniqueId combines it with the
                ' application code.
                Return Me._IdTypeDroit
            End Get
            Set(ByVal value As String)
                ' Vérifier si modification est possible
                If Me.DataState <> DataState.Added Then
                    ' Emettre le message !
                    Call UserMessage.MessageCritical("Identifant unique non modifiable", _
                                                     "L'identifiant unique <IdTypeDroit> n'est " & _
                                                     "modifiable qu'en statut <Added>.")
                    ' The change is refused with a message rather than an exception, and the value
                    ' stays as it was. The setter gives the caller no other sign that it was
                    ' ignored.
                    Exit Property
                End If

                ' Modifier la valeur si nécessaire
                If Not Object.Equals(Me._IdTypeDroit, value) Then
                    ' Déclencher les évènements de changement
                    Call Me.OnPropertyChanging("IdTypeDroit")
                    ' Modifier la valeur
                    Me._IdTypeDroit = value
                    ' Déclencher les évènements de changement
                    Call Me.OnPropertyChanged("IdTypeDroit")
                End If

            End Set
        End Property

        ''' <summary>
        ''' (Propriété) Identifiant unique de l'entité.
        ''' </summary>
        ''' <value>
        ''' Lecture seule.
        ''' </value>
        ''' <returns>Une chaine de caractère unique pour cette entité métier,
        ''' construite à partir du code d'application
        ''' et de la valeur de <see cref="IdTypeDroit" />.</returns>
        Public ReadOnly Property UniqueId() As String
            Get
                ' This key must be built exactly as in GetTypeDroit, TypeDroitExists and the
                ' dictionary constructor: code first, then id.
                Return BaseUser.BuildUniqueId(Me._CdApplication, Me._IdTypeDroit)
            End Get
        End Property

        ''' <summary>
        ''' (Propriété) Application à laquelle appartient le type de droit utilisateur.
        ''' </summary>
        Public Property Application() As LordarenApplication
            Get
                Return Me._Application
            End Get
            Set(ByVal value As LordarenApplication)
                ' Modifier la valeur si nécessaire
                If Not Object.Equals(Me._Application, value) Then
                    ' Déclencher les évènements de changement
                    Call Me.OnPropertyChanging("Application", "CodeApplication", "NomApplication")
                    ' Modifier la valeur
                    Me._Application = value
                    ' A Nothing application gives code 0, so the two fields never disagree. Events
                    ' are raised for all three names because each derives from the same value.
                    Me._CdApplication = If(value Is Nothing, 0, value.IdApplication)
                    ' Déclencher les évènements de changement
                    Call Me.OnPropertyChanged("Application", "CodeApplication", "NomApplication")
                End If
            End Set
        End Property

        ''' <summary>
        ''' (Propriété) Code de l'application pour laquellle le type de droit utilisateur 
        ''' est déclaré.
        ''' </summary>
        Public Property CodeApplication() As Integer
            Get
                Return Me._CdApplication
            End Get
            Set(ByVal value As Integer)
                ' Modifier la valeur si nécessaire
                If Not Object.Equals(Me._CdApplication, value) Then
                    ' Déclencher les évènements de changement
                    Call Me.OnPropertyChanging("Application", "CodeApplication", "NomApplication")
                    ' Modifier la valeur
                    Me._Application = LordarenApplication.GetApplication(value)
                    ' The application is resolved from the new code before the code is stored.
                    ' Setting the same code again does no lookup and raises no events.
                    Me._CdApplication = value
                    ' Déclencher les évènements de changement
                    Call Me.OnPropertyChanged("Application", "CodeApplication", "NomApplication")
                End If
            End Set
        End Property

        ''' <summary>
        ''' (Propriété) Nom de l'application pour laquellle le type de droit utilisateur 
        ''' est déclaré.
        ''' </summary>
        Public ReadOnly Property NomApplication() As String
            Get
                ' Returns an empty string, never Nothing, when no application is set.
                Return If(Me._Application Is Nothing, String.Empty, Me._Application.Nom)
            End Get
        End Property

        ''' <summary>
        ''' Propriété d'accès au libellé déterminant le 
        ''' type de droit utilisateur.
        ''' </summary>
        Public Property Libelle() As String
            Get
                Return Me._Libelle
            End Get
            Set(ByVal value As String)
                ' Modifier la valeur si nécessaire
                If Not Object.Equals(Me._Libelle, value) Then
                    ' Déclencher les évènements de changement
                    Call Me.OnPropertyChanging("Libelle")
                    ' Modifier la valeur
                    Me._Libelle = value
                    ' Déclencher les évènements de changement
                    Call Me.OnPropertyChanged("Libelle")
                End If

            End Set
        End Property

        ''' <summary>
        ''' (Propriété) Indique si le type de droit est utilisé par 
        ''' d'autres enregistrements.
        ''' </summary>
        ''' <value>
        ''' Lecture seule.
        ''' </value>
        ''' <returns><strong>True</strong> si une ou plusieurs autres données l'utilisent,
        ''' <strong>False</strong> sinon.</returns>
        Public ReadOnly Property EstUtilise() As Boolean
            Get
                ' Each read runs a database query. If Application is Nothing, IsUsed throws
                ' ArgumentNullException, and Delete reads this property first.
                Return IsUsed(Me.Application, Me)
            End Get
        End Property

        ''' <summary>
        ''' Retourne la collection des affectations de ce 
        ''' type de droit sur les profils utilisateurs.
        ''' </summary>
        Public ReadOnly Property Profils() As AffectationDroitCollection
            Get
                ' Etre certain que la collection est chargée
                Call Me.LoadRelatedProfils()

                ' Never Nothing after the call above, because an empty collection replaces a
                ' failed load. The first access queries the database.
                Return Me._Profils
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre d'éléments dans la liste des affectations.
        ''' </summary>
        Public ReadOnly Property NombreProfils() As Integer
            Get
                ' Reading the count loads the assignments on first access, just as Profils does.
                Return Me.Profils.Count
            End Get
        End Property

#End Region

#Region " Chargements des collections liées "

        ''' <summary>
        ''' Charge la propriété <see cref="Profils" />.
        ''' </summary>
        Private Sub LoadRelatedProfils()
            ' Loads at most once until the flag is cleared by FillEntityFromDataRow. A
            ' deserialized instance keeps the flag it was saved with.
            If Not Me._Loaded_Profils Then
                ' Déclencher les évènements de changement
                Call Me.OnPropertyChanging("Profils", "NombreProfils")

                ' Changements des handlers de traitement des collections
                ' si objet déjà existant (sorte de LazyLoad)
                If Not Me._Profils Is Nothing Then
                    ' The old collection is unhooked before it is replaced, so it no longer
                    ' notifies this entity and holds no reference to it.
                    RemoveHandler Me._Profils.ListChanged, AddressOf Me.HandleSubCollectionsListChanged
                End If
                ' Charger les affectations
                Me._Profils = AffectationDroitCollection.Load(Me)
                ' An empty collection replaces a load that gave Nothing, so NombreProfils and the
                ' loops over Profils never meet Nothing.
                If Me._Profils Is Nothing Then Me._Profils = AffectationDroitCollection.NewInstance()
                ' The handler is attached to whichever collection ends up in _Profils, whether
                ' loaded or empty.
                AddHandler Me._Profils.ListChanged, AddressOf Me.HandleSubCollectionsListChanged

                ' Indiquer que l'objet est chargé
                Me._Loaded_Profils = True

                ' Déclencher les évènements de changement
                ' Garder le DataState (propriétés issues d'une collection liée)
                Call Me.OnPropertyChangedWithKeepDatastate("Profils", "NombreProfils")
            End If
        End Sub

        ''' <summary>
        ''' Propage les changements de la collection liée des profils.
        ''' </summary>
        ''' <param name="sender">Collection émettrice</param>
        ''' <param name="e">Données du changement de liste</param>
        Private Sub HandleSubCollectionsListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
            ' Vérifier si le traitement est lancé à partir d'un véritable
            ' enregistrement ou à partir d'un traitement de synchronisation
            Dim IsSync As Boolean = UpdatableDataEntity.GetElementIsProcessingMajSync(e)

            ' Only events from the current collection are forwarded. Late events from a replaced
            ' collection are ignored.
            If (sender Is Me._Profils) Then
                If (IsSync) Then
                    ' Sync-driven changes keep the DataState, so refreshing the assignments does
                    ' not mark this type as modified. Any other change goes through
                    ' OnPropertyChanged and does.
                    Call Me.OnPropertyChangedWithKeepDatastate("Profils")
                Else
                    Call Me.OnPropertyChanged("Profils")
                End If
            End If
        End Sub

#End Region

#Region " Outils "

        ''' <summary>
        ''' Lecture d'ligne de données (row) à partir de la source de données.
        ''' </summary>
        ''' <param name="idTypeDroit">Identifiant unique du type de droit utilisateur</param>
        ''' <param name="cdApplication">Code de l'application pour lequel le type de droit utilisateur 
        ''' est construit</param>
        ''' <returns>Un objet <see cref="System.Data.DataRow" /> ou <see cref="System.Data.DataRow">Nothing</see>.</returns>
        Private Shared Function ReadData(ByVal idTypeDroit As String, ByVal cdApplication As Integer) As System.Data.DataRow
            ' Reads straight from the database and bypasses the shared dictionary. The result is
            ' Nothing when no row matches the pair.
            Return ProgsDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, _
                                                           "progs.sp_get_AUTH_TYPEDROITS", _
                                                           New SqlParameter("@IdTypeDroit", idTypeDroit), _
                                                           New SqlParameter("@CdApplication", cdApplication) _
                                                           )
        End Function

        ''' <summary>
        ''' Indique si le type de droit utilisateur est utilisé par 
        ''' d'autres enregistrements.
        ''' </summary>
        ''' <param name="app">Application dont fait partie le type droit utilisateur à rechercher</param>
        ''' <param name="tyDroit">Type de droit utilisateur à rechercher</param>
        ''' <returns><strong>True</strong> si le type de droit est utilisé, 
        ''' <strong>False</strong> sinon</returns>
        Public Shared Function IsUsed(ByVal app As LordarenApplication, ByVal tyDroit As TypeDroit) As Boolean
            ' Vérifier si valide
            If app Is Nothing Then Throw New ArgumentNullException("app")
            ' Both arguments are checked before a worker is created. Either one being Nothing
            ' throws ArgumentNullException.
            If tyDroit Is Nothing Then Throw New ArgumentNullException("tyDroit")

            ' This procedure takes the id under @CdTypeDroit, unlike the other procedures here. A
            ' Nothing result converts to 0 under CInt and reads as not used.
            Return CInt(ProgsDataWorker.NewInstance().ExecuteScalar(CommandType.StoredProcedure, _
                                                        "progs.sp_getused_AUTH_TYPEDROITS", _
                                                        New SqlParameter("@CdTypeDroit", tyDroit.IdTypeDroit), _
                                                        New SqlParameter("@CdApplication", app.IdApplication) _
                                                        )) > 0
        End Function

        ''' <summary>
        ''' Examine si un type de droit utilisateur existe avec les identifiants spécifiés.
        ''' </summary>
        ''' <param name="app">Application dont fait partie le type droit utilisateur à rechercher</param>
        ''' <param name="tyDroit">Type de droit utilisateur à rechercher</param>
        ''' <returns><strong>True</strong> si l'enregistrement existe, 
        ''' <strong>False</strong> sinon</returns>
        Private Shared Function IdExists(ByVal app As LordarenApplication, ByVal tyDroit As TypeDroit) As Boolean
            ' Vérifier si valide
            If app Is Nothing Then Throw New ArgumentNullException("app")
            ' Same argument checks as IsUsed. The type being validated is passed as tyDroit
            ' together with its own application.
            If tyDroit Is Nothing Then Throw New ArgumentNullException("tyDroit")

            ' During validation of an Added type its row is not yet stored, so any count above 0
            ' means another type already holds this id in the application.
            Return CInt(ProgsDataWorker.NewInstance().ExecuteScalar(CommandType.StoredProcedure, _
                                                        "progs.sp_getexists_AUTH_TYPEDROITS", _
                                                        New SqlParameter("@IdTypeDroit", tyDroit.IdTypeDroit), _
                                                        New SqlParameter("@CdApplication", app.IdApplication) _
                                                        )) > 0
        End Function

        ''' <summary>
        ''' Retourne un type de droit utilisateur à partir du dictionnaire 
        ''' mis en cache en fonction de l'identifiant fourni.
        ''' </summary>
        ''' <param name="idTypeDroit">Identifiant unique de type de droit</param>
        ''' <param name="cdApplication">Code de l'application pour lequel le type de droit utilisateur 
        ''' est construit</param>
        ''' <returns>Une instance de type de droit utilisateur existant ou null.</returns>
        Public Shared Function GetTypeDroit(ByVal idTypeDroit As String, ByVal cdApplication As Integer) As TypeDroit
            ' The first lookup loads every type of every application into the shared cache. Types
            ' added outside this process are seen only after ResetDictionary.
            If Not Dictionary.ContainsKey(BaseUser.BuildUniqueId(cdApplication, idTypeDroit)) Then
                ' An unknown pair gives Nothing, not an exception.
                Return Nothing

            Else
                Return Dictionary(BaseUser.BuildUniqueId(cdApplication, idTypeDroit))

            End If
        End Function

        ''' <summary>
        ''' Examine si un type de droit existe avec l'identifiant spécifié.
        ''' </summary>
        ''' <param name="idTypeDroit">Identifiant unique de type de droit utilisateur</param>
        ''' <param name="cdApplication">Code de l'application pour lequel le type de droit utilisateur 
        ''' est construit</param>
        ''' <returns><strong>True</strong> si l'entité existe, 
        ''' <strong>False</strong> sinon</returns>
        Public Shared Function TypeDroitExists(ByVal idTypeDroit As String, ByVal cdApplication As Integer) As Boolean
            ' Answers from the same shared cache as GetTypeDroit, never from a direct query.
            Return Dictionary.ContainsKey(BaseUser.BuildUniqueId(cdApplication, idTypeDroit))
        End Function

#End Region

#Region " Méthodes de mise à jour du cache "

        ''' <summary>
        ''' Cache clé objets
        ''' </summary>
        ''' <remarks>
        ''' Il est chargé dynamiquement lors de l'appel de 
        ''' <see cref="GetTypeDroit" /> ou de  
        ''' <see cref="TypeDroitExists" /> (déléguées à <see cref="Dictionary" />).
        ''' </remarks>
        Private Shared _DicRefTypeDroit As TypeDroitDictionary

        ''' <summary>
        ''' (Propriété) Retourne le dictionaire des types de droit utilisateur.
        ''' </summary>
        Private Shared ReadOnly Property Dictionary() As TypeDroitDictionary
            Get
                ' Loaded lazily and shared by all instances. If Load throws, the field stays
                ' Nothing and the next access tries again.
                If _DicRefTypeDroit Is Nothing Then
                    _DicRefTypeDroit = TypeDroitDictionary.Load()
                End If

                Return _DicRefTypeDroit
            End Get
        End Property

        ''' <summary>
        ''' Réinitialise le cache référentiel contenant la collection de
        ''' types de droit pour les profils utilisateurs.
        ''' </summary>
        Private Shared Sub ResetDictionary()
            ' Clearing does not reload. The cost of reloading falls on the next lookup.
            _DicRefTypeDroit = Nothing
        End Sub

        ''' <summary>
        ''' Collection clés/objets : 
        ''' type de droits utilisateurs indexées sur les identifiants unique.
        ''' </summary>
        <Serializable()>
        Private NotInheritable Class TypeDroitDictionary : Inherits Dictionary(Of String, TypeDroit)

#Region " Constructeurs "

            ''' <summary>
            ''' (constructeur) Crée une nouvelle instance de la classe <see cref="TypeDroitDictionary" />.
            ''' </summary>
            Private Sub New()
                ' Private, so an instance is built only through Load or by deserialization.
                MyBase.New()
            End Sub

            ''' <summary>
            ''' (constructeur) Crée une nouvelle instance de la classe <see cref="TypeDroitDictionary" />.
            ''' </summary>
            ''' <param name="queryResult">Collection de types de droit utilisateur</param>
            ''' <remarks>
            ''' Utilisé par la méthode <see cref="Load" />.
            ''' </remarks>
            Public Sub New(ByVal queryResult As IEnumerable(Of TypeDroit))
                ' Créer l'instance vide
                MyBase.New()

                ' Enjamber sur tous les types de droits
                For Each DroitTyp As TypeDroit In queryResult
                    ' Ajouter la valeur au dictionary
                    Call MyBase.Add(DroitTyp.UniqueId, DroitTyp)
                Next
            End Sub

            ''' <summary>
            ''' (constructeur) Crée une nouvelle instance de la classe <see cref="TypeDroitDictionary" />.
            ''' </summary>
            ''' <param name="info"><see cref="System.Runtime.Serialization.SerializationInfo"/></param>
            ''' <param name="context"><see cref="System.Runtime.Serialization.StreamingContext"/></param>
            ''' <remarks>
            ''' Utilisé pour la désérialisation.
            ''' </remarks>
            Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
                ' Runtime serialization of a Dictionary subclass needs this constructor to restore
                ' its entries.
                MyBase.New(info, context)
            End Sub

            ''' <summary>
            ''' Accumule les données supplémentaires spécifiques pour la sérialisation.
            ''' </summary>
            ''' <param name="info">Données de sérialisation/désérialisation d'un objet</param>
            ''' <param name="context">Contexte de sérialisation/désérialisation</param>
            <System.Security.SecurityCritical()>
            Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
                ' This subclass adds no fields, so the base class writes all entries.
                MyBase.GetObjectData(info, context)
            End Sub

#End Region

#Region " Chargement de la collection "

            ''' <summary>
            ''' Charge la collection dans la source de données.
            ''' </summary>
            ''' <returns>Une instance du dictionnaire des types de droit</returns>
            Public Shared Function Load() As TypeDroitDictionary
                ' Two rows with the same application code and id would make Add in the constructor
                ' throw ArgumentException, so the whole load would fail.
                Dim col As TypeDroitCollection = TypeDroitCollection.Load()
                If col Is Nothing Then Throw New InvalidOperationException("Une erreur s'est produite dans le chargement des types de droit.")
                Return New TypeDroitDictionary(col)
            End Function

#End Region

        End Class

#End Region

    End Class

End Namespace
