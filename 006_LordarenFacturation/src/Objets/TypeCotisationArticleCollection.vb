' Holds the articles of one cotisation type and answers yes/no questions about them. Each question
' scans Items for a given CodeModeDecompte code or article flag. Both constructors are private, so
' instances come only from the shared NewInstance and Load functions. Load first checks the type.
' It then creates an empty collection and a fresh InterServicesDataWorker, and attaches the
' optional progress handler to both. Next it runs a stored procedure keyed on IdTypeCotisation and
' fills the collection from the returned DataTable, then detaches the handler. The N10 and R2
' electronic loop flags differ from the rest: they add up weighted codes and need an exact total,
' not a single match.
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports GallaTor.Data
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Security

Namespace Objets
    ''' <summary>
    ''' Marked Serializable, and it has a serialization constructor plus a GetObjectData override,
    ''' so the collection can be serialized as a whole.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class TypeCotisationArticleCollection
        Inherits BaseUpdatableDataEntityCollection(Of TypeCotisationArticle)

#Region "Constructeurs d'instance"
        ''' <summary>
        ''' Private, so code outside this class must go through NewInstance or Load to get an
        ''' instance.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Called by the serialization runtime when rebuilding an instance; it only hands the
        ''' stored state to the base collection.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region "Membres d'interface ISerializable"

        ''' <summary>
        ''' The override adds no state of its own and only delegates, so all serialized content is
        ''' whatever the base collection writes.
        ''' </summary>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region


#Region "CAMPAGNE "
        ''' <summary>
        ''' True as soon as any article carries either of two codes, "LBRE" or "SQRE". An empty
        ''' collection gives False.
        ''' </summary>
        Public ReadOnly Property HasRemiseNotificationElectronique As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    ' The two codes are tested separately, so either one alone is enough to end
                    ' the scan.
                    If cotisArticle.CodeModeDecompte = "LBRE" Then
                        Return True
                    End If
                    If cotisArticle.CodeModeDecompte = "SQRE" Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' This and the single-code flags below share one pattern: stop at the first article whose
        ''' CodeModeDecompte equals the code, else False. An empty collection always yields False.
        ''' </summary>
        Public ReadOnly Property HasRemboursementBouclesN98 As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "REBO" Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property
        Public ReadOnly Property HasForfaitNotificationElectronique As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "FIEL" Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property HasCotisationCpb As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "FICP" Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property HasDocumentCirculationOC As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "DOOC" Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property HasForfaitElevageVolaille As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "FIVO" Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property HasDetailVolaille As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "CVOV" Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Weighted count rather than a simple match: "BN10" adds 2, while "N10H" and "N10F" each
        ''' add 1. Only a total of exactly 2 gives True.
        ''' </summary>
        Public ReadOnly Property HasFactBouclesN10 As Boolean
            Get
                ' The counter is reset on every read of the property, so the result depends only
                ' on the current Items.
                Dim cpt As Integer = 0
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "BN10" Then
                        ' Worked cases: one "BN10" alone gives 2, True. One "N10H" plus one "N10F"
                        ' gives 2, True. "BN10" with "N10H" gives 3, False. A lone "N10F" gives 1,
                        ' False. Two "BN10" articles give 4, False.
                        cpt += 2
                    End If
                    If cotisArticle.CodeModeDecompte = "N10H" Then
                        cpt += 1
                    End If
                    If cotisArticle.CodeModeDecompte = "N10F" Then
                        cpt += 1
                    End If
                Next
                ' The test is equality, not "at least", so any extra matching article beyond the
                ' total of 2 turns the result to False.
                If cpt = 2 Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Same weighting scheme as HasFactBouclesN10, with "BR2E" worth 2 and "R2EH" and "R2EF"
        ''' worth 1 each.
        ''' </summary>
        Public ReadOnly Property HasFactBouclesR2Elec As Boolean
            Get
                Dim cpt As Integer = 0
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "BR2E" Then
                        cpt += 2
                    End If
                    If cotisArticle.CodeModeDecompte = "R2EH" Then
                        cpt += 1
                    End If
                    If cotisArticle.CodeModeDecompte = "R2EF" Then
                        cpt += 1
                    End If
                Next
                ' Example: "R2EH" plus "R2EF" gives 2, True; "BR2E" plus "R2EF" gives 3, False.
                If cpt = 2 Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        Public ReadOnly Property HasFactCaisseCoupDurVolailles As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "CDVO" Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property HasFactMouvements As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "SMVT" Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property HasFactBouclesNaisBovin As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "BNAI" Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property


        Public ReadOnly Property HasFactBouclesR2 As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "BREB" Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property HasFactBouclesN98 As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "BN98" Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property HasFactBouclesR2Conv As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "BR2C" Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property HasFactVeauxCPB As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.CodeModeDecompte = "VXCP" Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Checks the boolean Facultatif flag on each article instead of a code; True if at least
        ''' one article has it.
        ''' </summary>
        Public ReadOnly Property HasArticleFacultatif As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.Facultatif Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' True if at least one article has FacultatifActiveDefaut set. It does not require that
        ''' article to also be Facultatif.
        ''' </summary>
        Public ReadOnly Property HasArticleFacultatifActiveDefaut As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.FacultatifActiveDefaut Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property


        ''' <summary>
        ''' Relies on each article's own ModeDecompteEstCvo property, not on a code compared here.
        ''' </summary>
        Public ReadOnly Property HasArticleCie As Boolean
            Get
                For Each cotisArticle As TypeCotisationArticle In Items
                    If cotisArticle.ModeDecompteEstCvo Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property
