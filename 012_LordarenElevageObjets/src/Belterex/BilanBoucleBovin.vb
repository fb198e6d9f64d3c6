Imports GallaTor.Extensions
Imports Microsoft.Data.SqlClient

Namespace Belterex

    ''' <summary>
    ''' Réprésente un tableau de bilan pour les boucles bovines
    ''' </summary>
    <Serializable()>
    Public Class BilanBoucleBovin
        Inherits GallaTor.Objets.Core.DataEntity
        Implements GallaTor.Objets.Core.ICopyable(Of BilanBoucleBovin)

#Region " Déclaration(s) "
        Private _Cheptel As IdentifiantCheptel
        Private _TypBou As String
        Private _NbBoucles As Integer
        Private _Electro As String
#End Region

#Region " Constructeur(s) "
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region " Serialization "
        <Security.SecurityCritical()>
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context) ' S'assure au minimum que le schéma de sérialisation change lors d'une mise à jour de ce niveau d'héritage

            ' The write order here must match the read order in InternalDeserializeOwnedData
            ' exactly. Adding, removing or reordering a field changes the stream layout, and data
            ' written before the change can no longer be read back.
            writer.WriteObject(_Cheptel)
            writer.WriteOptimized(_TypBou)
            writer.WriteOptimized(_NbBoucles)
            writer.WriteOptimized(_Electro)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context) ' S'assure au minimum que le schéma de sérialisation change lors d'une mise à jour de ce niveau d'héritage

            With reader
                ' Reads in the same order and with the same types as the writes in
                ' InternalSerializeOwnedData. A mismatch shifts every value read after it.
                _Cheptel = .ReadObject()
                _TypBou = .ReadOptimizedString
                _NbBoucles = .ReadOptimizedInt32
                _Electro = .ReadOptimizedString
            End With
        End Sub
#End Region

#Region " Méthodes "
        Public Function Copy() As BilanBoucleBovin Implements GallaTor.Objets.Core.ICopyable(Of BilanBoucleBovin).Copy
            Return CType(CopyCore(), BilanBoucleBovin)
        End Function
#End Region

#Region " Membres de GallaTor.Core.IEntiteMetier "
        ''' <summary>
        ''' Spécifie l'identité de l'entité métier
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' An entity without a herd number gets an empty identity rather than a partial
                ' text such as " - Type 4 ()".
                If _Cheptel IsNot Nothing Then
                    Return "{0} - Type {1} ({2})".ToFormatInvariant(_Cheptel.ToString, _TypBou, _Electro)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' Spécifie le type d'entité métier
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Bilan Boucles bovines"
            End Get
        End Property
#End Region

#Region " Membres de DataEntity "
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' Null columns become defaults: Nothing for the herd, an empty string for each code,
            ' and 0 for the count. The herd number is always built with the country code "FR",
            ' whatever the row holds.
            _Cheptel = If(Not dRow.IsNull("Cheptel"), New IdentifiantCheptel("FR", dRow.Item("Cheptel").ToString), Nothing)
            _TypBou = If(Not dRow.IsNull("TypeBou"), dRow.Item("TypeBou").ToString(), String.Empty)
            ' CInt needs a numeric column value; any other non-null content raises a conversion
            ' error here.
            _NbBoucles = If(Not dRow.IsNull("NbBoucles"), CInt(dRow.Item("NbBoucles")), 0)
            _Electro = If(Not dRow.IsNull("Electro"), dRow.Item("Electro").ToString, String.Empty)
        End Sub

        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' This summary entity cannot be reloaded from a single row. Return Nothing only
                ' satisfies the property signature.
                ThrowNoReloadSupportException()
                Return Nothing
            End Get
        End Property
#End Region

#Region " Propriétés "
        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return _Cheptel
            End Get
        End Property

        Public ReadOnly Property TypeBoucle() As String
            Get
                Return _TypBou
            End Get
        End Property

        Public ReadOnly Property NombreBoucles() As Integer
            Get
                Return _NbBoucles
            End Get
        End Property

        Public ReadOnly Property TypeElectronique() As String
            Get
                Return _Electro
            End Get
        End Property
#End Region

#Region " Objets associés "
        ''' <summary>
        ''' Charge l'objet Cheptel livrés par ce lot
        ''' </summary>
        Public ReadOnly Property CheptelDetenteur() As Cheptel
            Get
                ' Each read of this property loads the herd again, and nothing is cached here.
                ' Read it once into a local when it is used several times.
                Return Cheptel.Load(_Cheptel)
            End Get
        End Property
#End Region

    End Class


    ''' <summary>
    ''' Représente une collection d'éléments <see cref="BilanBoucleBovin"/>
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class BilanBoucleBovinCollection
        Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of BilanBoucleBovin)

