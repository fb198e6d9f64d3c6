Imports System
Imports System.Data
Imports System.Runtime
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports System.Xml.Serialization

Imports System.Diagnostics.CodeAnalysis


Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports GallaTor.InputDataValidation

Imports Lordaren.Core.Data
Imports Lordaren.Core.Objets

Namespace Lordaren.InterServices.Objets
    ''' <summary>
    ''' Représente un DataEntity de type Lordaren pouvant être modifié par l'utilisateur et sauvegardé dans la BD.
    ''' </summary>
    ''' <remarks>La classe est serialisable, ce qui permet par exemple d'utiliser l'envoi
    ''' de paramètres par valeur en .NET remoting</remarks>
    <Serializable(), DebuggerStepThrough()> _
    Public MustInherit Class InterServicesLordarenUpdatableDataEntity
        Inherits BaseLordarenUpdatableDataEntity
        ''' <summary>
        ''' Constructeur par défaut.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Cette surcharge de constructeur est pour le cas où la règle de saisie est identique quel que soit
        ''' le type d'autorisation d'accès (Affichage, Ajout, Modification ou Suppression). Donc cette surcharge
        ''' va affecter la même règle de saisie pour tous les types d'autorisation d'accès.
        ''' </summary>
        Protected Sub New(ByVal regleAffichage As RegleAutorisationEntite, ByVal regleAjout As RegleAutorisationEntite, _
                          ByVal regleModification As RegleAutorisationEntite, ByVal regleSuppression As RegleAutorisationEntite)
            ' The four rules are passed to the base unchanged, in the order display, add, modify,
            ' delete.
            MyBase.New(regleAffichage, regleAjout, regleModification, regleSuppression)

        End Sub

        ''' <summary>
        ''' Constructeur utilisé lors de l'initialisation de la collection à partir d'une DataTable
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Constructeur utilisé lors de l'initialisation de la collection à partir d'une DataTable
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer, ByVal bNoDatastateChangeToPersistant As Boolean)
            ' bNoDatastateChangeToPersistant is forwarded as is; its effect is defined by the base
            ' class.
            MyBase.New(dRow, rowPosition, bNoDatastateChangeToPersistant)
        End Sub

        ''' <summary>
        ''' Constructeur requis pour la serialization / deserialization, typiquement en .NET remoting 
        ''' ou en session ASP.NET
        ''' </summary>
        ''' <remarks>Doit-être private, mais on est obligé de la mettre
        ''' protégé, sinon FXCop donne une erreur d'interopérabilité entre le .NET et le COM</remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Serializable derived classes must chain to this constructor so the base state is
            ' restored.
            MyBase.New(info, context)
        End Sub

#Region "DataEntity"
        ''' <summary>
        ''' Retourne le DBWorker approprié pour une mise à jour des données dans la BD.
        ''' </summary>
        Protected NotOverridable Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                ' NotOverridable, so every derived entity saves through the inter-services worker.
                ' Each read of this property calls NewInstance.
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property
#End Region
    End Class

    ''' <summary>
    ''' Représente un DataEntity pouvant être modifié par l'utilisateur et sauvegardé dans la BD, pour
    ''' un service d'inter-services.
    ''' </summary>
    ''' <remarks>La classe est serialisable, ce qui permet par exemple d'utiliser l'envoi
    ''' de paramètres par valeur en .NET remoting</remarks>
    <Serializable()> _
    Public MustInherit Class InterServicesUpdatableDataEntity
        Inherits GallaTor.Objets.Core.SqlServer.SqlServerUpdatableDataEntity
        ''' <summary>
        ''' Constructeur par défaut.
        ''' </summary>
        Protected Sub New()
            ' This base derives from SqlServerUpdatableDataEntity rather than
            ' BaseLordarenUpdatableDataEntity, so it offers no constructor taking access rules.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur utilisé lors de l'initialisation de la collection à partir d'une DataTable
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Constructeur utilisé lors de l'initialisation de la collection à partir d'une DataTable
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer, ByVal bNoDatastateChangeToPersistant As Boolean)
            MyBase.New(dRow, rowPosition, bNoDatastateChangeToPersistant)
        End Sub

        ''' <summary>
        ''' Constructeur requis pour la serialization / deserialization, typiquement en .NET remoting 
        ''' ou en session ASP.NET
        ''' </summary>
        ''' <remarks>Doit-être private, mais on est obligé de la mettre
        ''' protégé, sinon FXCop donne une erreur d'interopérabilité entre le .NET et le COM</remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#Region "DataEntity"
        ''' <summary>
        ''' Retourne le DBWorker approprié pour une mise à jour des données dans la BD.
        ''' </summary>
        Protected NotOverridable Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                ' This is the same worker as the Lordaren variant, so both kinds of entity are
                ' saved through one path.
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property
#End Region
    End Class
End Namespace
