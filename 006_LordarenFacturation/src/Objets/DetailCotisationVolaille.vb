#Region " Option Statements "

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region " Imports "

Imports System
Imports System.Runtime.Serialization
Imports Microsoft.Data.SqlClient
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports Lordaren.Core.Objets
Imports GallaTor.UI.Core
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports Lordaren.InterServices.Data

#End Region

Namespace Objets

    ''' <summary>
    ''' Cette classif est à usage des Sociétés de Méchanisation pour saisir le nombre d’Exploitants par famille de volaille
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class DetailCotisationVolaille
        Inherits SqlServerUpdatableDataEntity
        Implements ICopyable(Of DetailCotisationVolaille)

#Region " Fields "

        ''' <summary>
        ''' Code de la cotisation.
        ''' </summary>
        Private _CdCotisation As Int32

        ''' <summary>
        ''' Type de volaille.
        ''' </summary>
        Private _CdTypeVolaille As String

        ''' <summary>
        ''' Date de début de période.
        ''' </summary>
        Private _DtDebPeriode As Date

        ''' <summary>
        ''' Date de fin de période.
        ''' </summary>
        Private _DtFinPeriode As Date

        ''' <summary>
        ''' Quantité.
        ''' </summary>
        Private _Quantite As Decimal

        ''' <summary>
        ''' Code catégorie A.T.M volaille.
        ''' </summary>
        Private _CdCategorieAtmVolaille As Int32

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Constructeur vide nécessaire pour la sérialisation
        ''' </summary>
        Public Sub New()

            ' An empty type and Date.MinValue dates are the unset values that OnValidating
            ' rejects.
            MyBase.New()
            Me._CdTypeVolaille = String.Empty
            Me._DtDebPeriode = Date.MinValue
            Me._DtFinPeriode = Date.MinValue

        End Sub

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="cvoElement"></param>
        Public Sub New(ByVal cvoElement As CvoListeVolaille)

            MyBase.New()
            If (cvoElement Is Nothing) Then _
                Throw New ArgumentNullException("cvoElement")

            ' Code 0 is the unset contribution. OnValidating rejects it, so CodeCotisation must be
            ' set before saving.
            Me._CdCotisation = 0
            Me._CdTypeVolaille = cvoElement.CodeTypeVolaille
            Me._Quantite = cvoElement.Quantite
            Me._DtDebPeriode = cvoElement.DateDebut
            Me._DtFinPeriode = cvoElement.DateFin

            ' The category is looked up from the period and the poultry type. Only a single match
            ' is kept. No match, several matches or a Nothing result leave 0, which OnValidating
            ' rejects.
            Dim catAtmVoList As CategorieAtmVolailleCollection = CategorieAtmVolailleCollection.Load(cvoElement.DateDebut, cvoElement.DateFin, cvoElement.CodeTypeVolaille)
            Me._CdCategorieAtmVolaille = If(catAtmVoList IsNot Nothing AndAlso catAtmVoList.Count = 1, catAtmVoList(0).IdCategorieAtmVolaille, 0)

        End Sub

        ''' <summary>
        ''' Constructeur à partir d'une ligne de table
        ''' </summary>
        ''' <param name="dRow">Ligne de données</param>
        ''' <param name="rowPosition">postion de la ligne dans la source (peut être égal à <c>-1</c> si inconnu)</param>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Int32)

            MyBase.New(dRow, rowPosition)

        End Sub

        ''' <summary>
        ''' Constructeur de désérialisation, non utilisé mais requis par l'interface <see cref="ISerializable"/>
        ''' </summary>
        ''' <param name="info">Instance de travail de sérialisation</param>
        ''' <param name="context">Contexte de sérialisation</param>
        ''' <remarks>Le constructeur doit être <c>Private</c> pour les classes finales (sealed), ou <c>Protected</c> sinon</remarks>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)

        End Sub

#End Region

