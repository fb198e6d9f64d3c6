#Region " Imports "

Imports System.ComponentModel
Imports System.Data.Common
Imports System.Runtime.Serialization
Imports Lordaren.InterServices.Data
Imports GallaTor.Data
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Microsoft.Data.SqlClient

#End Region

Namespace Lordaren.InterServices.Objets

    ''' <summary>
    ''' Objet métier qui représente un organisme (chambre, ..)
    ''' </summary>
    ''' 
    <Serializable(), DebuggerStepThrough()>
    Public NotInheritable Class Organisme
        Inherits InterServicesUpdatableDataEntity
        Implements IComparable(Of Organisme)
        Implements ICopyable(Of Organisme)

#Region " Constructeurs "

        ''' <summary>
        ''' Contructeur par défaut.
        ''' </summary>
        ''' 
        Public Sub New()

            MyBase.New()

            ' Every string field starts as String.Empty rather than Nothing. This lets
            ' GetHashCode, Equals and ToString work on a fresh instance before any value has been
            ' assigned.
            _IDOrganisme = String.Empty
            _LibelleCourt = String.Empty
            _LibelleLong = String.Empty
            _Denomination = String.Empty
            _Adresse1 = String.Empty
            _Adresse2 = String.Empty
            _CPostal = String.Empty
            _Ville = String.Empty
            _Telephone = String.Empty
            _Fax = String.Empty
            _Mail = String.Empty
            ' Both dates start at Date.MinValue, which is what Nothing means for a VB Date.
            ' OnValidating treats that value as "not set", so a new instance cannot be saved until
            ' a start date is given. The end date may stay at MinValue to mean no end date.
            _DtDebValidite = Date.MinValue
            _DtFinValidite = Date.MinValue
            _CodeComptabilite = String.Empty
            _NomService = String.Empty
            _IdentifiantChambreBellemex = String.Empty
            _PrefixeServiceBellemex = String.Empty
            _ServiceBellemex = String.Empty

        End Sub

        ''' <summary>
        ''' Constructeur avec alimentation depuis un <see cref="DataRow"/>
        ''' </summary>
        ''' <param name="dRow">Ligne à alimenter l'instance</param>
        ''' <param name="rowPosition">Position de la ligne dans la collection</param>
        ''' 
        Private Sub New(dRow As DataRow, rowPosition As Integer)

            ' Rows coming from the database reach the instance through this base constructor.
            ' Instances built here skip the defaults set in the public constructor.
            MyBase.New(dRow, rowPosition)

        End Sub

        ''' <summary>
        ''' Constructeur utilisé pour la désérialisation.
        ''' </summary>
        ''' <param name="info">Objet qui contient les informations nécessaire pour
        ''' sérializer une instance de la classe.</param>
        ''' <param name="context">Objet contenant les informations sur la source
        ''' ou la destination de la sérialization.</param>
        ''' 
        Private Sub New(info As SerializationInfo, context As StreamingContext)

            ' The formatter calls this constructor for ISerializable types. The class adds no
            ' fields of its own here, so everything goes through the base.
            MyBase.New(info, context)

        End Sub

#End Region

