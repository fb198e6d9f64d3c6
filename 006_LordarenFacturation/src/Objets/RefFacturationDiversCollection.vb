' Loads the miscellaneous billing references for a given CodeRef and returns them as a collection.
' The plain Load overloads go through Load_Code, which reads the dbo.sp_getcol_REF_DIVERS result
' into a DataTable and fills a new collection from it. Data-processing events are attached around
' that read. The overloads taking a list of ValRef values go through Load_CodeFilter, which loads
' the full set through the nested dictionary, keyed by ValRef, and keeps only the requested
' entries. Several paths return Nothing instead of an empty collection, so callers must test for
' it.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Objets

    ''' <summary>
    ''' Every constructor is private, so instances come only from the shared NewInstance and Load
    ''' members.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class RefFacturationDiversCollection _
        : Inherits BaseDataEntityCollection(Of RefFacturationDivers)

#Region " Constructeurs "

        ''' <summary>
        ''' Initialise une nouvelle instance de la classe
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

#Region " Sérialisation "

        ''' <summary>
        ''' The deserialization constructor and GetObjectData below only hand over to the base
        ''' class, which restores and saves the stored entities.
        ''' </summary>
        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#End Region

#Region " NewInstance "

        ''' <summary>
        ''' Renvoie une nouvelle instance d'objet <see cref="RefFacturationDiversCollection"/>.
        ''' </summary>
        ''' <returns>
        ''' Un objet <see cref="RefFacturationDiversCollection"/>.
        ''' </returns>
        Public Shared Overloads Function NewInstance() As RefFacturationDiversCollection
            Return New RefFacturationDiversCollection()
        End Function

        ''' <summary>
        ''' Renvoie une nouvelle instance d'objet <see cref="RefFacturationDiversCollection"/> à partir
        ''' d'un résultat de requête.
        ''' </summary>
        ''' <param name="queryResult">Le résultat de requête contenant les objets
        ''' <see cref="RefFacturationDivers"/> à enregistrer dans l'objet <see cref="RefFacturationDiversCollection"/>.</param>
        ''' <returns>
        ''' Un objet <see cref="RefFacturationDiversCollection"/>.
        ''' </returns>
        Public Shared Overloads Function NewInstance(ByVal queryResult As IEnumerable(Of RefFacturationDivers)) As RefFacturationDiversCollection
            Dim _VirtualCollection As RefFacturationDiversCollection = NewInstance()
            _VirtualCollection.InitializeCollection(queryResult)
            Return _VirtualCollection
        End Function

#End Region