#Region " Serialization "

        ''' <summary>
        ''' Génère les données de sérialisation de l'entité
        ''' </summary>
        ''' <param name="info">Instance de travail de sérialisation</param>
        ''' <param name="context">Contexte de sérialisation</param>
        ''' <remarks>Ne pas oublier d'appeler la méthode <c>MyBase.GetObjectData</c> en tout début si l'entité hérite d'une autre entité</remarks>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

        ''' <summary>
        ''' Sérialise l'ensemble des membres propres à l'entité afin de permettre de la cloner en mémoire via la sérialisation
        ''' </summary>
        ''' <param name="writer">Instance de travail de sérialisation</param>
        ''' <param name="context">Objet donnant des informations sur le contexte actuel de transfert</param>
        ''' <remarks>Ne pas oublier d'appeler la méthode <c>MyBase.InternalSerializeOwnedData</c> en tout début si l'entité hérite d'une autre entité</remarks>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            If (writer Is Nothing) Then _
                Throw New ArgumentNullException("writer")

            ' The write order must match InternalDeserializeOwnedData: contribution, type, start,
            ' end, quantity, category.
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(Me._CdCotisation)
            writer.WriteOptimized(Me._CdTypeVolaille)
            writer.WriteOptimized(Me._DtDebPeriode)
            writer.WriteOptimized(Me._DtFinPeriode)
            writer.WriteOptimized(Me._Quantite)
            writer.WriteOptimized(Me._CdCategorieAtmVolaille)

        End Sub

        ''' <summary>
        ''' Désérialise l'ensemble des membres propres à l'entité afin de permettre de la cloner en mémoire via la sérialisation
        ''' </summary>
        ''' <param name="reader">Instance de lecture de la sérialisation</param>
        ''' <param name="context">Objet donnant des informations sur le contexte actuel de transfert</param>
        ''' <remarks>Ne pas oublier d'appeler la méthode <c>MyBase.InternalDeserializeOwnedData</c> en tout début si l'entité hérite d'une autre entité</remarks>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            If (reader Is Nothing) Then _
                Throw New ArgumentNullException("reader")

            ' Reads follow the same order as InternalSerializeOwnedData. Any change must be made
            ' in both methods.
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                _CdCotisation = reader.ReadOptimizedInt32()
                _CdTypeVolaille = reader.ReadOptimizedString()
                _DtDebPeriode = reader.ReadOptimizedDateTime()
                _DtFinPeriode = reader.ReadOptimizedDateTime()
                Me._Quantite = .ReadOptimizedDecimal()
                _CdCategorieAtmVolaille = reader.ReadOptimizedInt32()
            End With

        End Sub

#End Region

