Imports Lordaren.InterServices.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer

Namespace Objets

    ''' <summary>
    ''' Collection of circulation document movements, created only through NewInstance or Load.
    ''' </summary>
    Public NotInheritable Class MvtDocCircCollection
        Inherits BaseUpdatableDataEntityCollection(Of MvtDocCirc)

#Region "Constructeurs"

        Private Sub New()
            MyBase.New()
        End Sub

#End Region

#Region "Implémentations génériques"

        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

        ''' <summary>
        ''' Crée et retourne une nouvelle instance de la classe
        ''' </summary>
        Public Shared Function NewInstance() As MvtDocCircCollection
            Return New MvtDocCircCollection
        End Function

        ''' <summary>
        ''' Crée et retourne une nouvelle instance initialisée de la classe
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of MvtDocCirc)) As MvtDocCircCollection
            Dim nu As MvtDocCircCollection = NewInstance()
            nu.InitializeCollection(queryResult)
            Return nu
        End Function

        ''' <summary>
        ''' Recharge en mémoire l'ensemble des mouvements de document de circulation
        ''' </summary>
        Public Shared Function Load() As MvtDocCircCollection
            Return InternalLoad(Nothing)
        End Function

        ''' <summary>
        ''' Recharge en mémoire l'ensemble des mouvements de document de circulation
        ''' </summary>
        Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtDocCircCollection
            Return InternalLoad(handler)
        End Function

        ''' <summary>
        ''' Recharge en mémoire l'ensemble des mouvements de document de circulation
        ''' </summary>
        Private Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtDocCircCollection
            Dim dbWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim knownCol As MvtDocCircCollection = NewInstance()
            ConnectDataProcessingEvents(knownCol, dbWorker, handler)

            Dim dTable As DataTable = dbWorker.GetDataTable(handler, CommandType.StoredProcedure,
                                                                                         "dbo.sp_getcol_MVT_DOC_CIRC")

            If dTable Is Nothing Then
                knownCol = Nothing
            Else
                knownCol.Fill(True, False, dTable)
            End If

            DisconnectDataProcessingEvents(knownCol, dbWorker, handler)
            Return knownCol
        End Function

#End Region

    End Class

End Namespace