#End Region

#Region "Membres de BaseDataEntityCollection"

        ''' <summary>
        ''' Each read of this property creates a new InterServicesDataWorker through NewInstance.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property
#End Region

#Region "NewInstance"
        ''' <summary>
        ''' Shadows the base factory so callers get this concrete type; the result is empty.
        ''' </summary>
        Public Shared Shadows Function NewInstance() As TypeCotisationArticleCollection
            Return New TypeCotisationArticleCollection
        End Function

        ''' <summary>
        ''' Builds an empty collection and then fills it from an in-memory sequence, such as a LINQ
        ''' query result, through InitializeCollection; no database access happens.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As System.Collections.Generic.IEnumerable(Of TypeCotisationArticle)) As TypeCotisationArticleCollection
            Dim col As TypeCotisationArticleCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function
#End Region

#Region "LOAD"
        ''' <summary>
        ''' Convenience overload without a progress handler; it passes Nothing as the handler.
        ''' </summary>
        Public Shared Overloads Function Load(ByVal typeCotis As TypeCotisation) As TypeCotisationArticleCollection
            Return LoadTypeCot(typeCotis, Nothing)
        End Function

        Public Shared Overloads Function Load(ByVal typeCotis As TypeCotisation, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationArticleCollection
            Return LoadTypeCot(typeCotis, handler)
        End Function

        ''' <summary>
        ''' Returns Nothing in two cases: the type has no positive IdTypeCotisation, or the worker
        ''' returns no DataTable. Callers must test the result before using it.
        ''' </summary>
        Private Shared Function LoadTypeCot(ByVal typeCotis As TypeCotisation, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationArticleCollection
            ' A missing type is a caller error and raises ArgumentNullException; an unsaved or
            ' invalid id is not an error and only gives Nothing.
            If typeCotis Is Nothing Then Throw New ArgumentNullException("typeCotis")

            ' This early return happens before any worker is created or any handler is attached,
            ' so nothing needs detaching on this path.
            If typeCotis.IdTypeCotisation <= 0 Then Return Nothing
            Dim typeCotisArtWkr As InterServicesDataWorker = InterServicesDataWorker.NewInstance

            Dim col As TypeCotisationArticleCollection = NewInstance()
            ' The handler is attached before the query so that progress events raised during the
            ' read and the fill reach the caller.
            BaseDataEntityCollection(Of TypeCotisationArticle).ConnectDataProcessingEvents(col, typeCotisArtWkr, handler)
            ' The only parameter is @CdTypeCotisation, set from the type's IdTypeCotisation. The
            ' same handler is also passed straight to GetDataTable.
            Dim dt As DataTable = typeCotisArtWkr.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_TYPE_COTIS_ARTICLES", New Microsoft.Data.SqlClient.SqlParameter("@CdTypeCotisation", typeCotis.IdTypeCotisation))
            ' A Nothing table is treated as a failed load; the collection variable is set to
            ' Nothing instead of returning an empty collection.
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, False, dt)
            End If

            ' Detaching uses the same worker and handler as attaching; in the failed-load case col
            ' is already Nothing at this point.
            BaseDataEntityCollection(Of TypeCotisationArticle).DisconnectDataProcessingEvents(col, typeCotisArtWkr, handler)

            Return col
        End Function
#End Region

    End Class
End Namespace
