Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Entité métier sérialisable qui notifie les changements de ses propriétés. Elle se désigne
    ''' dans les messages par son type (<see cref="TypeEntiteMetier"/>) et son identité
    ''' (<see cref="IdentiteEntiteMetier"/>).
    ''' </summary>
    <Serializable()>
    Public MustInherit Class BaseEntity
        Inherits SerializableObject
        Implements INotifyPropertyChanged, INotifyPropertyChanging, IEntity

#Region " Evènements "
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

        ''' <summary>Levé quand <see cref="Selected"/> change.</summary>
        Public Event SelectedChanged As EventHandler

        ' Vrai pendant une notification qui ne modifie pas l'état de l'entité (chargement,
        ' synchronisation). Les collections s'en servent pour marquer leurs propres évènements.
        Private _IsNotifyingSilently As Boolean
#End Region

#Region " Constructeurs "
        Protected Sub New()
            MyBase.New()
            _ObjectId = Guid.NewGuid().ToString()
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region " Identifiant d'instance "
        ' Pas d'initialiseur : il s'exécuterait après la désérialisation faite par la base.
        Private _ObjectId As String

        ''' <summary>
        ''' Identifiant unique (Guid) de l'instance, gardé par ses copies : une copie modifiée
        ''' retrouve l'original dans une liste (voir BaseEntityCollection.FindObjectIndexByGuid).
        ''' </summary>
        Public ReadOnly Property ObjectId As String
            Get
                Return _ObjectId
            End Get
        End Property

        ''' <summary>
        ''' Donne à l'instance l'identifiant <paramref name="objectId"/> (celui de l'élément qu'elle
        ''' remplace dans une liste) et la renvoie.
        ''' </summary>
        Public Function ReplaceObjectId(ByVal objectId As Guid) As BaseEntity
            _ObjectId = objectId.ToString()
            Return Me
        End Function

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_ObjectId)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            MyBase.InternalDeserializeOwnedData(reader, context)
            _ObjectId = reader.ReadOptimizedString()
        End Sub
#End Region

#Region " Sélection et marque "
        ' Etat d'affichage, non sérialisé : une copie n'est ni sélectionnée ni marquée.
        <NonSerialized()>
        Private _Selected As Boolean
        <NonSerialized()>
        Private _Tag As Object

        ''' <summary>
        ''' Vrai quand l'utilisateur a choisi l'élément dans une liste (sans effet sur l'état par
        ''' rapport à la base).
        ''' </summary>
        Public Property Selected As Boolean
            Get
                Return _Selected
            End Get
            Set(ByVal value As Boolean)
                If _Selected = value Then Return
                _Selected = value
                RaisePropertyChangedSilently("Selected")
                RaiseEvent SelectedChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Donnée libre que le code appelant associe à l'instance (non sérialisée).
        ''' </summary>
        Public Property Tag As Object
            Get
                Return _Tag
            End Get
            Set(ByVal value As Object)
                _Tag = value
            End Set
        End Property
#End Region

#Region " Identité métier "
        ''' <summary>
        ''' Identité de l'instance sous forme de texte (clé métier).
        ''' </summary>
        Public MustOverride ReadOnly Property IdentiteEntiteMetier As String Implements IEntity.IdentiteEntiteMetier

        ''' <summary>
        ''' Nom du type d'entité pour les interfaces utilisateur.
        ''' </summary>
        Public MustOverride ReadOnly Property TypeEntiteMetier As String Implements IEntity.TypeEntiteMetier

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.CurrentCulture, "{0} {1}", TypeEntiteMetier, IdentiteEntiteMetier)
        End Function
#End Region

#Region " Notifications "
        ' Vrai quand les notifications de changement sont coupées (non sérialisé, faux par défaut).
        <NonSerialized()>
        Private _PropertyChangeEventsMuted As Boolean

        ''' <summary>
        ''' Faux coupe les évènements PropertyChanging et PropertyChanged (pendant un rechargement,
        ''' par exemple) ; vrai par défaut.
        ''' </summary>
        Public Property RaisePropertyChangeEvents As Boolean
            Get
                Return Not _PropertyChangeEventsMuted
            End Get
            Set(ByVal value As Boolean)
                _PropertyChangeEventsMuted = Not value
            End Set
        End Property

        Friend ReadOnly Property IsNotifyingSilently As Boolean
            Get
                Return _IsNotifyingSilently
            End Get
        End Property

        ''' <summary>
        ''' Lève PropertyChanging pour chaque nom donné, dans l'ordre.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanging(ByVal ParamArray propertyNames() As String)
            If propertyNames Is Nothing OrElse _PropertyChangeEventsMuted Then Return
            For Each name As String In propertyNames
                RaiseEvent PropertyChanging(Me, New PropertyChangingEventArgs(name))
                AfterPropertyChanging(name)
            Next
        End Sub

        ''' <summary>
        ''' Lève PropertyChanged pour chaque nom donné, dans l'ordre.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(ByVal ParamArray propertyNames() As String)
            If propertyNames Is Nothing OrElse _PropertyChangeEventsMuted Then Return
            For Each name As String In propertyNames
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
                AfterPropertyChanged(name)
            Next
        End Sub

        ''' <summary>
        ''' Appelée après l'annonce PropertyChanging de chaque propriété : une classe dérivée y
        ''' annonce les propriétés qui en dépendent.
        ''' </summary>
        Protected Overridable Sub AfterPropertyChanging(ByVal propName As String)
        End Sub

        ''' <summary>
        ''' Appelée après l'annonce PropertyChanged de chaque propriété (pendant de
        ''' <see cref="AfterPropertyChanging"/>).
        ''' </summary>
        Protected Overridable Sub AfterPropertyChanged(ByVal propName As String)
        End Sub

        ''' <summary>
        ''' Lève PropertyChanged en signalant aux collections que le changement ne vient pas
        ''' d'une saisie (les parents ne doivent pas se marquer modifiés).
        ''' </summary>
        Protected Sub RaisePropertyChangedSilently(ByVal ParamArray propertyNames() As String)
            Dim previous As Boolean = _IsNotifyingSilently
            _IsNotifyingSilently = True
            Try
                If propertyNames Is Nothing OrElse _PropertyChangeEventsMuted Then Return
                For Each name As String In propertyNames
                    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
                Next
            Finally
                _IsNotifyingSilently = previous
            End Try
        End Sub
#End Region

    End Class

End Namespace