#Region " Constructeurs "
        ''' <summary>
        ''' Private so that instances only come from NewInstance or from deserialization.
        ''' </summary>
        Private Sub New()
        End Sub

        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Serialization "
        <Security.SecurityCritical()>
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region " Fabrique "
        Public Shared Function NewInstance() As BilanBoucleBovinCollection
            Return New BilanBoucleBovinCollection
        End Function

        ''' <summary>
        ''' Wraps an existing sequence of entities, for example the result of a query over another
        ''' collection, in a new collection.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of BilanBoucleBovin)) As BilanBoucleBovinCollection
            Dim Result As BilanBoucleBovinCollection = NewInstance()
            Result.InitializeCollection(queryResult)
            Return Result
        End Function
#End Region

#Region " Chargeurs de données "
        ''' <summary>
        ''' Charge le bilan des boucles électroniques sur une période donnée.
        ''' </summary>
        ''' <param name="dtMin">Correspond à la date minimum à lire.</param>
        ''' <param name="dtMax">Correspond à la date maximum à lire.</param>
        ''' <param name="typeBoucle">Correspond au type de boucle à lire. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        Public Shared Function LoadBilanElec(ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String) As BilanBoucleBovinCollection
            Return InternalLoadBilanElec(dtMin, dtMax, typeBoucle, Nothing)
        End Function

        ''' <summary>
        ''' Charge le bilan des boucles électroniques sur une période donnée.
        ''' </summary>
        ''' <param name="dtMin">Correspond à la date minimum à lire.</param>
        ''' <param name="dtMax">Correspond à la date maximum à lire.</param>
        ''' <param name="typeBoucle">Correspond au type de boucle à lire. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        ''' <param name="handler">Objet EventHandler au traitement de données</param>
        Public Shared Function LoadBilanElec(ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As BilanBoucleBovinCollection
            Return InternalLoadBilanElec(dtMin, dtMax, typeBoucle, handler)
        End Function

        ''' <summary>
        ''' Charge le bilan des boucles conventionnelles sur une période donnée.
        ''' </summary>
        ''' <param name="dtMin">Correspond à la date minimum à lire.</param>
        ''' <param name="dtMax">Correspond à la date maximum à lire.</param>
        ''' <param name="typeBoucle">Correspond au type de boucle à lire. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        Public Shared Function LoadBilanConv(ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String) As BilanBoucleBovinCollection
            Return InternalLoadBilanConv(dtMin, dtMax, typeBoucle, Nothing)
        End Function

        ''' <summary>
        ''' Charge le bilan des boucles conventionnelles sur une période donnée.
        ''' </summary>
        ''' <param name="dtMin">Correspond à la date minimum à lire.</param>
        ''' <param name="dtMax">Correspond à la date maximum à lire.</param>
        ''' <param name="typeBoucle">Correspond au type de boucle à lire. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        ''' <param name="handler">Objet EventHandler au traitement de données</param>
        Public Shared Function LoadBilanConv(ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As BilanBoucleBovinCollection
            Return InternalLoadBilanConv(dtMin, dtMax, typeBoucle, handler)
        End Function

#Region "Private"
        ''' <summary>
        ''' Shared body of both LoadBilanElec overloads. The handler may be Nothing.
        ''' </summary>
        Private Shared Function InternalLoadBilanElec(ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As BilanBoucleBovinCollection

            Dim dw As Lordaren.Belterex.Data.BelterexDataWorker = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance()
            Dim result As BilanBoucleBovinCollection = NewInstance()
            ' Events are connected before the query, so the handler receives processing
            ' notifications during GetDataTable and Fill. They are disconnected once the
            ' collection is filled.
            ConnectDataProcessingEvents(result, dw, handler)

            ' An empty or Nothing type is sent as "%", the value that stands for the documented
            ' case where every entry is read.
            If String.IsNullOrEmpty(typeBoucle) Then typeBoucle = "%"
            Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_Bilan_SKB_Electronique",
                                                   New SqlParameter("@DtMin", dtMin),
                                                   New SqlParameter("@DtMax", dtMax),
                                                   New SqlParameter("@TypeBou", typeBoucle))
            ' When no table comes back, the method returns Nothing rather than an empty
            ' collection, so callers must test for Nothing.
            If dt Is Nothing Then
                result = Nothing
            Else
                result.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(result, dw, handler)
            Return result
        End Function

        ''' <summary>
        ''' Same steps as InternalLoadBilanElec, but against the conventional tag procedure and with
        ''' no electronic type filter.
        ''' </summary>
        Private Shared Function InternalLoadBilanConv(ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As BilanBoucleBovinCollection

            Dim dw As Lordaren.Belterex.Data.BelterexDataWorker = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance()
            Dim result As BilanBoucleBovinCollection = NewInstance()
            ConnectDataProcessingEvents(result, dw, handler)

            If String.IsNullOrEmpty(typeBoucle) Then typeBoucle = "%"
            Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_Bilan_SKB_Conventionelle",
                                                   New SqlParameter("@DtMin", dtMin),
                                                   New SqlParameter("@DtMax", dtMax),
                                                   New SqlParameter("@TypeBou", typeBoucle))
            If dt Is Nothing Then
                result = Nothing
            Else
                result.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(result, dw, handler)
            Return result
        End Function

#End Region

#End Region

    End Class
End Namespace
