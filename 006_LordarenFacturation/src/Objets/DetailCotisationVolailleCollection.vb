#Region " Option Statements "

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region " Imports "

Imports System
Imports System.Runtime.Serialization
Imports Microsoft.Data.SqlClient
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data

#End Region

Namespace Objets

    ''' <summary>
    ''' <para>Collection de détail de cotisation volaille.</para>
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class DetailCotisationVolailleCollection
        Inherits BaseUpdatableDataEntityCollection(Of DetailCotisationVolaille)

#Region " Fields "

        ''' <summary>
        ''' Quantité de couple Caisse.
        ''' </summary>
        Private _QuantiteCaisseCoupDur As Decimal

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Constructeur.
        ''' </summary>
        Private Sub New()

            ' Instances are built only through NewInstance and Load.
            MyBase.New()

        End Sub

#End Region

#Region " Overridable Properties "

        ''' <summary>
        ''' Retourne le <see cref="DBWorker"/> utilisé par la collection pour alimenter la source de données
        ''' </summary>
        ''' <value></value>
        ''' <returns>Une instance de <see cref="DBWorker"/></returns>
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

#End Region

#Region " Serialization "

        ''' <summary>
        ''' Constructeur de désérialisation, non utilisé mais requis par l'interface <see cref="ISerializable"/>
        ''' </summary>
        ''' <param name="info">Instance de travail de sérialisation</param>
        ''' <param name="context">Contexte de sérialisation</param>
        ''' <remarks>Le constructeur doit être <c>Private</c> pour les classes finales (sealed), ou <c>Protected</c> sinon</remarks>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)
            For Each entry As SerializationEntry In info
                If entry.Name = "_QuantiteCaisseCoupDur" Then
                    Me._QuantiteCaisseCoupDur = Convert.ToDecimal(entry.Value)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Génère les données de sérialisation de la collection
        ''' </summary>
        ''' <param name="info">Instance de travail de sérialisation</param>
        ''' <param name="context">Contexte de sérialisation</param>
        ''' <remarks>Ne pas oublier d'appeler la méthode <c>MyBase.GetObjectData</c> en tout début si la collection hérite d'une autre collection</remarks>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)
            info.AddValue("_QuantiteCaisseCoupDur", Me._QuantiteCaisseCoupDur)

        End Sub

#End Region

#Region " Business Properties "

        ''' <summary>
        ''' Quantité de couple Caisse.
        ''' </summary>
        Public Property QuantiteCaisseCoupDur() As Decimal
            Get
                ' This value is not loaded from the stored procedure. It is serialized by
                ' GetObjectData.
                Return Me._QuantiteCaisseCoupDur
            End Get
            Set(ByVal value As Decimal)
                ' Setting the value raises no change notification.
                Me._QuantiteCaisseCoupDur = value
            End Set
        End Property

#End Region

#Region " Shared Methods "

        ''' <summary>
        ''' Retourne une instance de travail depuis la base de données
        ''' </summary>
        ''' <returns>Une nouvelle instance de la classe <see cref="DetailCotisationVolailleCollection"/></returns>
        Public Shared Function NewInstance() As DetailCotisationVolailleCollection
            Return New DetailCotisationVolailleCollection()
        End Function

        ''' <summary>
        ''' Retourne une instance de travail depuis la base de données
        ''' </summary>
        ''' <param name="queryResult">L'interface de requêtage utilisée pour remplir la collection</param>
        ''' <returns>Une nouvelle instance de la classe <see cref="DetailCotisationVolailleCollection"/></returns>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of DetailCotisationVolaille)) As DetailCotisationVolailleCollection

            ' The collection is filled from the given sequence with no database access.
            Dim element As DetailCotisationVolailleCollection = DetailCotisationVolailleCollection.NewInstance()
            element.InitializeCollection(queryResult)
            Return element

        End Function

        ''' <summary>
        ''' Charger une collection
        ''' </summary>
        ''' <param name="cdCotisation">Code de la cotisation</param>
        ''' <returns>Une instance de <see cref="DetailCotisationVolailleCollection"/></returns>
        Public Shared Function Load(ByVal cdCotisation As Int32) As DetailCotisationVolailleCollection

            Return DetailCotisationVolailleCollection.LoadCotisation(cdCotisation, Nothing)

        End Function

        ''' <summary>
        ''' Charger une collection
        ''' </summary>
        ''' <param name="cdCotisation">Code de la cotisation</param>
        ''' <param name="handler">Instance de <see cref="EventHandler(Of DataProcessingEventArgs)"/></param>
        ''' <returns>Une instance de <see cref="DetailCotisationVolailleCollection"/></returns>
        Public Shared Function Load(ByVal cdCotisation As Int32, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As DetailCotisationVolailleCollection

            Return DetailCotisationVolailleCollection.LoadCotisation(cdCotisation, handler)

        End Function

        ''' <summary>
        ''' Charger une collection avec un gestionnaire d'événement
        ''' </summary>
        ''' <param name="cdCotisation">Code de la cotisation</param>
        ''' <param name="handler">Instance de <see cref="EventHandler(Of DataProcessingEventArgs)"/></param>
        ''' <returns>VUne instance de <see cref="DetailCotisationVolailleCollection"/></returns>
        Private Shared Function LoadCotisation(ByVal cdCotisation As Int32, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As DetailCotisationVolailleCollection

            ' cdCotisation is not checked, so 0 is sent to the stored procedure unchanged.
            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

            ' Declare the return variable of the function.
            Dim element As DetailCotisationVolailleCollection = DetailCotisationVolailleCollection.NewInstance()
            ' The handler is connected before the query so it receives the processing events of
            ' both the read and the fill.
            BaseDataEntityCollection(Of DetailCotisationVolaille).ConnectDataProcessingEvents(element, worker, handler)
            Dim dTable As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_COMPL_COTISATION_VOLAILLES", _
                                                          New SqlParameter("@CdComplCotisation", cdCotisation))
            ' A missing table makes the method return Nothing rather than an empty collection, so
            ' callers must test the result.
            If (dTable Is Nothing) Then
                element = Nothing
            Else
                ' Clears the collection first and skips validation on load.
                element.Fill(True, False, dTable)
            End If
            ' This line also runs when element was set to Nothing above.
            BaseDataEntityCollection(Of DetailCotisationVolaille).DisconnectDataProcessingEvents(element, worker, handler)
            Return element

        End Function

#End Region

    End Class

End Namespace