#Region " Sérialisation "

        ''' <summary>
        ''' Remplit l'object passé en paramètres des informations sérialisées pour
        ''' cette instance.
        ''' </summary>
        ''' <param name="info">Objet qui contient les informations nécessaire pour
        ''' sérializer une instance de la classe.</param>
        ''' <param name="context">Objet contenant les informations sur la source
        ''' ou la destination de la sérialization.</param>
        ''' 
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

        ''' <summary>
        ''' Sérialisation optimisée des données propres à cette instance (sans
        ''' les données héritées des classes parentes).
        ''' </summary>
        ''' <param name="writer">Writer permettant de sérialiser l'instance</param>
        ''' <param name="context">Informations complémentaires concernant le contexte
        ''' de sérialisation. Propriété <see cref="SerializationWriter.Context"/> de
        ''' l'objet writer.</param>
        '''
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter,
                                                           context As Object)

            ' The check runs before the base call so a missing writer fails fast, before any base
            ' data is written.
            If writer Is Nothing Then _
                Throw New ArgumentNullException("writer")

            ' Base data is written first, and the reader reads it back first. Swapping the two
            ' halves would shift every field.
            MyBase.InternalSerializeOwnedData(writer, context)

            ' The write order below must match the read order in InternalDeserializeOwnedData
            ' field for field. Inserting, removing or reordering one field breaks every stream
            ' written with the old order. For example, moving EstExterne would make the reader
            ' take a Boolean where a string was written.
            writer.WriteOptimized(_IDOrganisme)
            writer.WriteOptimized(_LibelleCourt)
            writer.WriteOptimized(_LibelleLong)
            ' EstExterne is the only field written with plain Write. It must be read back with
            ' ReadBoolean at the same position.
            writer.Write(_EstExterne)
            writer.WriteOptimized(_Denomination)
            writer.WriteOptimized(_Adresse1)
            writer.WriteOptimized(_Adresse2)
            writer.WriteOptimized(_CPostal)
            writer.WriteOptimized(_Ville)
            writer.WriteOptimized(_Telephone)
            writer.WriteOptimized(_Fax)
            writer.WriteOptimized(_Mail)
            ' Dates use the optimized writer. The reader therefore has to use
            ' ReadOptimizedDateTime rather than a plain date read.
            writer.WriteOptimized(_DtDebValidite)
            writer.WriteOptimized(_DtFinValidite)
            writer.WriteOptimized(_CodeComptabilite)
            writer.WriteOptimized(_NomService)
            writer.WriteOptimized(_IdentifiantChambreBellemex)
            writer.WriteOptimized(_PrefixeServiceBellemex)
            writer.WriteOptimized(_ServiceBellemex)

        End Sub

        ''' <summary>
        ''' Désérialisation optimisée des données propres à cette instance (sans
        ''' les données héritées des classes parentes).
        ''' </summary>
        ''' <param name="reader">Reader permettant de désérialiser l'instance</param>
        ''' <param name="context">Informations complémentaires concernant le contexte
        ''' de désérialisation. Propriété <see cref="SerializationReader.Context"/> de
        ''' l'objet reader.</param>
        '''
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader,
                                                             context As Object)

            If reader Is Nothing Then _
                Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Reads mirror the write order in InternalSerializeOwnedData exactly. Any change
                ' there has to be repeated here in the same position.
                _IDOrganisme = .ReadOptimizedString
                _LibelleCourt = .ReadOptimizedString
                _LibelleLong = .ReadOptimizedString
                _EstExterne = .ReadBoolean
                _Denomination = .ReadOptimizedString
                _Adresse1 = .ReadOptimizedString
                _Adresse2 = .ReadOptimizedString
                _CPostal = .ReadOptimizedString
                _Ville = .ReadOptimizedString
                _Telephone = .ReadOptimizedString
                _Fax = .ReadOptimizedString
                _Mail = .ReadOptimizedString
                _DtDebValidite = .ReadOptimizedDateTime
                _DtFinValidite = .ReadOptimizedDateTime
                _CodeComptabilite = .ReadOptimizedString
                _NomService = .ReadOptimizedString
                _IdentifiantChambreBellemex = .ReadOptimizedString
                _PrefixeServiceBellemex = .ReadOptimizedString
                _ServiceBellemex = .ReadOptimizedString
            End With

        End Sub

#End Region

#Region " Copy "

        ''' <summary>
        ''' Retourne une copie de l'instance.
        ''' </summary>
        ''' <returns>Copie de l'instance</returns>
        ''' 
        Public Overloads Function Copy() As Organisme Implements ICopyable(Of Organisme).Copy

            ' The returned copy compares equal to this instance as long as IdOrganisme is carried
            ' over, because Equals looks only at that id.
            Return CType(Me.CopyCore(), Organisme)

        End Function

#End Region

#Region " IComparable(Of Organisme) Members "

        ''' <summary>
        ''' Compare l'instance à une autre instance de la classe.
        ''' </summary>
        ''' <param name="other">Instance avec laquelle comparer l'instance</param>
        ''' <returns>Valeur comparant les deux instances</returns>
        ''' 
        Public Function CompareTo(other As Organisme) As Integer _
            Implements System.IComparable(Of Organisme).CompareTo

            ' Comparing with Nothing throws instead of ordering Nothing first. A sort over a list
            ' that contains Nothing entries will therefore fail.
            If other Is Nothing Then _
                Throw New ArgumentNullException("other")

            ' Ordering uses the long label with an ordinal, case-sensitive comparison. For
            ' example, "Zone" sorts before "abc", because uppercase letters have lower code
            ' points. Accented letters sort after all unaccented ones.
            Return String.Compare(_LibelleLong, other.LibelleLong, StringComparison.Ordinal)

        End Function

#End Region

#Region " Equals, GetHashCode, ToString "

        ''' <summary>
        ''' Détermine si une instance spécifiée de <see cref="Object"/> est égale à
        ''' l'instance actuelle de <see cref="Organisme"/>
        ''' </summary>
        ''' <param name="obj">Instance de <see cref="Object"/> à comparer avec l'instance
        ''' actuelle de <see cref="Organisme"/></param>
        ''' <returns>Valeur <see cref="Boolean"/> indiquant si l'instance de
        ''' <see cref="Object"/> est égale à l'instance actuelle de
        ''' <see cref="Organisme"/></returns>
        ''' 
        Public Overrides Function Equals(obj As Object) As Boolean

            ' Two instances are equal when their ids match, whatever their other fields hold. Two
            ' loads of the same row, one of them edited, still compare equal.
            Dim org As Organisme = TryCast(obj, Organisme)
            ' The id comparison is a plain String "=". In VB that treats Nothing and String.Empty
            ' as equal, and it is case-sensitive under the default Option Compare Binary.
            Return (org IsNot Nothing AndAlso IdOrganisme = org.IdOrganisme)

        End Function

        ''' <summary>
        ''' Fonction de hachage servant aux algorithmes et structures de hachage.
        ''' </summary>
        ''' <returns>Code de hachage</returns>
        ''' 
        Public Overrides Function GetHashCode() As Integer

            ' The hash follows the same id as Equals. The id setter refuses changes outside the
            ' Added state, so the hash stays stable once an instance sits in a hashed collection.
            Return IdOrganisme.GetHashCode()

        End Function

        ''' <summary>
        ''' Retourne la représentation de l'instance sous la forme d'une chaine de
        ''' caractères. Ici, c'est le libelleCourt qui est utilisé (sigle de la
        ''' chambre).
        ''' </summary>
        ''' <returns>Libelle Court de la chambre</returns>
        ''' 
        Public Overrides Function ToString() As String

            ' The short label can be empty on an instance that was never filled, so ToString may
            ' return an empty string.
            Return _LibelleCourt

        End Function

#End Region

#Region " Propriétés de EntiteMetier "

        ''' <summary>
        ''' Identité de l'instance (Id de l'objet métier sous forme de chaine de
        ''' caractères)
        ''' </summary>
        ''' <returns>Renvoie la valeur de la propriété IdOrganisme.</returns>
        '''
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return _IDOrganisme
            End Get
        End Property

        ''' <summary>
        ''' Type de l'instance (nom pour les interface utilisateurs)
        ''' </summary>
        ''' <returns>Renvoie "Organisme"</returns>
        '''
        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Organisme"
            End Get
        End Property

#End Region

#Region " Validating "

        ''' <summary>
        ''' Evènement levé par la classe pour permettre de valider l'entité avant
        ''' sa sauvegarde en base de données.
        ''' </summary>
        ''' <param name="e">Objet <see cref="ValidatingEventArgs"/> permettant 
        ''' d'indiquer que l'entité à bien été validée avant sa sauvegarde.</param>
        '''
        Protected Overrides Sub OnValidating(e As ValidatingEventArgs)

            If e Is Nothing Then _
                Throw New ArgumentNullException("e")

            ' The base validation runs first. The checks below only add further reasons to reject.
            MyBase.OnValidating(e)

            ' Checks stop at the first failure, so the user sees one message per save attempt. The
            ' order of the branches sets which message appears when several fields are missing.
            If String.IsNullOrEmpty(_IDOrganisme) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "L'identifiant unique de l'organisme est obligatoire !")
                e.Validated = False
                Return

            ElseIf String.IsNullOrEmpty(_LibelleCourt) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "Le libellé court de l'organisme est obligatoire !")
                e.Validated = False
                Return

            ElseIf String.IsNullOrEmpty(_LibelleLong) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "Le libellé long est obligatoire !")
                e.Validated = False
                Return

            ElseIf String.IsNullOrEmpty(_Denomination) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "La dénomination est obligatoire !")
                e.Validated = False
                Return

            ElseIf _DtDebValidite = Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "La date de début de validité est obligatoire !")
                e.Validated = False
                Return

            ElseIf _DtFinValidite <> Nothing AndAlso _DtFinValidite <= _DtDebValidite Then
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, _
                    "La date de fin de validité ne peut pas être inférieure ou égale " & _
                    "à la date de début de validité !")
                e.Validated = False
                Return

            End If

        End Sub

