Option Explicit On
Option Infer Off
Option Strict On

Imports System.Data
Imports Microsoft.Data.SqlClient
Imports GallaTor.Data.SqlServer.SqlServerWorker

Imports Lordaren.Core.Extensions
Imports Lordaren.Elevage.Data

Namespace Elevage.Objets.References

    ''' <summary>
    ''' Représente une collection de catégories d'effectif de la base
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class CategorieEffectifCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of CategorieEffectif)

#Region "Constructeurs"

        ''' <summary>
        ''' Constructeur privé (pour le moment) décorant la classe de base
        ''' </summary>
        Private Sub New()
            ' Private so that instances are only obtained through NewInstance and Load.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur privé de SerialisationInfo
        ''' </summary>
        ''' <param name="info">Le magasin d'informations de sérialisation</param>
        ''' <param name="context">Le contexte de sérailisation</param>
        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region "Sérialization"
        ''' <summary>
        ''' Procède à la sérialisation de l'objet
        ''' </summary>
        ''' <param name="info">Le magasin d'informations de sérialisation</param>
        ''' <param name="context">Le contexte de sérailisation</param>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region "Fabriques"

        ''' <summary>
        ''' Crée une nouvelle instance de la collection
        ''' </summary>
        ''' <returns>La collection créée</returns>
        Public Overloads Shared Function NewInstance() As CategorieEffectifCollection
            Return New CategorieEffectifCollection
        End Function

        ''' <summary>
        ''' Crée une nouvelle instance de la collection peuplée avec le contenu du tableau
        ''' </summary>
        ''' <param name="queryResult">Le résultat de requête à charger dans la collection</param>
        ''' <returns>La collection créée</returns>
        Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of CategorieEffectif)) As CategorieEffectifCollection
            ' Fills the collection from the given sequence; no stored procedure is called here.
            Dim ec As CategorieEffectifCollection = NewInstance()
            ec.InitializeCollection(queryResult)
            Return ec
        End Function

        ''' <summary>
        ''' Initialise une nouvelle collection
        ''' </summary>
        ''' <returns>La collection créée et initialisée</returns>
        Public Overloads Shared Function Load() As CategorieEffectifCollection
            ' No mode filter: every category in the reference table is returned.
            Return InternalLoad(Nothing)
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <param name="handler">L'évènement à gérer</param>
        ''' <returns>La collection créée et initialisée</returns>
        Public Overloads Shared Function Load(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CategorieEffectifCollection
            Return InternalLoad(handler)
        End Function

        ''' <summary>
        ''' Initialise une nouvelle collection
        ''' </summary>
        ''' <returns>La collection créée et initialisée</returns>
        Public Overloads Shared Function Load(ByVal mode As ModeExtractionEffectif) As CategorieEffectifCollection
            Return InternalLoad(mode, Nothing)
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <param name="handler">L'évènement à gérer</param>
        ''' <returns>La collection créée et initialisée</returns>
        Public Overloads Shared Function Load(ByVal mode As ModeExtractionEffectif,
                                              ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CategorieEffectifCollection
            Return InternalLoad(mode, handler)
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <param name="handler">L'évènement à gérer</param>
        ''' <returns>La collection créée et initialisée</returns>
        Private Overloads Shared Function InternalLoad(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CategorieEffectifCollection
            Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim categories As CategorieEffectifCollection = NewInstance()

            ' Events are attached before the read so the handler follows the processing of this
            ' load, and they are detached once it is done.
            ConnectDataProcessingEvents(categories, dw, handler)
            ' The unfiltered list comes from a stored procedure, so its row order is set by that
            ' procedure, not here.
            Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "ref.sp_getcol_EFF_CATEGORIE")

            ' A missing table yields Nothing rather than an empty collection, so callers must test
            ' for Nothing to tell a failed read from a category list that is simply empty.
            If (dt Is Nothing) Then
                categories = Nothing
            Else
                categories.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(categories, dw, handler)
            Return categories
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <param name="mode">Le mode d'extraction concerné</param>
        ''' <param name="handler">L'évènement à gérer</param>
        ''' <returns>La collection créée et initialisée</returns>
        ''' <exception cref="System.ArgumentNullException">Si <paramref name="mode"/> est null</exception>
        Private Overloads Shared Function InternalLoad(ByVal mode As ModeExtractionEffectif,
                                                      ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CategorieEffectifCollection
            ' The mode is required here; a load without a filter goes through the overload that
            ' takes no mode.
            If (mode Is Nothing) Then Throw New ArgumentNullException("mode")

            Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim categories As CategorieEffectifCollection = NewInstance()

            ConnectDataProcessingEvents(categories, dw, handler)

            ' The sort order is set by this query: by sex, then by the cow flag, then by ascending
            ' age start. Categories of one sex therefore come grouped and in age order. The mode
            ' value is sent as a parameter, not concatenated into the text.
            Dim dt As DataTable = dw.GetDataTable(handler, CommandType.Text,
                                                  "SELECT * FROM ref.EFF_CATEGORIE WHERE CdModeExtraction=@CdModeExtraction ORDER BY Sexe ASC, EstVache ASC, LimiteAgeDebut ASC",
                                                  New SqlParameter("@CdModeExtraction", mode.IdModeExtraction))

            If dt Is Nothing Then
                categories = Nothing
            Else
                categories.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(categories, dw, handler)
            Return categories
        End Function

#End Region

    End Class

End Namespace