#Region " Comparison "

        ''' <summary>
        ''' Détermine si l'objet courant est égal à l'objet spécifié
        ''' </summary>
        ''' <param name="obj">L'objet à comparer avec l'instance courante</param>
        ''' <returns>Vaut True si l'objet spécifié est égal à l'instance courante, sinon vaut False</returns>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean

            ' Two details are equal when they have the same type, key and stored fields. Nothing is
            ' never equal to an instance.
            If (obj Is Nothing) Then
                Equals = False
            Else
                Dim other As DetailCotisationVolaille = TryCast(obj, DetailCotisationVolaille)
                Equals = (other IsNot Nothing AndAlso Me.IdDetailCotisationVolaille = other.IdDetailCotisationVolaille AndAlso Me._CdCotisation = other._CdCotisation AndAlso String.Equals(Me._CdTypeVolaille, other._CdTypeVolaille) AndAlso Me._DtDebPeriode = other._DtDebPeriode AndAlso Me._DtFinPeriode = other._DtFinPeriode AndAlso Me._Quantite = other._Quantite AndAlso Me._CdCategorieAtmVolaille = other._CdCategorieAtmVolaille)
            End If

        End Function

        ''' <summary>
        ''' Fonction de hachage
        ''' </summary>
        ''' <returns>Un code unique pouvant être utilisé pour les opérations de comparaison ou de recherche par table de hachage</returns>
        Public Overrides Function GetHashCode() As Int32

            ' Combines the key and every stored field with XOR. It throws if CodeTypeVolaille is
            ' Nothing. The value changes when a field changes, so an instance must not be modified
            ' while used as a hash key.
            Return (Me.IdDetailCotisationVolaille Xor Me.CodeCotisation Xor CodeTypeVolaille.GetHashCode() Xor DateDebutPeriode.GetHashCode() Xor DateFinPeriode.GetHashCode() Xor Quantite.GetHashCode() Xor Me.CodeCategorieAtmVolaille)

        End Function

        ''' <summary>
        ''' Détermine si les deux objets spécifiés sont égaux
        ''' </summary>
        ''' <param name="det1"></param>
        ''' <param name="det2"></param>
        ''' <returns></returns>
        Public Overloads Shared Operator =(ByVal det1 As DetailCotisationVolaille, ByVal det2 As DetailCotisationVolaille) As Boolean

            ' This two-argument call is the shared Object.Equals. Two Nothing operands give True,
            ' one Nothing gives False, and otherwise the Equals override above decides.
            Return Equals(det1, det2)

        End Operator

        ''' <summary>
        ''' Détermine si les deux objets spécifiés sont différents
        ''' </summary>
        ''' <param name="det1"></param>
        ''' <param name="det2"></param>
        ''' <returns></returns>
        Public Overloads Shared Operator <>(ByVal det1 As DetailCotisationVolaille, ByVal det2 As DetailCotisationVolaille) As Boolean

            Return Not Equals(det1, det2)

        End Operator

#End Region

#Region " Copy "

        ''' <summary>
        ''' Copie l'objet courant
        ''' </summary>
        ''' <returns>Un nouvel objet comatible avec l'objet courant</returns>
        Public Shadows Function Copy() As DetailCotisationVolaille Implements ICopyable(Of DetailCotisationVolaille).Copy

            ' Shadows hides the base Copy so callers get a typed DetailCotisationVolaille without
            ' a cast.
            Return CType(Me.CopyCore(), DetailCotisationVolaille)

        End Function

#End Region

#Region " Data Access "

        ''' <summary>
        ''' Retourne une nouvelle instance de la ligne de données courante
        ''' </summary>
        ''' <value></value>
        ''' <returns>Instance de <see cref="DataRow"/> ou vaut Nothing si la ligne de données n'existe plus</returns>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Reads again using the current primary key.
                Return DetailCotisationVolaille.ReadData(Me.IdDetailCotisationVolaille)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le <see cref="DBWorker"/> utilisé par l'entité pour alimenter la source de données
        ''' </summary>
        ''' <value></value>
        ''' <returns>Une instance de <see cref="DBWorker"/></returns>
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property


        ''' <summary>
        ''' Remplir les valeurs de l'objet à partir d'une ligne de données
        ''' </summary>
        ''' <param name="dRow">Ligne de données à utiliser</param>
        ''' <param name="rowPosition">postion de la ligne dans la source (peut être égal à <c>-1</c> si inconnu)</param>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Int32)

            If (dRow Is Nothing) Then _
                Throw New ArgumentNullException("dRow")

            ' The column names differ from the property names: IDComplCotisVolaille is the key and
            ' CdComplCotisation is the contribution code. A DBNull in any cast column throws. A
            ' DBNull TypeVolaille becomes an empty string.
            Me.SetObjectDatabasePrimaryKeyValue(CType(dRow("IDComplCotisVolaille"), Int32))
            Me._CdCotisation = CType(dRow("CdComplCotisation"), Int32)
            Me._CdTypeVolaille = dRow("TypeVolaille").ToString()
            Me._DtDebPeriode = CType(dRow("DtDebPeriode"), Date)
            Me._DtFinPeriode = CType(dRow("DtFinPeriode"), Date)
            Me._Quantite = CType(dRow("Quantite"), Decimal)
            Me._CdCategorieAtmVolaille = CType(dRow("CdCategorieAtmVolaille"), Int32)

        End Sub

        ''' <summary>Sauvegarder en base cette entité métier</summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            Dim pIDComplCotisVolaille As New SqlParameter("@IDComplCotisVolaille", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdDetailCotisationVolaille))}
            Dim qr As QueryResult = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_COMPL_COTISATION_VOLAILLES",
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIDComplCotisVolaille,
                New SqlParameter("@CdComplCotisation", SqlDbType.Int) With {.Value = FillParameter(Me._CdCotisation)},
                New SqlParameter("@TypeVolaille", SqlDbType.VarChar, 4) With {.Value = FillParameter(Me._CdTypeVolaille)},
                New SqlParameter("@DtDebPeriode", SqlDbType.DateTime) With {.Value = FillParameter(Me._DtDebPeriode)},
                New SqlParameter("@DtFinPeriode", SqlDbType.DateTime) With {.Value = FillParameter(Me._DtFinPeriode)},
                New SqlParameter("@Quantite", SqlDbType.Decimal) With {.Precision = 10, .Scale = 0, .Value = FillParameter(Me._Quantite)},
                New SqlParameter("@CdCategorieAtmVolaille", SqlDbType.Int) With {.Value = FillParameter(Me._CdCategorieAtmVolaille)})
            Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
            ' Sur une insertion, la procédure rend la clé créée.
            If success AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIDComplCotisVolaille.Value))
            Return success
        End Function

#End Region

#Region " Business Logic "

        ''' <summary>
        ''' Valide l'objet métier en cours de validation
        ''' </summary>
        ''' <param name="e">Juste avant de valider l'objet métier, une instance de la classe <see cref="ValidatingEventArgs"/> est créée. Ensuite, elle contient toutes les informations nécessaires à la validation de l'objet. Vaut ensuite Nothing en sortie pour éviter toutes modifications sur l'événement.</param>
        ''' <remarks>
        ''' <para>Pour invalider l'objet métier, renseignez la propriété <see cref="ValidatingEventArgs.Validated"></see> de l'objet <see cref="ValidatingEventArgs"></see> à True. C'est elle qui est testée à la sortie de la méthode.</para>
        '''  <example>Le code suivant permet de valider un objet métier (ici le code est dans la méthode OnValidating()). Cet exemple peut être utilisé pour effectuer toutes sortes de validations utiles à la sauvegarde de l'objet courant dans la base de données.
        ''' <code>
        '''     Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
        ''' 
        '''         If (e Is Nothing) Then _
        '''             Throw New ArgumentNullException("e")
        ''' 
        '''         MyBase.Onvalidating(e)
        '''         If (MyBase.IsNew AndAlso MyBase.IsDeleted) Then 
        '''             e.Validated = False
        '''                 Exit Sub
        '''         End If
        ''' 
        '''         'Vérifier que le nom a été saisi.
        '''         If (String.IsNullOrEmpty(Me.Nom)) Then
        '''             UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le nom du organisme est obligatoire !")
        '''             e.Validated = False
        '''         End If
        '''    End Sub
        ''' </code>
        ''' </example>
        ''' </remarks>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)

            If (e Is Nothing) Then _
                Throw New ArgumentNullException("e")
            ' Base validation runs first. The checks below stop at the first failure, so only one
            ' message is shown per validation.
            MyBase.OnValidating(e)

            If (String.IsNullOrEmpty(_CdTypeVolaille)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de volaille de ce détail de cotisation est obligatoire !")
                e.Validated = False
            ElseIf (Me.CodeCotisation = 0) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code cotisation de ce détail de cotisation est obligatoire !")
                e.Validated = False
            ElseIf (_CdCategorieAtmVolaille = 0) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code catégorie ATM volaille de ce détail de cotisation est obligatoire !")
                e.Validated = False
            ElseIf (_Quantite <= 0) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La quantité de ce détail de cotisation doit être supérieur ou égale à 0 !")
                e.Validated = False
            ElseIf (_DtDebPeriode = Date.MinValue) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date de début de période de ce détail de cotisation est obligatoire !")
                e.Validated = False
            ElseIf (_DtFinPeriode <> Date.MinValue AndAlso _DtFinPeriode <= _DtDebPeriode) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La date de fin de période de ce détail de cotisation ne peut être inférieure ou égale à la date de début de période !")
                e.Validated = False
            ElseIf (EstChevauchement(Me)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La période de période de cette catégorie est incompatible avec les autres périodes de ce détail de cotisation !")
                e.Validated = False
            End If

        End Sub

#End Region

#Region " Public Properties "

        ''' <summary>
        ''' <para>Retourne une phrase identifiant sans ambiguité l'entité métier.</para>
        ''' <para>Attention à bien vérifier que la valeur de retour est toujours valide dans le contexte du programme (par exemple, la propriété <c>IdEntite</c> peut ne pas être affectée si l'entité n'est pas encore créée).</para>
        ''' </summary>
        ''' <value></value>
        ''' <returns>Une chaine unique identifiante pouvant être utilisée pour la traçabilité ou le suivi, par exemple, "Organisme ABC".</returns>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' Before the entity is saved, this returns whatever key value the base class
                ' currently holds.
                Return Me.IdDetailCotisationVolaille.ToNumberInvariantString()
            End Get
        End Property

        ''' <summary>
        ''' <para>Retourne un texte identifiant le type de l'entité métier (ex : Organisme).</para>
        ''' <para>Attention à bien vérifier que la valeur de retour est toujours valide dans le contexte du programme (par exemple, la propriété <c>Genre</c> peut ne pas être affectée si l'entité n'est pas encore créée).</para>
        ''' </summary>
        ''' <value></value>
        ''' <returns>Une chaine identifiante pouvant être utilisée pour la traçabilité ou le suivi, par exemple, "Organisme".</returns>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Détail de cotisation Volaille"
            End Get
        End Property

        ''' <summary>
        ''' <para>Identifiant du détail de cotisation Volaille.</para>
        ''' </summary>
        Public ReadOnly Property IdDetailCotisationVolaille() As Int32
            Get
                ' The primary key is stored by the base class and cast to Int32 here.
                Return CType(Me.DatabasePrimaryKeyValue, Int32)
            End Get
        End Property

        ''' <summary>
        ''' <para>Code de la cotisation.</para>
        ''' </summary>
        Public Property CodeCotisation() As Int32
            Get
                Return Me._CdCotisation
            End Get
            Set(ByVal value As Int32)
                ' Change notifications are raised only when the value actually differs.
                If (Not Object.Equals(Me._CdCotisation, value)) Then
                    MyBase.OnPropertyChanging("CodeCotisation")
                    Me._CdCotisation = value
                    MyBase.OnPropertyChanged("CodeCotisation")
                End If
            End Set
        End Property

        ''' <summary>
        ''' <para>Code type volaille.</para>
        ''' </summary>
        Public Property CodeTypeVolaille() As String
            Get
                Return Me._CdTypeVolaille
            End Get
            Set(ByVal value As String)
                If (Not Object.Equals(Me._CdTypeVolaille, value)) Then
                    ' LibelleTypeVolaille is derived from the type code, so it is notified
                    ' together with it.
                    MyBase.OnPropertyChanging("CodeTypeVolaille", "LibelleTypeVolaille")
                    Me._CdTypeVolaille = value
                    MyBase.OnPropertyChanged("CodeTypeVolaille", "LibelleTypeVolaille")
                End If
            End Set
        End Property

        ''' <summary>
        ''' <para>Libelle type volaille.</para>
        ''' </summary>
        Public ReadOnly Property LibelleTypeVolaille() As String
            Get
                ' An unknown type code returns the fixed marker text instead of throwing.
                Dim dico As DictionarySpecialized.EspeceAtmVolailleDictionary = DictionarySpecialized.EspeceAtmVolailleDictionary.NewInstance()
                Return If(dico.ContainsKey(_CdTypeVolaille), dico(_CdTypeVolaille).LibRef, "!! ERROR !!")
            End Get
        End Property

        ''' <summary>
        ''' <para>Date de début de période.</para>
        ''' </summary>
        Public Property DateDebutPeriode() As Date
            Get
                Return Me._DtDebPeriode
            End Get
            Set(ByVal value As Date)
                If (Not Object.Equals(Me._DtDebPeriode, value)) Then
                    MyBase.OnPropertyChanging("DateDebutPeriode")
                    Me._DtDebPeriode = value
                    MyBase.OnPropertyChanged("DateDebutPeriode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' <para>Date de fin de période.</para>
        ''' </summary>
        Public Property DateFinPeriode() As Date
            Get
                Return Me._DtFinPeriode
            End Get
            Set(ByVal value As Date)
                If (Not Object.Equals(Me._DtFinPeriode, value)) Then
                    MyBase.OnPropertyChanging("DateFinPeriode")
                    Me._DtFinPeriode = value
                    MyBase.OnPropertyChanged("DateFinPeriode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' <para>Quantité.</para>
        ''' </summary>
        Public Property Quantite() As Decimal
            Get
                Return Me._Quantite
            End Get
            Set(ByVal value As Decimal)
                If (Not Object.Equals(Me._Quantite, value)) Then
                    MyBase.OnPropertyChanging("Quantite")
                    Me._Quantite = value
                    MyBase.OnPropertyChanged("Quantite")
                End If
            End Set
        End Property

        ''' <summary>
        ''' <para>Code catégorie A.T.M volaille.</para>
        ''' </summary>
        Public Property CodeCategorieAtmVolaille() As Int32
            Get
                Return Me._CdCategorieAtmVolaille
            End Get
            Set(ByVal value As Int32)
                If (Not Object.Equals(Me._CdCategorieAtmVolaille, value)) Then
                    MyBase.OnPropertyChanging("CodeCategorieAtmVolaille")
                    Me._CdCategorieAtmVolaille = value
                    MyBase.OnPropertyChanged("CodeCategorieAtmVolaille")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Categorie A.T.M Volaille.
        ''' </summary>
        Public ReadOnly Property CategorieAtmVolaille() As CategorieAtmVolaille
            Get
                ' Zero and an unknown category id both give Nothing, so callers cannot tell them
                ' apart.
                If (Me._CdCategorieAtmVolaille = 0) Then
                    Return Nothing
                ElseIf (CategorieAtmVolaille.CategorieAtmVolailleExists(Me._CdCategorieAtmVolaille)) Then
                    Return CategorieAtmVolaille.GetCategorieAtmVolaille(Me._CdCategorieAtmVolaille)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' <para>Ajoute 2 détail cotisation volaille</para>
        ''' </summary>
        ''' <param name="det">Détail cotisation volaille</param>
        ''' <returns></returns>
        Public Function Add(ByVal det As DetailCotisationVolaille) As DetailCotisationVolaille

            ' Goes through the + operator, so Me is modified and returned, not a new instance.
            Return Me + det

        End Function

        ''' <summary>
        ''' <para>Ajoute 1 détail cotisation volaille avec 1 compl. cotisation volaille</para>
        ''' </summary>
        ''' <param name="elem">Compl. cotisation volaille</param>
        ''' <returns></returns>
        Public Function Add(ByVal elem As CvoListeVolaille) As DetailCotisationVolaille

            Return Me + elem

        End Function

        ''' <summary>
        ''' Retourne le tarif correspondant au type et à la catégorie A.T.M du détail de cotisation.
        ''' </summary>
        ''' <param name="dtRech">Date de recherche</param>
        ''' <returns></returns>
        Public Function GetTarif(ByVal dtRech As Date) As TarifArticle

            ' Returns Nothing when there is no category or the category has no article. Otherwise
            ' returns the article tariff found for dtRech.
            Dim categorie As CategorieAtmVolaille = Me.CategorieAtmVolaille
            If (categorie Is Nothing) Then
                Return Nothing
            End If
            Dim refArt As ReferenceArticle = categorie.ReferenceArticle
            If (refArt Is Nothing) Then
                Return Nothing
            Else
                Return TarifArticle.Load(dtRech, refArt)
            End If

        End Function

#End Region

#Region " Public Shared Methods "

        ''' <summary>
        ''' Retourner un objet <see cref="DetailCotisationVolaille"></see> depuis la base de données.
        ''' </summary>
        ''' <param name="idDetailCotisVolaille">Identifiant dans la base de données</param>
        ''' <returns></returns>
        Private Overloads Shared Function ReadData(ByVal idDetailCotisVolaille As Int32) As DataRow
            Return InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_COMPL_COTISATION_VOLAILLES", _
                                                                        New SqlParameter("@IDComplCotisVolaille", idDetailCotisVolaille))
        End Function

        ''' <summary>
        ''' Retourner à partir de la base de données un vrai si le détail de cotisation courant a un chevauchement de période avec les autres périodes du détail de cotisation, sinon faux
        ''' </summary>
        ''' <param name="det">Instance d'un <see cref="DetailCotisationVolaille"/></param>
        ''' <returns>Un Boolean</returns>
        Public Shared Function EstChevauchement(ByVal det As DetailCotisationVolaille) As Boolean

            If (det Is Nothing) Then _
                Throw New ArgumentNullException("det")

            ' The type code parameter is declared with a size of 4.
            Dim prmIdDetailCotisVolaille As New SqlParameter("@IDComplCotisVolaille", SqlDbType.Int)
            Dim prmDtDebPeriode As New SqlParameter("@DtDebPeriode", SqlDbType.DateTime)
            Dim prmDtFinPeriode As New SqlParameter("@DtFinPeriode", SqlDbType.DateTime)
            Dim prmCdCotisation As New SqlParameter("@CdComplCotisation", SqlDbType.Int)
            Dim prmTypeVolaille As New SqlParameter("@TypeVolaille", SqlDbType.VarChar, 4)

            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

            ' Définir les valeurs des paramètres.
            prmIdDetailCotisVolaille.Value = SqlServerWorker.FillParameter(det.IdDetailCotisationVolaille)
            ' Each value goes through FillParameter before being sent.
            prmDtDebPeriode.Value = SqlServerWorker.FillParameter(det.DateDebutPeriode)
            prmDtFinPeriode.Value = SqlServerWorker.FillParameter(det.DateFinPeriode)
            prmCdCotisation.Value = SqlServerWorker.FillParameter(det.CodeCotisation)
            prmTypeVolaille.Value = SqlServerWorker.FillParameter(det.CodeTypeVolaille)

            ' SqlClient binds stored procedure parameters by name, so the order here need not
            ' match the declarations. A result above zero means at least one overlap.
            Return (CType(worker.ExecuteScalar(CommandType.StoredProcedure, "dbo.sp_getchevauchement_FAC_COMPL_COTISATION_VOLAILLES", prmIdDetailCotisVolaille, prmTypeVolaille, prmDtDebPeriode, prmDtFinPeriode, prmCdCotisation), Int32) > 0)

        End Function

#End Region

#Region " Operator "

        ''' <summary>
        ''' Additionne 1 détail cotisation volaille avec 1 compl. cotisation volaille
        ''' </summary>
        ''' <param name="det1">Détail cotisation volaille</param>
        ''' <param name="elem2">Compl. cotisation volaille</param>
        ''' <returns></returns>
        Public Overloads Shared Operator +(ByVal det1 As DetailCotisationVolaille, ByVal elem2 As CvoListeVolaille) As DetailCotisationVolaille

            If (det1 Is Nothing) Then _
                Throw New ArgumentNullException("det1")
            If (elem2 Is Nothing) Then _
                Throw New ArgumentNullException("elem2")

            ' The conversion runs the category lookup in the constructor, so each addition costs a
            ' database query.
            Dim det2 As New DetailCotisationVolaille(elem2)

            ' Categories are compared before anything is changed, so a mismatch throws and leaves
            ' det1 untouched.
            If (det1.CodeCategorieAtmVolaille <> det2.CodeCategorieAtmVolaille) Then _
                Throw New InvalidOperationException("L'addition de <DetailCotisationVolaille> avec <CvoListeVolaille> n'est pas valide car les catégories A.T.M ne sont pas identiques.")

            With det1
                ' det1 is modified in place. For example, 10 over 01/01–31/03 plus 5 over
                ' 01/02–30/04 gives 15 over 01/01–30/04.
                .Quantite += elem2.Quantite

                If (det2.DateDebutPeriode < det1.DateDebutPeriode) Then _
                    det1.DateDebutPeriode = det2.DateDebutPeriode
                ' Date.MinValue marks an open-ended end, so an open-ended end on either side
                ' keeps the merged period open-ended.
                If (det1.DateFinPeriode <> Date.MinValue AndAlso (det2.DateFinPeriode = Date.MinValue OrElse det2.DateFinPeriode > det1.DateFinPeriode)) Then _
                    det1.DateFinPeriode = det2.DateFinPeriode
            End With

            Return det1

        End Operator

        ''' <summary>
        ''' Additionne 2 détail cotisation volaille
        ''' </summary>
        ''' <param name="det1">Détail cotisation volaille</param>
        ''' <param name="det2">Détail cotisation volaille</param>
        ''' <returns></returns>
        Public Overloads Shared Operator +(ByVal det1 As DetailCotisationVolaille, ByVal det2 As DetailCotisationVolaille) As DetailCotisationVolaille

            If (det1 Is Nothing) Then _
                Throw New ArgumentNullException("det1")
            If (det2 Is Nothing) Then _
                Throw New ArgumentNullException("det2")

            ' Categories are compared before anything is changed. det2 is only read, never
            ' modified.
            If (det1.CodeCategorieAtmVolaille <> det2.CodeCategorieAtmVolaille) Then _
                Throw New InvalidOperationException("L'addition de <DetailCotisationVolaille> n'est pas valide car les catégories A.T.M ne sont pas identiques.")

            With det1
                ' Same merge as the overload above: quantities add up and the period widens to
                ' cover both.
                .Quantite += det2.Quantite

                If (det2.DateDebutPeriode < det1.DateDebutPeriode) Then _
                    det1.DateDebutPeriode = det2.DateDebutPeriode
                If (det1.DateFinPeriode <> Date.MinValue AndAlso (det2.DateFinPeriode = Date.MinValue OrElse det2.DateFinPeriode > det1.DateFinPeriode)) Then _
                    det1.DateFinPeriode = det2.DateFinPeriode
            End With

            Return det1

        End Operator

#End Region

    End Class

End Namespace