#End Region

#Region " Propriétés "

        Private _IDOrganisme As String

        ''' <summary>
        ''' Identifiant unique de l'organisme dans la base de données.
        ''' </summary>
        ''' <returns>Identifiant unique de l'organisme dans la base de données.</returns>
        ''' <remarks>Modifiable uniquement si la ligne a été ajoutée (Added).</remarks>
        ''' 
        Public Property IdOrganisme As String
            Get
                Return _IDOrganisme
            End Get
            Set(value As String)

                ' Impossible de modifier la ClePrim d'un enregistrement qui a été validé.
                If DataState <> GallaTor.Objets.Core.DataState.Added Then

                    UserMessage.MessageCritical("Identifant unique non modifiable", _
                                "L'identifiant unique <IDOrganisme> n'est modifiable qu'en statut <Added>.")
                    Return
                End If

                ' Change events fire only when the value actually differs. Assigning the same id
                ' raises nothing.
                If Not Equals(_IDOrganisme, value) Then
                    OnPropertyChanging("IdOrganisme")
                    _IDOrganisme = value
                    OnPropertyChanged("IdOrganisme")
                End If
            End Set
        End Property

        Private _LibelleCourt As String

        ''' <summary>
        ''' Libelle court de l'organisme (8 a 10 characteres max)
        ''' </summary>
        ''' <returns>Libelle court de l'organisme (8 a 10 characteres max)</returns>
        '''
        Public Property LibelleCourt As String
            Get
                Return _LibelleCourt
            End Get
            Set(value As String)
                ' This is the same pattern as every editable property: no event when the value is
                ' unchanged, with Changing raised before the field is written and Changed after
                ' it.
                If Not Equals(_LibelleCourt, value) Then
                    OnPropertyChanging("LibelleCourt")
                    _LibelleCourt = value
                    OnPropertyChanged("LibelleCourt")
                End If
            End Set
        End Property

        Private _LibelleLong As String

        ''' <summary>
        ''' Libelle long de l'organisme (100 caractères max)
        ''' </summary>
        ''' <returns>Libelle long de l'organisme (100 caractères max)</returns>
        '''
        Public Property LibelleLong As String
            Get
                Return _LibelleLong
            End Get
            Set(value As String)
                If Not Equals(_LibelleLong, value) Then
                    OnPropertyChanging("LibelleLong")
                    _LibelleLong = value
                    OnPropertyChanged("LibelleLong")
                End If
            End Set
        End Property

        Private _EstExterne As Boolean

        ''' <summary>
        ''' Indique si l'organisme est interne au réseau ou externe.
        ''' </summary>
        ''' <returns>Indique si l'organisme est interne au réseau ou externe.</returns>
        '''
        Public Property EstExterne As Boolean
            Get
                Return _EstExterne
            End Get
            Set(value As Boolean)
                ' Equals here compares boxed Booleans. The events fire only on a real toggle.
                If Not Equals(_EstExterne, value) Then
                    OnPropertyChanging("EstExterne")
                    _EstExterne = value
                    OnPropertyChanged("EstExterne")
                End If
            End Set
        End Property

        Private _Denomination As String

        ''' <summary>
        ''' Denomination sociale de l'organisme (100 caractères max)
        ''' </summary>
        ''' <returns>Denomination sociale de l'organisme (100 caractères max)</returns>
        '''
        Public Property Denomination As String
            Get
                Return _Denomination
            End Get
            Set(value As String)
                If Not Equals(_Denomination, value) Then
                    OnPropertyChanging("Denomination")
                    _Denomination = value
                    OnPropertyChanged("Denomination")
                End If
            End Set
        End Property

        Private _Adresse1 As String

        ''' <summary>
        ''' Premiere ligne de l'adresse postale de l'organisme (100 caractères max)
        ''' </summary>
        ''' <returns>Adresse de l'organisme (100 caractères max)</returns>
        '''
        Public Property Adresse1 As String
            Get
                Return _Adresse1
            End Get
            Set(value As String)
                If Not Equals(_Adresse1, value) Then
                    OnPropertyChanging("Adresse1")
                    _Adresse1 = value
                    OnPropertyChanged("Adresse1")
                End If
            End Set
        End Property

        Private _Adresse2 As String

        ''' <summary>
        ''' Deuxieme ligne de l'adresse postale de l'organisme (100 caractères max)
        ''' </summary>
        ''' <returns>Adresse de l'organisme (100 caractères max)</returns>
        '''
        Public Property Adresse2 As String
            Get
                Return _Adresse2
            End Get
            Set(value As String)
                If Not Equals(_Adresse2, value) Then
                    OnPropertyChanging("Adresse2")
                    _Adresse2 = value
                    OnPropertyChanged("Adresse2")
                End If
            End Set
        End Property

        Private _CPostal As String

        ''' <summary>
        ''' Code postal de l'organisme
        ''' </summary>
        ''' <returns>Code postal de l'organisme</returns>
        '''
        Public Property CodePostal As String
            Get
                Return _CPostal
            End Get
            Set(value As String)
                If Not Equals(_CPostal, value) Then
                    OnPropertyChanging("CodePostal")
                    _CPostal = value
                    OnPropertyChanged("CodePostal")
                End If
            End Set
        End Property

        Private _Ville As String

        ''' <summary>
        ''' Commune de l'organisme
        ''' </summary>
        ''' <returns>Commune de l'organisme</returns>
        '''
        Public Property Ville As String
            Get
                Return _Ville
            End Get
            Set(value As String)
                If Not Equals(_Ville, value) Then
                    OnPropertyChanging("Ville")
                    _Ville = value
                    OnPropertyChanged("Ville")
                End If
            End Set
        End Property

        Private _Telephone As String

        ''' <summary>
        ''' Telephone de l'organisme
        ''' </summary>
        ''' <returns>Telephone de l'organisme</returns>
        '''
        Public Property Telephone As String
            Get
                Return _Telephone
            End Get
            Set(value As String)
                If Not Equals(_Telephone, value) Then
                    OnPropertyChanging("Telephone")
                    _Telephone = value
                    OnPropertyChanged("Telephone")
                End If
            End Set
        End Property

        Private _Fax As String

        ''' <summary>
        ''' Fax de l'organisme
        ''' </summary>
        ''' <returns>Fax de l'organisme</returns>
        '''
        Public Property Fax As String
            Get
                Return _Fax
            End Get
            Set(value As String)
                If Not Equals(_Fax, value) Then
                    OnPropertyChanging("Fax")
                    _Fax = value
                    OnPropertyChanged("Fax")
                End If
            End Set
        End Property

        Private _Mail As String

        ''' <summary>
        ''' Courriel de l'organisme
        ''' </summary>
        ''' <returns>Courriel de l'organisme</returns>
        '''
        Public Property Mail As String
            Get
                Return _Mail
            End Get
            Set(value As String)
                If Not Equals(_Mail, value) Then
                    OnPropertyChanging("Mail")
                    _Mail = value
                    OnPropertyChanged("Mail")
                End If
            End Set
        End Property

        Private _DtDebValidite As Date

        ''' <summary>
        ''' Date de debut de validite de l'enregistrement dans la base de données.
        ''' </summary>
        ''' <returns>Date de debut de validité de l'enregistrement</returns>
        '''
        Public Property DateDebutValidite As Date
            Get
                Return _DtDebValidite
            End Get
            Set(value As Date)
                ' Equals on boxed Dates compares the full value including time. Setting the same
                ' day with a different time therefore counts as a change.
                If Not Equals(_DtDebValidite, value) Then
                    OnPropertyChanging("DateDebutValidite")
                    _DtDebValidite = value
                    OnPropertyChanged("DateDebutValidite")
                End If
            End Set
        End Property

        Private _DtFinValidite As Date

        ''' <summary>
        ''' Date de fin de validite de l'enregistrement dans la base de données.
        ''' </summary>
        ''' <returns>Date de fin de validité de l'enregistrement</returns>
        '''
        Public Property DateFinValidite As Date
            Get
                Return _DtFinValidite
            End Get
            Set(value As Date)
                If Not Equals(_DtFinValidite, value) Then
                    OnPropertyChanging("DateFinValidite")
                    _DtFinValidite = value
                    OnPropertyChanged("DateFinValidite")
                End If
            End Set
        End Property

        Private _CodeComptabilite As String

        ''' <summary>
        ''' Code de la comptabilité principale de l'organisme.
        ''' </summary>
        ''' <returns>Code de la comptabilité principale de l'organisme.</returns>
        '''
        Public ReadOnly Property CodeComptabilite As String
            Get
                Return _CodeComptabilite
            End Get
        End Property

        ''' <summary>
        ''' Comptabilité principale de l'organisme
        ''' </summary>
        ''' <returns>Comptabilité principale de l'organisme</returns>
        '''
        Public Property Comptabilite As Comptabilite
            Get
                ' Each read performs a fresh lookup by code; nothing is cached on the instance.
                ' HasComptabilite and LibelleComptabilite both call this getter, and
                ' LibelleComptabilite calls it twice.
                Return Comptabilite.GetComptabilite(_CodeComptabilite)
            End Get
            Set(value As Comptabilite)
                ' Assigning Nothing stores an empty code, so clearing the accounting is a normal
                ' change and not an error.
                Dim val As String = If(value Is Nothing, String.Empty, value.IdComptabilite)
                If Not Equals(_CodeComptabilite, val) Then
                    ' HasComptabilite and LibelleComptabilite are computed from the code. They are
                    ' announced here because they have no setter of their own to raise the events.
                    OnPropertyChanging("CodeComptabilite", "Comptabilite", "HasComptabilite", "LibelleComptabilite")
                    _CodeComptabilite = val
                    OnPropertyChanged("CodeComptabilite", "Comptabilite", "HasComptabilite", "LibelleComptabilite")
                End If
            End Set
        End Property

        Private _NomService As String

        ''' <summary>
        ''' Nom personnalisé du service chambre agri de l'organisme
        ''' (si ce nom n'est pas renseigné, le service chambre agri se dénomme par défaut
        ''' "Chambre d'agriculture " suivi du nom de la chambre.
        ''' </summary>
        ''' <returns>Nom du service chambre agri de l'organisme</returns>
        '''
        Public Property NomService As String
            Get
                Return _NomService
            End Get
            Set(value As String)
                If Not Equals(_NomService, value) Then
                    OnPropertyChanging("NomService")
                    _NomService = value
                    OnPropertyChanged("NomService")
                End If
            End Set
        End Property

#Region " Bellemex "

        Private _IdentifiantChambreBellemex As String

        ''' <summary>
        ''' Identifiant Chambre dans Bellemex.
        ''' </summary>
        ''' 
        Public Property IdentifiantChambreBellemex As String
            Get
                Return _IdentifiantChambreBellemex
            End Get
            Set(value As String)
                If Not Equals(_IdentifiantChambreBellemex, value) Then
                    OnPropertyChanging("IdentifiantChambreBellemex")
                    _IdentifiantChambreBellemex = value
                    OnPropertyChanged("IdentifiantChambreBellemex")
                End If
            End Set
        End Property

        Private _PrefixeServiceBellemex As String

        ''' <summary>
        ''' Prefixe utilisé pour le service correspondant à la chambre dans Bellemex.
        ''' </summary>
        ''' 
        Public Property PrefixeServiceBellemex As String
            Get
                Return _PrefixeServiceBellemex
            End Get
            Set(value As String)
                If Not Equals(_PrefixeServiceBellemex, value) Then
                    OnPropertyChanging("PrefixeServiceBellemex")
                    _PrefixeServiceBellemex = value
                    OnPropertyChanged("PrefixeServiceBellemex")
                End If
            End Set
        End Property

        Private _ServiceBellemex As String

        ''' <summary>
        ''' Nom du service correspondant à la chambre dans Bellemex.
        ''' </summary>
        ''' 
        Public Property ServiceBellemex As String
            Get
                Return _ServiceBellemex
            End Get
            Set(value As String)
                If Not Equals(_ServiceBellemex, value) Then
                    OnPropertyChanging("ServiceBellemex")
                    _ServiceBellemex = value
                    OnPropertyChanged("ServiceBellemex")
                End If
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Indique si l'organisme dispose d'une comptabilité principale.
        ''' </summary>
        ''' <returns>Indique si l'organisme dispose d'une comptabilité principale.</returns>
        '''
        Public ReadOnly Property HasComptabilite As Boolean
            Get
                Return Me.Comptabilite IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Libelle de la comptabilité principale de l'organisme
        ''' </summary>
        ''' <returns>Libelle de la comptabilité principale de l'organisme</returns>
        '''
        Public ReadOnly Property LibelleComptabilite As String
            Get
                Return If(Me.Comptabilite Is Nothing, String.Empty, Me.Comptabilite.Libelle)
            End Get
        End Property

        ''' <summary>
        ''' Retourne les options de sa comptabilité à une date donnée.
        ''' </summary>
        ''' <param name="dt">Date de validité des options</param>
        ''' <returns>Options de la comptabilité spécifique à une date</returns>
        ''' 
        Public Function GetOptions(dt As Date) As Objets.OptionsComptabilite

            ' This returns Nothing when the organization has no accounting, instead of throwing.
            Return Me.Comptabilite?.GetOptions(dt)

        End Function

        ''' <summary>
        ''' Indique si l'organisme est un GDS (soit 67, 68, .. Allier ...)
        ''' </summary>
        ''' <returns>Indique si l'organisme est un GDS</returns>
        '''
        Public ReadOnly Property EstGds As Boolean
            Get
                ' The match is exact and case-sensitive against fixed codes. An id that differs
                ' only in case is not recognised.
                Select Case IdOrganisme
                    Case "GDS67", "GDSAL", "GDS68"
                        Return True
                    Case Else
                        Return False
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Indique si l'organisme est un EDE (soit 67, ..)
        ''' </summary>
        ''' <returns>Indique si l'organisme est un EDE</returns>
        '''
        Public ReadOnly Property EstEde As Boolean
            Get
                ' Same rule as EstGds: exact, case-sensitive matches on fixed codes.
                Select Case IdOrganisme
                    Case "EDE67", "CRAEL", "CARAE", "CAIAE"
                        Return True
                    Case Else
                        Return False
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Indique si l'organisme est l'ATM car elle dispose d'un site dédié
        ''' au comptable de l'ATM et au contrôleur de gestion.
        ''' </summary>
        '''
        Public ReadOnly Property EstAtm As Boolean
            Get
                ' Only this one exact code returns True.
                Select Case IdOrganisme
                    Case "ATMRU"
                        Return True
                    Case Else
                        Return False
                End Select
            End Get
        End Property

#End Region

#Region " Lecture Base de Données "

        ''' <summary>
        ''' Relit dans la base de données la ligne correspondant à l'instance.
        ''' </summary>
        ''' 
        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                ' The reload uses the current id. For an Added instance that has not been saved
                ' yet, there may be no matching row.
                Return ReadData(Me.IdOrganisme)
            End Get
        End Property

        ''' <summary>
        ''' Lit dans la base de données les informations relatives à un organisme dont
        ''' l'identifiant unique est passé en paramètre à la fonction.
        ''' </summary>
        ''' <param name="idOrganisme">Identifiant unique de l'organisme dans la base
        ''' de données.</param>
        ''' <returns>Informations relatives à l'organisme</returns>
        '''
        Private Shared Function ReadData(idOrganisme As String) As DataRow

            Dim workerFields = InterServicesDataWorker.NewInstance()

            ' The id is passed as a parameter and is never concatenated into the command text.
            Return workerFields.GetDataRow(CommandType.StoredProcedure,
                                           "dbo.sp_get_REF_ORGANISME",
                                           New SqlParameter("@IdOrganisme", idOrganisme))

        End Function

#End Region

#Region " Sauvegarde en Base de Données "

        ''' <summary>
        ''' Sauvegarde l'instance en base de données suivant le mode passé en
        ''' paramètre (INSERT ou UPDATE).
        ''' </summary>
        ''' <param name="mode">Mode de sauvegarde des données "I" pour un INSERT
        ''' ou "U" pour un UPDATE</param>
        ''' 
        Protected Overrides Function InternalSaveEntityToDatabase(mode As String) As Boolean

            ' The parameter sizes fix the limits of what is sent to the procedure. For example,
            ' LibelleCourt is capped at 10 characters and LibelleLong at 100, matching the limits
            ' given in the property summaries.
            Dim p0 As New SqlParameter("@MODE", SqlDbType.Char, 1)
            Dim p1 As New SqlParameter("@IDOrganisme", SqlDbType.Char, 5)
            Dim p2 As New SqlParameter("@LibelleCourt", SqlDbType.VarChar, 10)
            Dim p3 As New SqlParameter("@LibelleLong", SqlDbType.VarChar, 100)
            Dim p4 As New SqlParameter("@EstExterne", SqlDbType.Bit)
            Dim p5 As New SqlParameter("@Denomination", SqlDbType.VarChar, 100)
            Dim p6 As New SqlParameter("@Adresse1", SqlDbType.VarChar, 100)
            Dim p7 As New SqlParameter("@Adresse2", SqlDbType.VarChar, 100)
            Dim p8 As New SqlParameter("@CPostal", SqlDbType.VarChar, 5)
            Dim p9 As New SqlParameter("@Ville", SqlDbType.VarChar, 50)
            Dim p10 As New SqlParameter("@Telephone", SqlDbType.VarChar, 20)
            Dim p11 As New SqlParameter("@Fax", SqlDbType.VarChar, 20)
            Dim p12 As New SqlParameter("@Mail", SqlDbType.VarChar, 50)
            Dim p13 As New SqlParameter("@DtDebValidite", SqlDbType.DateTime)
            Dim p14 As New SqlParameter("@DtFinValidite", SqlDbType.DateTime)
            Dim p15 As New SqlParameter("@CodeComptabilite", SqlDbType.VarChar, 3)
            Dim p16 As New SqlParameter("@NomService", SqlDbType.VarChar, 50)
            Dim p17 As New SqlParameter("@IdentifiantChambreBellemex", SqlDbType.VarChar, 5)
            Dim p18 As New SqlParameter("@PrefixeServiceBellemex", SqlDbType.VarChar, 5)
            Dim p19 As New SqlParameter("@ServiceBellemex", SqlDbType.VarChar, 20)

            ' Values are read through the public properties. A subclass cannot interfere because
            ' the class is NotInheritable, so these are the same values as the fields.
            p0.Value = FillParameter(mode)
            p1.Value = FillParameter(IdOrganisme)
            p2.Value = FillParameter(LibelleCourt)
            p3.Value = FillParameter(LibelleLong)
            p4.Value = FillParameter(EstExterne)
            p5.Value = FillParameter(Denomination)
            p6.Value = FillParameter(Adresse1)
            p7.Value = FillParameter(Adresse2)
            p8.Value = FillParameter(CodePostal)
            p9.Value = FillParameter(Ville)
            p10.Value = FillParameter(Telephone)
            p11.Value = FillParameter(Fax)
            p12.Value = FillParameter(Mail)
            ' An unset end date is still MinValue at this point. How FillParameter turns it into a
            ' database value is decided there and not here.
            p13.Value = FillParameter(DateDebutValidite)
            p14.Value = FillParameter(DateFinValidite)
            p15.Value = FillParameter(CodeComptabilite)
            p16.Value = FillParameter(NomService)
            p17.Value = FillParameter(IdentifiantChambreBellemex)
            p18.Value = FillParameter(PrefixeServiceBellemex)
            p19.Value = FillParameter(ServiceBellemex)

            Dim qr As QueryResult = Me.ExecuteNonQuery(
                CommandType.StoredProcedure, _
                "dbo.Action_REF_ORGANISME", _
                p0, p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13, p14, p15, p16, p17, p18, p19)

            ' The base processes the result of the procedure. saveOk drives whether the caches
            ' below are cleared.
            Dim saveOk As Boolean = Me.ProcessEntityWithUpdateResults(qr)

            ' Caches are cleared only after a successful save. A failed save leaves them as they
            ' were. The shared dictionary is rebuilt from OrganismeCollection, so both are
            ' cleared, and the next GetOrganisme then reloads from fresh data.
            If saveOk Then
                ' Invalide le dictionnaire d'objets
                ResetDictionary()
                ' Invalide la collection
                OrganismeCollection.ResetCollection()
            End If

            Return saveOk

        End Function

#End Region

#Region " Méthodes privatives "

        ''' <summary>
        ''' Alimente les propriétés de l'instance avec les données contenues dans
        ''' un <see cref="DataRow"/>
        ''' </summary>
        ''' <param name="dRow">Objet <see cref="datarow"/> à utiliser pour alimenter
        ''' l'objet métier</param>
        ''' <param name="rowPosition">Position de <paramref name="dRow"/> dans le
        ''' <see cref="QueryResult"/></param>
        '''
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)

            ' Fields are written directly and not through the setters. Loading therefore raises no
            ' change events and does not hit the Added-only rule on IdOrganisme.
            If dRow Is Nothing Then _
                Throw New ArgumentNullException("dRow")

            ' 
            ' Un peu de sécurité si une base n'a pas été mise à jour
            ' (ie la prod quand le poste client a été publié depuis l'uat)
            ' 

            Dim fields As New Generic.HashSet(Of String)
            ' The set of column names lets the Bellemex columns be optional while every other
            ' column stays required. HashSet uses a case-sensitive comparer, unlike the DataRow
            ' indexer, so a column spelled with a different case counts as absent.
            For Each col As DataColumn In dRow.Table.Columns
                fields.Add(col.ColumnName)
            Next

            ' Columns read without an IsNull test are required. If a name is missing, the DataRow
            ' indexer throws. A DBNull in a text column turns into an empty string through
            ' ToString.
            _IDOrganisme = dRow("IDOrganisme").ToString
            _LibelleCourt = dRow("LibelleCourt").ToString
            _LibelleLong = dRow("LibelleLong").ToString
            ' CBool on DBNull throws InvalidCastException, so EstExterne must never be null in the
            ' result set.
            _EstExterne = CBool(dRow("EstExterne"))
            _Denomination = dRow("Denomination").ToString
            _Adresse1 = If(dRow.IsNull("Adresse1"), String.Empty, dRow("Adresse1").ToString)
            _Adresse2 = If(dRow.IsNull("Adresse2"), String.Empty, dRow("Adresse2").ToString)
            _CPostal = If(dRow.IsNull("CPostal"), String.Empty, dRow("CPostal").ToString)
            _Ville = If(dRow.IsNull("Ville"), String.Empty, dRow("Ville").ToString)
            _Telephone = If(dRow.IsNull("Telephone"), String.Empty, dRow("Telephone").ToString)
            _Fax = If(dRow.IsNull("Fax"), String.Empty, dRow("Fax").ToString)
            _Mail = If(dRow.IsNull("Mail"), String.Empty, dRow("Mail").ToString)
            ' The start date must be present in the row. CDate on DBNull throws.
            _DtDebValidite = CDate(dRow("DtDebValidite"))
            ' A null end date becomes Nothing, which is Date.MinValue, the same "open-ended" value
            ' that OnValidating skips.
            _DtFinValidite = If(dRow.IsNull("DtFinValidite"), Nothing, CDate(dRow("DtFinValidite")))
            _CodeComptabilite = If(dRow.IsNull("CodeComptabilite"), String.Empty, dRow("CodeComptabilite").ToString)
            _NomService = If(dRow.IsNull("NomService"), String.Empty, dRow("NomService").ToString)

            ' If the column is missing or null, the field gets String.Empty. An older schema
            ' without these columns therefore loads with empty Bellemex values instead of failing.
            If fields.Contains("IdentifiantChambreBellemex") Then
                _IdentifiantChambreBellemex = If(dRow.IsNull("IdentifiantChambreBellemex"), _
                                                String.Empty, _
                                                dRow("IdentifiantChambreBellemex").ToString)
            Else
                _IdentifiantChambreBellemex = String.Empty
            End If

            If fields.Contains("PrefixeServiceBellemex") Then
                _PrefixeServiceBellemex = If(dRow.IsNull("PrefixeServiceBellemex"), _
                                                String.Empty, _
                                                dRow("PrefixeServiceBellemex").ToString)
            Else
                _PrefixeServiceBellemex = String.Empty
            End If

            If fields.Contains("ServiceBellemex") Then
                _ServiceBellemex = If(dRow.IsNull("ServiceBellemex"), _
                                             String.Empty, _
                                             dRow("ServiceBellemex").ToString)
            Else
                _ServiceBellemex = String.Empty
            End If

        End Sub

#End Region

#Region " Dictionnary "

        ''' <summary>
        ''' Dictionnary <see cref="Organisme"/>, Indexé par les instances de
        ''' <see cref="Organisme"/>.
        ''' </summary>
        ''' 
        <Serializable()>
        Private NotInheritable Class OrganismeDictionary

            Inherits Generic.Dictionary(Of String, Organisme)

#Region " Constructeurs "

            ''' <summary>
            ''' Constructeur par défaut.
            ''' </summary>
            ''' 
            Private Sub New()

                ' Used only by the serialization path of the base Dictionary. Callers build
                ' instances through the constructor that takes a collection.
                MyBase.New()

            End Sub

            ''' <summary>
            ''' Constructeur avec alimentation depuis une collection d'instances de
            ''' <see cref="Organisme"/> (<see cref="OrganismeCollection"/> par exemple)
            ''' </summary>
            ''' <param name="queryResult">Collection d'instances de
            ''' <see cref="Organisme"/></param>
            ''' 
            Public Sub New(queryResult As Generic.IEnumerable(Of Organisme))

                ' The keys are the organization ids with the default case-sensitive comparer. A
                ' lookup for "gds67" does not find an entry stored as "GDS67".
                Dim org As Organisme
                For Each org In queryResult
                    ' Add throws on a duplicate id and on a Nothing id. Each id must appear at
                    ' most once in the loaded collection, or building the whole dictionary fails.
                    MyBase.Add(org.IdOrganisme, org)
                Next

            End Sub

            ''' <summary>
            ''' Constructeur utilisé pour la désérialization
            ''' </summary>
            ''' <param name="info">Objet qui contient les informations nécessaire
            ''' pour sérializer une instance de la classe.</param>
            ''' <param name="context">Objet contenant les informations sur la source
            ''' ou la destination de la sérialization.</param>
            ''' 
            Private Sub New(info As SerializationInfo, context As StreamingContext)

                MyBase.New(info, context)

            End Sub

            ''' <summary>
            ''' Sérializer les données de ce dictionnary dans un SerializationInfo
            ''' </summary>
            ''' <param name="info">Objet qui contient les informations nécessaire
            ''' pour sérializer une instance de la classe.</param>
            ''' <param name="context">Objet contenant les informations sur la source
            ''' ou la destination de la sérialization.</param>
            ''' 
            <Security.SecurityCritical()>
            Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)

                MyBase.GetObjectData(info, context)

            End Sub

#End Region

#Region " Public method(s) "

            ''' <summary>
            ''' Charge les données utilisées pour alimenter le dictionary
            ''' </summary>
            ''' <returns>Collection des données utilisées pour alimenter le
            ''' dictionary.</returns>
            ''' 
            Public Shared Function Load() As OrganismeDictionary

                ' The dictionary is rebuilt from the collection. Its content is only as fresh as
                ' what OrganismeCollection.Load returns.
                Dim col As OrganismeCollection = OrganismeCollection.Load()
                Return New OrganismeDictionary(col)

            End Function

#End Region

        End Class

#End Region

#Region " Shared Fields "

        ''' <summary>
        ''' Se charge une fois pour toutes de demander à la classe OrganismeCollection
        ''' si le dictionary doit être rechargé ou non, en s'aidant de la gestion
        ''' d'invalidation de cache : LocalCache
        ''' </summary>
        ''' 
        Private Shared _DicRefOrganisme As OrganismeDictionary

#End Region

#Region " Public Shared Methods "

        ''' <summary>
        ''' Retourne l'instance de <see cref="Organisme"/> spécifiée dans la base de
        ''' données par le code passé en paramètre (<paramref name="codeOrganisme"/>)
        ''' </summary>
        ''' <param name="codeOrganisme">Code de l'organisme</param>
        ''' <returns>Instance de <see cref="Organisme"/> à partir du code</returns>
        ''' 
        Public Shared Function GetOrganisme(codeOrganisme As String) As Organisme

            ' A null or empty code returns Nothing without loading the dictionary.
            If String.IsNullOrEmpty(codeOrganisme) Then
                Return Nothing
            Else
                Dim org As Organisme = Nothing
                ' An unknown code returns Nothing instead of throwing. Callers must test the
                ' result.
                If Dictionary.TryGetValue(codeOrganisme, org) Then
                    Return org
                Else
                    Return Nothing
                End If
            End If

        End Function

        ''' <summary>
        ''' Indique si le code d'un organisme existe ou non dans la base de données.
        ''' </summary>
        ''' <param name="codeOrganisme">Code de l'organisme</param>
        ''' <returns>Indique si l'organisme existe dans la base de données.</returns>
        ''' 
        Public Shared Function OrganismeExists(codeOrganisme As String) As Boolean

            ' As in GetOrganisme, a null or empty code is answered without touching the cache.
            If String.IsNullOrEmpty(codeOrganisme) Then
                Return False
            End If

            Return Dictionary.ContainsKey(codeOrganisme)

        End Function

#End Region

#Region " Shared Methods "

        ''' <summary>
        ''' Invalide les données de dictionaire de cette classe.
        ''' </summary>
        ''' 
        Public Shared Sub ResetDictionary()

            ' Clearing the field only drops the reference. The reload happens lazily on the next
            ' access to Dictionary.
            _DicRefOrganisme = Nothing

        End Sub

#End Region

#Region " Shared Properties "

        ''' <summary>
        ''' Retourne le dictionary d'instances de <see cref="Organisme"/>.
        ''' </summary>
        ''' <returns>Retourne le dictionary d'instances de <see cref="Organisme"/></returns>
        ''' 
        Private Shared ReadOnly Property Dictionary() As OrganismeDictionary
            Get
                ' The first access after start-up or after ResetDictionary loads the whole list.
                ' Later calls reuse it until the next reset.
                If _DicRefOrganisme Is Nothing Then
                    _DicRefOrganisme = OrganismeDictionary.Load()
                End If
                Return _DicRefOrganisme
            End Get
        End Property

#End Region

#Region " Operators "

        ''' <summary>
        ''' Détermine si deux instances sont égales
        ''' </summary>
        ''' <param name="obj1">Première instance</param>
        ''' <param name="obj2">Deuxième Instance</param>
        ''' <returns>Valeur indiquant si les instances sont égales</returns>
        ''' 
        Public Shared Operator =(obj1 As Organisme, obj2 As Organisme) As Boolean

            If obj1 Is Nothing Then
                Return False
            Else
                ' A non-null left operand defers to Equals, so "=" compares by IdOrganisme only.
                Return obj1.Equals(obj2)
            End If

        End Operator

        ''' <summary>
        ''' Détermine si deux instances sont différentes
        ''' </summary>
        ''' <param name="obj1">Première instance</param>
        ''' <param name="obj2">Deuxième Instance</param>
        ''' <returns>Valeur indiquant si les instances sont différentes</returns>
        ''' 
        Public Shared Operator <>(obj1 As Organisme, obj2 As Organisme) As Boolean

            If obj1 Is Nothing Then
                Return True
            Else
                Return Not obj1.Equals(obj2)
            End If

        End Operator

        ''' <summary>
        ''' Détermine si la première instance est plus petite que la deuxième
        ''' </summary>
        ''' <param name="obj1">Première instance</param>
        ''' <param name="obj2">Deuxième Instance</param>
        ''' <returns>Valeur indiquant si la première instance est plus petite
        ''' que la deuxième. (-1)</returns>
        ''' 
        Public Shared Operator <(obj1 As Organisme, obj2 As Organisme) As Boolean

            If obj1 Is Nothing Then
                Return True
            Else
                ' With a non-null left operand, the ordering operators defer to CompareTo, which
                ' orders by LibelleLong. An ordering by id would need a separate comparer.
                Return obj1.CompareTo(obj2) < 0
            End If

        End Operator

        ''' <summary>
        ''' Détermine si la première instance est plus grande que la deuxième
        ''' </summary>
        ''' <param name="obj1">Première instance</param>
        ''' <param name="obj2">Deuxième Instance</param>
        ''' <returns>Valeur indiquant si la première instance est plus grande
        ''' que la deuxième. (1)</returns>
        ''' 
        Public Shared Operator >(obj1 As Organisme, obj2 As Organisme) As Boolean

            If obj1 Is Nothing Then
                Return False
            Else
                Return obj1.CompareTo(obj2) > 0
            End If

        End Operator

        ''' <summary>
        ''' Détermine si la première instance est plus petitte ou égale à la
        ''' deuxième.
        ''' </summary>
        ''' <param name="obj1">Première instance</param>
        ''' <param name="obj2">Deuxième Instance</param>
        ''' <returns>Valeur indiquant si la première instance est plus petitte
        ''' ou égale à la deuxième. (-1, 0)</returns>
        ''' 
        Public Shared Operator <=(obj1 As Organisme, obj2 As Organisme) As Boolean

            If obj1 Is Nothing Then
                Return True
            Else
                Return obj1.CompareTo(obj2) <= 0
            End If

        End Operator

        ''' <summary>
        ''' Détermine si la première instance est plus grande ou égale à la
        ''' deuxième.
        ''' </summary>
        ''' <param name="obj1">Première instance</param>
        ''' <param name="obj2">Deuxième Instance</param>
        ''' <returns>Valeur indiquant si la première instance est plus grande
        ''' ou égale à la deuxième. (0, 1)</returns>
        ''' 
        Public Shared Operator >=(obj1 As Organisme, obj2 As Organisme) As Boolean

            If obj1 Is Nothing Then
                Return obj2 Is Nothing
            Else
                Return obj1.CompareTo(obj2) >= 0
            End If

        End Operator

#End Region

    End Class

End Namespace