#Region " Load (Textes Lordaren) "

        ''' <summary>
        ''' Charge une collection de textes, checkboxes, etc. de la Lordaren
        ''' </summary>
        ''' <returns>Ref. divers.</returns>
        Public Shared Overloads Function Load(ByVal codeRef As String) As RefFacturationDiversCollection
            ' Passing Nothing as the handler loads without any progress callback.
            Return Load_Code(codeRef, Nothing)
        End Function

        ''' <summary>
        ''' Charge une collection de textes, checkboxes, etc. de la Lordaren
        ''' </summary>
        ''' <param name="handler">Le gestionnaire d'&#233;v&#233;nements &#224; utiliser pendant les op&#233;rations de chargement.</param>
        ''' <returns>Ref. divers.</returns>
        Public Shared Overloads Function Load( _
                ByVal codeRef As String, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
            ) As RefFacturationDiversCollection

            Return Load_Code(codeRef, handler)
        End Function

        Private Shared Function Load_Code( _
                ByVal codeRef As String, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
            ) As RefFacturationDiversCollection

            Dim _DataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim _VirtualCollection As RefFacturationDiversCollection = RefFacturationDiversCollection.NewInstance()

            ' Events are attached before GetDataTable, so that the handler is notified during the
            ' read itself and not only afterwards.
            ConnectDataProcessingEvents(_VirtualCollection, _DataWorker, handler)

            ' Lecture des données
            Dim _dTable As DataTable = _DataWorker.GetDataTable( _
                handler, _
                CommandType.StoredProcedure, _
                "dbo.sp_getcol_REF_DIVERS", _
                New SqlParameter("@CodeRef", codeRef))

            ' A missing table gives Nothing, not an empty collection; the nested dictionary's Load
            ' depends on this to return Nothing in turn.
            If (_dTable Is Nothing) Then
                _VirtualCollection = Nothing
            Else
                _VirtualCollection.Fill(True, _dTable)
            End If

            ' Detaches what was attached above, on both the Nothing path and the filled path.
            DisconnectDataProcessingEvents(_VirtualCollection, _DataWorker, handler)

            Return _VirtualCollection

        End Function

#End Region

#Region " Load (avec optimisation Dictionary) "

        Public Shared Overloads Function Load( _
                ByVal codeRef As String, _
                ByVal sOnlyValRef As IList(Of String) _
            ) As RefFacturationDiversCollection

            Return Load_CodeFilter(codeRef, Nothing, sOnlyValRef)
        End Function

        Public Shared Overloads Function Load( _
                ByVal codeRef As String, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                ByVal sOnlyValRef As IList(Of String) _
            ) As RefFacturationDiversCollection

            Return Load_CodeFilter(codeRef, handler, sOnlyValRef)
        End Function

        Private Shared Function Load_CodeFilter( _
                ByVal codeRef As String, _
                       ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                       ByVal sOnlyValRef As IList(Of String) _
        ) As RefFacturationDiversCollection

            ' Without a filter list, or with an empty one, the method returns Nothing without ever
            ' querying the database.
            If (sOnlyValRef Is Nothing) Then Return Nothing
            If (sOnlyValRef.Count = 0) Then Return Nothing

            ' The whole CodeRef is read once, and the filter is then applied in memory instead of
            ' in the stored procedure.
            Dim dic As RefFacturationDiversDictionary = RefFacturationDiversDictionary.Load(codeRef, handler)
            ' An empty dictionary also gives Nothing, because no filter value could match.
            If (dic Is Nothing OrElse dic.Count = 0) Then Return Nothing

            Dim col As New RefFacturationDiversCollection()
            ' The result follows the order of sOnlyValRef, not the database order. Values with no
            ' match are skipped. For example, the filter {"B", "X", "A"} against keys A and B
            ' yields B, then A.
            For Each val As String In sOnlyValRef
                If (dic.ContainsKey(val)) Then
                    col.Add(dic(val))
                End If
            Next

            ' The result can be an empty collection when no requested value matched, unlike the
            ' Nothing returns above.
            Return col

        End Function

#Region " Classe interne Dictionary "

        ''' <summary>
        ''' Indexes the references of one CodeRef by their ValRef, so each filter value is found
        ''' with a single key lookup.
        ''' </summary>
        <Serializable()> _
        Private NotInheritable Class RefFacturationDiversDictionary : Inherits Dictionary(Of String, RefFacturationDivers)

            Private Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal queryResult As IEnumerable(Of RefFacturationDivers))
                MyBase.New()
                ' Dictionary.Add throws when two entries share a ValRef, or when a ValRef is
                ' Nothing, so the whole filtered load fails in those cases.
                For Each val As RefFacturationDivers In queryResult
                    MyBase.Add(val.ValRef, val)
                Next
            End Sub

#Region " Sérialisation "

            ''' <summary>
            ''' The deserialization constructor hands the saved state to Dictionary, which restores
            ''' the key/value pairs.
            ''' </summary>
            Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
            End Sub

            <Security.SecurityCritical()> _
            Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

#End Region

            Public Shared Function Load( _
                    ByVal codeRef As String, _
                           ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                       ) As RefFacturationDiversDictionary

                ' Reuses the public unfiltered Load, so the handler also receives the events
                ' raised by the underlying read.
                Dim col As RefFacturationDiversCollection = RefFacturationDiversCollection.Load(codeRef, handler)
                ' Passes the Nothing on unchanged, which Load_CodeFilter then turns into its own
                ' Nothing result.
                If (col Is Nothing) Then Return Nothing
                Return New RefFacturationDiversDictionary(col)

            End Function

        End Class

#End Region

#End Region

    End Class

End Namespace
