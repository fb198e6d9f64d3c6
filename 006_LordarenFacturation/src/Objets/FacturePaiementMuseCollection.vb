' Loads collections of Muse title payment invoices from the database through three query paths: by
' year and organisme, by comptabilite, or by a single TitreMuse. Each public Load or LoadTitres
' overload only forwards to a private loader, passing Nothing when no DataProcessingEventArgs
' handler is given. Every loader follows the same order: check arguments, create an InterServices
' data worker and an empty collection, attach the handler, ask FactureCollection for a DataTable,
' fill the collection from it, then detach the handler. A missing DataTable makes the loader
' return Nothing instead of an empty collection.
Imports System.Data.SqlClient
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.Sql

Namespace Objets
    ''' <summary>
    ''' Collection de factures pour paiement des titres (via Muse)
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
     Public NotInheritable Class FacturePaiementMuseCollection : Inherits BaseUpdatableDataEntityCollection(Of FacturePaiementMuse)

        ''' <summary>
        ''' Private, so callers outside the class get instances only through NewInstance, the
        ''' loaders or deserialization.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Returns a new InterServices worker on each read, the same kind of worker the loaders
        ''' create for reading.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker As GallaTor.Data.DBWorker
            Get
                Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            End Get
        End Property

        ''' <summary>
        ''' This is the special constructor for deserialization, invoqued by the .NET runtime
        ''' </summary>
        ''' <param name="info">A SerializationInfo containing the serialized object data</param>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Invoke the base class deserialization constructor
            MyBase.New(info, context)
        End Sub


        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Public Shared Shadows Function NewInstance() As FacturePaiementMuseCollection
            Return New FacturePaiementMuseCollection
        End Function

        ''' <summary>
        ''' Wraps an existing sequence of invoices, for example a query result, in a new collection
        ''' instead of reading from the database.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of FacturePaiementMuse)) As FacturePaiementMuseCollection
            Dim c As FacturePaiementMuseCollection = NewInstance()
            c.InitializeCollection(queryResult)

            Return c
        End Function


        ''' <summary>
        ''' Without a handler no one is notified during the load; the result is the same as calling
        ''' the handler overload with Nothing.
        ''' </summary>
        Public Shared Shadows Function Load( _
                ByVal an As Annee, _
                ByVal orga As Lordaren.InterServices.Objets.Organisme, _
                ByVal paye As TriState _
                ) As FacturePaiementMuseCollection
            Return Load_Query(an, orga, paye, Nothing)
        End Function

        Public Shared Shadows Function Load( _
                ByVal an As Annee, _
                ByVal orga As Lordaren.InterServices.Objets.Organisme, _
                ByVal paye As TriState, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                ) As FacturePaiementMuseCollection

            Return Load_Query(an, orga, paye, handler)
        End Function


        ''' <summary>
        ''' Selects invoices by comptabilite rather than by year and organisme; paye is passed
        ''' unchanged to the query.
        ''' </summary>
        Public Shared Shadows Function LoadTitres( _
                ByVal compta As InterServices.Objets.Comptabilite, _
                ByVal paye As TriState _
                ) As FacturePaiementMuseCollection
            Return Load_Query(compta, paye, Nothing)
        End Function

        Public Shared Shadows Function LoadTitres( _
                ByVal compta As InterServices.Objets.Comptabilite, _
                ByVal paye As TriState, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                ) As FacturePaiementMuseCollection

            Return Load_Query(compta, paye, handler)
        End Function


        ''' <summary>
        ''' Loads the invoices attached to one Muse title; see LoadTitreMuse for the Nothing cases.
        ''' </summary>
        Public Shared Shadows Function Load(ByVal tit As TitreMuse) As FacturePaiementMuseCollection
            Return LoadTitreMuse(tit, Nothing)
        End Function

        Public Shared Shadows Function Load( _
                ByVal tit As TitreMuse, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                ) As FacturePaiementMuseCollection

            Return LoadTitreMuse(tit, handler)
        End Function


        Private Shared Shadows Function Load_Query( _
                ByVal an As Annee, _
                ByVal orga As Lordaren.InterServices.Objets.Organisme, _
                ByVal paye As TriState, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                ) As FacturePaiementMuseCollection

            ' Both arguments are checked before any worker is created, so a bad call throws
            ' without touching the database; paye is not checked.
            If (an Is Nothing) Then
                Throw (New ArgumentNullException("an"))
            End If

            If (orga Is Nothing) Then
                Throw (New ArgumentNullException("orga"))
            End If

            Dim w As DBWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            Dim c As FacturePaiementMuseCollection = FacturePaiementMuseCollection.NewInstance
            ' Attaches the handler to both the collection and the worker for the length of the
            ' load; the matching DisconnectDataProcessingEvents call further down detaches it.
            BaseDataEntityCollection(Of FacturePaiementMuse).ConnectDataProcessingEvents(c, w, handler)

            ' The year, organisme and paye filters are applied by FactureCollection, which also
            ' reports through the same worker and handler.
            Dim dt As DataTable = FactureCollection.LoadTitresQueryDataTable(an, orga, paye, w, handler)

            If (dt Is Nothing) Then
                c = Nothing
            Else
                ' Raises the loading event but turns off change dispatch while the rows are added,
                ' so listeners are not notified once for each invoice.
                c.Fill( _
                    fireLoadingEvent:=True, _
                    dispatchEventChanged:=False, _
                    data:=dt _
                    )
            End If

            ' Runs in both branches, so the handler is detached even when no data was returned.
            BaseDataEntityCollection(Of FacturePaiementMuse).DisconnectDataProcessingEvents(c, w, handler)

            Return c
        End Function

        Private Shared Shadows Function Load_Query( _
                ByVal compta As InterServices.Objets.Comptabilite, _
                ByVal paye As TriState, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                ) As FacturePaiementMuseCollection

            ' Same sequence as the year and organisme loader; only the query used to build the
            ' DataTable differs.
            If (compta Is Nothing) Then
                Throw (New ArgumentNullException("compta"))
            End If

            Dim w As DBWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            Dim c As FacturePaiementMuseCollection = FacturePaiementMuseCollection.NewInstance
            BaseDataEntityCollection(Of FacturePaiementMuse).ConnectDataProcessingEvents(c, w, handler)

            Dim dt As DataTable = FactureCollection.LoadTitresQueryDataTable(compta, paye, w, handler)

            If (dt Is Nothing) Then
                c = Nothing
            Else
                c.Fill( _
                    fireLoadingEvent:=True, _
                    dispatchEventChanged:=False, _
                    data:=dt _
                    )
            End If

            BaseDataEntityCollection(Of FacturePaiementMuse).DisconnectDataProcessingEvents(c, w, handler)

            Return c
        End Function


        Private Shared Shadows Function LoadTitreMuse(ByVal tit As TitreMuse, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FacturePaiementMuseCollection
            If (tit Is Nothing) Then
                Throw (New ArgumentNullException("tit"))
            End If

            ' A non-positive title ID returns Nothing at once, with no worker, no query and no
            ' event wiring; a null title throws instead.
            If (tit.IdMuseTitre <= 0) Then
                Return Nothing
            End If

            Dim w As DBWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            Dim c As FacturePaiementMuseCollection = FacturePaiementMuseCollection.NewInstance
            BaseDataEntityCollection(Of FacturePaiementMuse).ConnectDataProcessingEvents(c, w, handler)

            ' The DataTable is built from the title itself; with an ID of 5, for example, the
            ' query runs, and a result of Nothing makes the method return Nothing.
            Dim dt As DataTable = FactureCollection.LoadTitreMuseDataTable(w, tit, handler)

            If (dt Is Nothing) Then
                c = Nothing
            Else
                c.Fill( _
                    fireLoadingEvent:=True, _
                    dispatchEventChanged:=False, _
                    data:=dt _
                    )
            End If

            BaseDataEntityCollection(Of FacturePaiementMuse).DisconnectDataProcessingEvents(c, w, handler)

            Return c
        End Function

    End Class
End Namespace
