' Loads typed collections of DocumentCircOC entities for one herd identifier. It runs one of two
' stored procedures through a BelterexDataWorker and fills the collection from the DataTable that
' comes back. The public Load overloads check their argument, reduce a Cheptel to its
' NumeroCheptel, and forward everything else unchanged. Overloads without dates call the herd-only
' procedure. Overloads with dates call the herd/period/mode procedure and pass "%" as the mode
' when none is given. Each load creates its own worker and empty collection, connects the optional
' handler before the query and disconnects it after the fill, so no state is shared between calls.
Option Explicit On
Option Infer Off
Option Strict On

Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core
Imports GallaTor.Data.SqlServer
Imports Lordaren.Belterex.Data

Namespace Belterex


#Region " Collection de 'DocumentCircOCCollection' "

    ''' <summary>
    ''' The constructors are private, so instances come only from NewInstance or the Load overloads.
    ''' Entities are stored and indexed by the generic base collection.
    ''' </summary>
    <Serializable()> Public NotInheritable Class DocumentCircOCCollection
        Inherits BaseDataEntityCollection(Of DocumentCircOC)

#Region " Methodes et constructeurs de la classe "

        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Deserialization constructor paired with GetObjectData. All state is restored by the base
        ''' collection, because this class declares no fields of its own.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Adds nothing to the base serialization. A field added to this class would have to be
        ''' written here and read back in the constructor above.
        ''' </summary>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Public Shared Function NewInstance() As DocumentCircOCCollection
            Return New DocumentCircOCCollection()
        End Function

        ''' <summary>
        ''' Wraps an existing sequence, such as a filtered query over another collection, by handing
        ''' it to the base InitializeCollection on a fresh empty instance.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of DocumentCircOC)) As DocumentCircOCCollection
            Dim objCollection As DocumentCircOCCollection = NewInstance()
            objCollection.InitializeCollection(queryResult)
            Return objCollection
        End Function

#End Region

#Region " Load & LoadFromxxx "

        ''' <summary>
        ''' The herd-only overloads all end in the two-argument InternalLoad. Nothing is passed as
        ''' the handler when the caller supplies none.
        ''' </summary>
        Public Shared Function Load(ByVal chept As Cheptel) As DocumentCircOCCollection
            If (chept Is Nothing) Then Throw New ArgumentNullException("chept")

            Return InternalLoad(chept.NumeroCheptel, Nothing)
        End Function

        Public Shared Function Load(ByVal chept As Cheptel, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As DocumentCircOCCollection
            If (chept Is Nothing) Then Throw New ArgumentNullException("chept")

            Return InternalLoad(chept.NumeroCheptel, handler)
        End Function

        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As DocumentCircOCCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")

            Return InternalLoad(numeroCheptel, Nothing)
        End Function

        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As DocumentCircOCCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")

            Return InternalLoad(numeroCheptel, handler)
        End Function

        Public Shared Function Load(ByVal chept As Cheptel, ByVal dtDeb As Date, ByVal dtFin As Date) As DocumentCircOCCollection
            If (chept Is Nothing) Then Throw New ArgumentNullException("chept")

            Return InternalLoad(chept.NumeroCheptel, dtDeb, dtFin, "%", Nothing)
        End Function

        Public Shared Function Load(ByVal chept As Cheptel, ByVal dtDeb As Date, ByVal dtFin As Date, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As DocumentCircOCCollection
            If (chept Is Nothing) Then Throw New ArgumentNullException("chept")

            Return InternalLoad(chept.NumeroCheptel, dtDeb, dtFin, "%", handler)
        End Function

        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtDeb As Date, ByVal dtFin As Date) As DocumentCircOCCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")

            Return InternalLoad(numeroCheptel, dtDeb, dtFin, "%", Nothing)
        End Function

        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtDeb As Date, ByVal dtFin As Date, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As DocumentCircOCCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")

            Return InternalLoad(numeroCheptel, dtDeb, dtFin, "%", handler)
        End Function

        ''' <summary>
        ''' The mode overloads forward modeSaisie as given. Only the Cheptel or identifier argument
        ''' is checked for Nothing.
        ''' </summary>
        Public Shared Function Load(ByVal chept As Cheptel, ByVal dtDeb As Date, ByVal dtFin As Date, ByVal modeSaisie As String) As DocumentCircOCCollection
            If (chept Is Nothing) Then Throw New ArgumentNullException("chept")

            Return InternalLoad(chept.NumeroCheptel, dtDeb, dtFin, modeSaisie, Nothing)
        End Function

        Public Shared Function Load(ByVal chept As Cheptel, ByVal dtDeb As Date, ByVal dtFin As Date, ByVal modeSaisie As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As DocumentCircOCCollection
            If (chept Is Nothing) Then Throw New ArgumentNullException("chept")

            Return InternalLoad(chept.NumeroCheptel, dtDeb, dtFin, modeSaisie, handler)
        End Function

        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtDeb As Date, ByVal dtFin As Date, ByVal modeSaisie As String) As DocumentCircOCCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")

            Return InternalLoad(numeroCheptel, dtDeb, dtFin, modeSaisie, Nothing)
        End Function

        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtDeb As Date, ByVal dtFin As Date, ByVal modeSaisie As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As DocumentCircOCCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")

            Return InternalLoad(numeroCheptel, dtDeb, dtFin, modeSaisie, handler)
        End Function

#End Region

#Region " Méthodes Shared ( InternalXXX ) "

        Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As DocumentCircOCCollection
            Dim dtw As BelterexDataWorker = BelterexDataWorker.NewInstance()

            Dim Rslt As DocumentCircOCCollection = NewInstance()
            ' Events are connected before GetDataTable and disconnected only after Fill, so the
            ' handler covers both the query and the filling of the collection. The same handler is
            ' also passed straight to GetDataTable.
            ConnectDataProcessingEvents(Rslt, dtw, handler)

            Dim dTable As DataTable = dtw.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_CIRC_Cheptel", _
                                                        New SqlParameter("@CpCheptelNot", numeroCheptel.CodePays), _
                                                        New SqlParameter("@CheptelNot", numeroCheptel.Numero))
            ' A Nothing table is returned to the caller as a Nothing collection, not as an empty
            ' one. An empty table still goes through Fill.
            If (dTable Is Nothing) Then
                Rslt = Nothing
            Else
                Rslt.Fill(True, dTable)
            End If

            DisconnectDataProcessingEvents(Rslt, dtw, handler)

            Return Rslt
        End Function

        Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtDeb As Date, ByVal dtFin As Date, ByVal modeSaisie As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As DocumentCircOCCollection
            Dim dtw As BelterexDataWorker = BelterexDataWorker.NewInstance()

            Dim Rslt As DocumentCircOCCollection = NewInstance()
            ConnectDataProcessingEvents(Rslt, dtw, handler)

            Dim dTable As DataTable = dtw.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_CIRC_CheptelPeriodeMode", _
                                                        New SqlParameter("@CpCheptelNot", numeroCheptel.CodePays), _
                                                        New SqlParameter("@CheptelNot", numeroCheptel.Numero), _
                                                        New SqlParameter("@DtDebutNotif", dtDeb), _
                                                        New SqlParameter("@DtFinNotif", dtFin), _
                                                        New SqlParameter("@ModeNotif", modeSaisie))
            If (dTable Is Nothing) Then
                Rslt = Nothing
            Else
                Rslt.Fill(True, dTable)
            End If

            DisconnectDataProcessingEvents(Rslt, dtw, handler)

            Return Rslt
        End Function

#End Region

    End Class

#End Region

End Namespace
