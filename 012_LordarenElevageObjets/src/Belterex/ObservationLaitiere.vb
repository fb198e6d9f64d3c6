Imports Microsoft.Data.SqlClient
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Belterex.Data

Namespace Belterex
''' -----------------------------------------------------------------------------
''' <summary>
''' 	Observation laitière d'une lactation d'un bovin.
''' </summary>
''' -----------------------------------------------------------------------------
<Serializable()> _
Public NotInheritable Class ObservationLaitiere
    Inherits DataEntity
    Implements ICopyable(Of ObservationLaitiere)

#Region " Membres "

    Private _DtControle As Date
    Private _NumBovin As String
    Private _CauseAbsTaux As String
    Private _CodeEtat As String
    Private _NumLact As Byte
    Private _Lait As Short
    Private _TB As Short
    Private _TP As Short
    Private _TA As Short
    Private _Cellule As Short
    Private _Uree As Short
    Private _DtAnalyse As Date
    Private _NumUL As String
    Private _Race As String
    Private _NuCont As Byte
    Private _NumeroCheptel As IdentifiantCheptel
    Private _Departement As String

#End Region

#Region "  Méthodes création de l'objet, publiques & privées  "
#Region "    Implémentation de baseDataEntity : constructeurs & désérialisation   "

    ''' <summary>
    ''' Constructeur par défaut - privé
    ''' </summary>
    ''' <remarks>Les méthodes statiques New() doivent &amp;
    ''' peuvent alimenter _data directement
    ''' lorsque l'on est dans la portée de la classe<br/>
    ''' </remarks>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        ' Private, so instances are built only by the shared Load methods from a DataRow, or by
        ' deserialization.
        MyBase.New(dRow, rowPosition)
    End Sub

    ''' <summary>
    ''' Constructeur de désérialisation
    ''' </summary>
    ''' <param name="info">Infos de sérialisation</param>
    ''' <param name="context">Contexte de sérialisation</param>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
        ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Must stay paired with InternalDeserializeOwnedData, with the same order and the same width
    ''' for each field. The two Byte fields use plain Write, the herd identifier goes through
    ''' WriteObject, and the rest use the optimized forms.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
        MyBase.InternalSerializeOwnedData(writer, context)
        With writer
            .WriteOptimized(_DtControle)
            .WriteOptimized(_NumBovin)
            .WriteOptimized(_CauseAbsTaux)
            .WriteOptimized(_CodeEtat)
            .Write(_NumLact)
            .WriteOptimized(_Lait)
            .WriteOptimized(_TB)
            .WriteOptimized(_TP)
            .WriteOptimized(_TA)
            .WriteOptimized(_Cellule)
            .WriteOptimized(_Uree)
            .WriteOptimized(_DtAnalyse)
            .WriteOptimized(_NumUL)
            .WriteOptimized(_Race)
            .Write(_NuCont)
            .WriteObject(_NumeroCheptel)
            .WriteOptimized(_Departement)
        End With
    End Sub

    ''' <summary>
    ''' Fields must be read in exactly the order, and with the matching read method, used in
    ''' InternalSerializeOwnedData. The base data is read first because it was written first.
    ''' Adding, removing or reordering a field on one side only shifts every later value.
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
        If reader Is Nothing Then Throw New System.ArgumentNullException("reader")
        MyBase.InternalDeserializeOwnedData(reader, context)
        With reader
            _DtControle = .ReadOptimizedDateTime
            _NumBovin = .ReadOptimizedString
            _CauseAbsTaux = .ReadOptimizedString
            _CodeEtat = .ReadOptimizedString
            _NumLact = .ReadByte
            _Lait = .ReadOptimizedInt16
            _TB = .ReadOptimizedInt16
            _TP = .ReadOptimizedInt16
            _TA = .ReadOptimizedInt16
            _Cellule = .ReadOptimizedInt16
            _Uree = .ReadOptimizedInt16
            _DtAnalyse = .ReadOptimizedDateTime
            _NumUL = .ReadOptimizedString
            _Race = .ReadOptimizedString
            _NuCont = .ReadByte
            ' ReadObject returns Object. DirectCast throws InvalidCastException if the value at
            ' this position is not an IdentifiantCheptel.
            _NumeroCheptel = DirectCast(.ReadObject, IdentifiantCheptel)
            _Departement = .ReadOptimizedString
        End With
    End Sub

    ''' <summary>
    ''' The copy goes through the base CopyCore and is cast back to this class.
    ''' </summary>
    Public Function Copy() As ObservationLaitiere Implements ICopyable(Of ObservationLaitiere).Copy
        Return CType(MyBase.CopyCore, ObservationLaitiere)
    End Function

    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            ' Gives the bovine number followed by the control date in parentheses.
            ' ToShortDateString follows the current culture, so the text differs between machines.
            Return _NumBovin & " (" & _DtControle.ToShortDateString & ")"
        End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Observation laitière d'un bovin"
        End Get
    End Property

    ''' <summary>
    ''' Maps one row returned by the observation procedures. Nullable measure columns default to
    ''' zero, so a stored zero cannot be told apart from a missing value. DaPaUL, NuLact and NuCont
    ''' are cast without a null test and throw InvalidCastException on DBNull. Text columns read
    ''' through ToString become an empty string on DBNull.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        If dRow Is Nothing Then Throw New System.ArgumentNullException("dRow")
        _DtControle = CType(dRow("DaPaUL"), Date)
        _NumBovin = dRow("Bovin").ToString
        ' A null cause becomes an empty string. This keeps it distinct from the single space that
        ' the property's doc gives to a known cause of no interest.
        _CauseAbsTaux = (If(Not dRow.IsNull("CaAbTx"), dRow("CaAbTx").ToString, String.Empty))
        _CodeEtat = dRow("EtFeOb").ToString
        ' NuLact and later NuCont must fit a Byte, from 0 to 255. A larger value throws
        ' OverflowException.
        _NumLact = CType(dRow("NuLact"), Byte)
        ' Each measure must fit a Short, from -32768 to 32767, or the cast throws
        ' OverflowException. A null gives 0S.
        _Lait = If(Not dRow.IsNull("Lai24H"), CType(dRow("Lai24H"), Short), 0S)
        _TB = If(Not dRow.IsNull("TB"), CType(dRow("TB"), Short), 0S)
        _TP = If(Not dRow.IsNull("TP"), CType(dRow("TP"), Short), 0S)
        _TA = If(Not dRow.IsNull("TA"), CType(dRow("TA"), Short), 0S)
        _Cellule = If(Not dRow.IsNull("Cellule"), CType(dRow("Cellule"), Short), 0S)
        _Uree = If(Not dRow.IsNull("Uree"), CType(dRow("Uree"), Short), 0S)
        ' Date.MinValue stands for no analysis date, so test for it before using the date.
        _DtAnalyse = If(Not dRow.IsNull("DaAnEc"), CType(dRow("DaAnEc"), Date), Date.MinValue)
        _NumUL = dRow("UL").ToString
        _Race = dRow("Race").ToString
        _NuCont = CType(dRow("NuCont"), Byte)
        ' The country code is always FR here, whatever the row holds. Only the herd number comes
        ' from the database.
        _NumeroCheptel = New IdentifiantCheptel("FR", dRow("Cheptel").ToString)
        _Departement = dRow("Departement").ToString
    End Sub

    Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
        Get
            ' A reload re-reads by bovine number, lactation number and control number, the same
            ' key ReadData takes. These three fields must stay set for the row to be found again.
            Return ReadData(_NumBovin, _NumLact, _NuCont)
        End Get
    End Property

#End Region

#Region "  Accesseurs publics des membres  "

    '''<summary>
    ''' Date de contrôle
    ''' </summary>
    Public ReadOnly Property DateControle() As Date
        Get
            Return _DtControle
        End Get
    End Property

    '''<summary>
    ''' Numero du bovin
    ''' </summary>
    Public ReadOnly Property NumBovin() As String
        Get
            Return _NumBovin
        End Get
    End Property

    '''<summary>
    ''' A == absence à certaine heures                    
    ''' J == j-2 ou j-1                           
    ''' R == recalage                             
    ''' Espace == cause connue mais sans intérêt d'après ALLICE
    ''' </summary>
    '''<remarks>
    ''' En d'autres termes, s'il y a une cause connue de l'absence: "A", "J", "R". S'il n'y en a pas: Espace.
    '''</remarks>
    Public ReadOnly Property CauseAbsenceTaux() As String
        Get
            Return _CauseAbsTaux
        End Get
    End Property

    '''<summary>
    ''' Code d'état de la fiche d'observation                
    ''' </summary>
    '''<remarks>
    '''0   -> fiche saisie        
    '''1   -> fiche enregistrée pour vous 
    '''2   -> fiche transmise      
    '''3   -> fiche informatisée de la manche  
    ''' </remarks>
    Public ReadOnly Property CodeEtat() As String
        Get
            Return _CodeEtat
        End Get
    End Property

    '''<summary>
    ''' Numero de la lactation d'observation
    ''' </summary>
    Public ReadOnly Property NumLactation() As Byte
        Get
            Return _NumLact
        End Get
    End Property

    Public ReadOnly Property Lait() As Short
        Get
            Return _Lait
        End Get
    End Property

    Public ReadOnly Property TauxButireux() As Short
        Get
            Return _TB
        End Get
    End Property

    Public ReadOnly Property TauxProteique() As Short
        Get
            Return _TP
        End Get
    End Property

    Public ReadOnly Property TauxAzote() As Short
        Get
            Return _TA
        End Get
    End Property

    Public ReadOnly Property Cellule() As Short
        Get
            Return _Cellule
        End Get
    End Property

    Public ReadOnly Property Uree() As Short
        Get
            Return _Uree
        End Get
    End Property

    '''<summary>
    ''' Date réception analyse
    ''' </summary>
    Public ReadOnly Property DateAnalyse() As Date
        Get
            Return _DtAnalyse
        End Get
    End Property

    Public ReadOnly Property NumUniteLait() As String
        Get
            Return _NumUL
        End Get
    End Property

    Public ReadOnly Property Race() As Race
        Get
            ' An unknown race code gives Nothing rather than an exception. The raw code is still
            ' kept and serialized.
            If Race.RaceExists(_Race) Then Return Race.GetRace(_Race)
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property NumControle() As Byte
        Get
            Return _NuCont
        End Get
    End Property

    Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
        Get
            Return _NumeroCheptel
        End Get
    End Property

    Public ReadOnly Property Cheptel() As Cheptel
        Get
            ' Every read calls Cheptel.Load again, because no result is kept on this object.
            Return Cheptel.Load(_NumeroCheptel)
        End Get
    End Property

    Public ReadOnly Property Departement() As String
        Get
            Return _Departement
        End Get
    End Property

#End Region

#Region "  Accesseurs privés partagés des membres  "

    ''' <summary>
    ''' Accesseur privé partagé d'un ou plusieurs enregistrements
    ''' de Controle_Lait
    ''' </summary>
    ''' <param name="numBovin">Le numéro du bovin</param>
    ''' <param name="numLactation">Le numéro de la lactation</param>
    ''' <param name="numControle">Le numéro du contrôle dans la lactation</param>
    ''' <returns>Une Datarow</returns>
    Private Shared Function ReadData(ByVal numBovin As String, ByVal numLactation As Byte, ByVal numControle As Byte) As DataRow

        ' A new worker is created for each call. The lookup takes the national number only, with
        ' no country code.
        Dim sqlWorker As SqlServerWorker = BelterexDataWorker.NewInstance()

        Return sqlWorker.GetDataRow(CommandType.StoredProcedure, _
            "belterex.sp_get_CL_OBSV", _
            New SqlParameter("@Bovin", numBovin), _
            New SqlParameter("@NuLact", numLactation), _
            New SqlParameter("@NuCont", numControle))

    End Function

#End Region

#Region "  Méthodes Load Shared  "

    ''' <summary>
    ''' Charge une observation laitière pour un bovin, une lactation donnée et un numéro de contrôle 
    ''' </summary>
    ''' <param name="lact">La lactation ciblée</param>
    ''' <param name="numControle">Le numéro de contrôle dans la lactation</param>
    ''' <returns>Une Observation laitière ou Nothing</returns>
    Public Overloads Shared Function Load(ByVal lact As Lactation, ByVal numControle As Byte) As ObservationLaitiere

        If lact Is Nothing Then Throw New ArgumentNullException("lact")
        ' Only the national number of the lactation's animal is used. Its country code is not
        ' passed on.
        Return ObservationLaitiere.Load(lact.NumeroAnimal.NumeroNational, lact.NumLactation, numControle)

    End Function

    ''' <summary>
    ''' Charge une observation laitière pour un bovin, une lactation donnée et un numéro de contrôle 
    ''' </summary>
    ''' <param name="bov">Le bovin ciblé</param>
    ''' <param name="numLactation">Le numéro de la lactation</param>
    ''' <param name="numControle">Le numéro de contrôle dans la lactation</param>
    ''' <returns>Une Observation laitière ou Nothing</returns>
    Public Overloads Shared Function Load(ByVal bov As Bovin, ByVal numLactation As Byte, ByVal numControle As Byte) As ObservationLaitiere

        If bov Is Nothing Then Throw New ArgumentNullException("bov")
        Return ObservationLaitiere.Load(bov.Numero.NumeroNational, numLactation, numControle)

    End Function

    ''' <summary>
    ''' Charge une observation laitière pour un bovin, une lactation donnée et un numéro de contrôle 
    ''' </summary>
    ''' <param name="numBovin">Le numéro du bovin ciblé</param>
    ''' <param name="numLactation">Le numéro de la lactation</param>
    ''' <param name="numControle">Le numéro de contrôle dans la lactation</param>
    ''' <returns>Une Observation laitière ou Nothing</returns>
    Public Overloads Shared Function Load(ByVal numBovin As String, ByVal numLactation As Byte, ByVal numControle As Byte) As ObservationLaitiere

        ' A missing observation gives Nothing, not an exception.
        Dim dRow As DataRow = ReadData(numBovin, numLactation, numControle)
        If dRow IsNot Nothing Then
            Return New ObservationLaitiere(dRow, 1)
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Charge une observation laitière pour un bovin, une lactation donnée et une date de contrôle 
    ''' </summary>
    ''' <param name="lact">La lactation ciblée</param>
    ''' <param name="dtControle">La date du contrôle</param>
    ''' <returns>Une Observation laitière ou Nothing</returns>
    Public Overloads Shared Function Load(ByVal lact As Lactation, ByVal dtControle As Date) As ObservationLaitiere

        If lact Is Nothing Then Throw New ArgumentNullException("lact")
        Return ObservationLaitiere.Load(lact.NumeroAnimal.NumeroNational, lact.NumLactation, dtControle)

    End Function

    ''' <summary>
    ''' Charge une observation laitière pour un bovin, une lactation donnée et une date de contrôle 
    ''' </summary>
    ''' <param name="bov">Le bovin ciblé</param>
    ''' <param name="numLactation">Le numéro de la lactation</param>
    ''' <param name="dtControle">La date de contrôle</param>
    ''' <returns>Une Observation laitière ou Nothing</returns>
    Public Overloads Shared Function Load(ByVal bov As Bovin, ByVal numLactation As Byte, ByVal dtControle As Date) As ObservationLaitiere

        If bov Is Nothing Then Throw New ArgumentNullException("bov")
        Return ObservationLaitiere.Load(bov.Numero.NumeroNational, numLactation, dtControle)

    End Function


    ''' <summary>
    ''' Charge une observation laitière pour un bovin, une lactation donnée et une date de contrôle 
    ''' </summary>
    ''' <param name="numBovin">Le numéro du bovin ciblé</param>
    ''' <param name="numLactation">Le numéro de la lactation</param>
    ''' <param name="dtControle">La date de contrôle</param>
    ''' <returns>Une Observation laitière ou Nothing</returns>
    Public Overloads Shared Function Load(ByVal numBovin As String, ByVal numLactation As Byte, ByVal dtControle As Date) As ObservationLaitiere

        ' Looks up by control date instead of control number, through its own procedure. Returns
        ' Nothing when no row matches.
        Dim newDt As DataRow = BelterexDataWorker.NewInstance().GetDataRow _
        (System.Data.CommandType.StoredProcedure, _
            "belterex.sp_get_CL_OBSV_DateBovinLact", _
            New SqlParameter("@DaPaUL", dtControle), _
            New SqlParameter("@Bovin", numBovin), _
            New SqlParameter("@NuLact", numLactation))
        If newDt IsNot Nothing Then
            Return New ObservationLaitiere(newDt, 1)
        End If
        Return Nothing
    End Function

#End Region

#End Region

End Class

''' -----------------------------------------------------------------------------
''' <summary>
''' 	Collection d'observations laitières d'une lactation d'un bovin.
''' </summary>
''' -----------------------------------------------------------------------------
<Serializable()> _
Public NotInheritable Class ObservationLaitiereCollection
    Inherits BaseDataEntityCollection(Of ObservationLaitiere)

#Region "  Méthodes création de l'objet, publiques & privées  "
#Region "    Implémentation de baseDataEntity : constructeurs & désérialisation   "

    ''' <summary>
    ''' Constructeur par défaut - privé
    ''' </summary>
    ''' <remarks>L'objet est créé depuis une méthode Load ou Query, il doit s'y connecter</remarks>
    Private Sub New()
        ' Private, so instances come only from NewInstance or the shared Load methods.
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Constructeur de désérialisation
    ''' </summary>
    ''' <param name="info">Infos de sérialisation</param>
    ''' <param name="context">Contexte de sérialisation</param>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
        ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)

    End Sub

    ''' <summary>
    ''' Implementation de l'interface Iserializable
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="context"></param>
    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
        ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

#End Region

    '''---------------------------------------------------------------------------
    ''' <summary>
    ''' Public New
    ''' </summary>
    '''---------------------------------------------------------------------------
    Public Overloads Shared Function NewInstance() As ObservationLaitiereCollection

        Return New ObservationLaitiereCollection()

    End Function

    ''' <summary>
    ''' Public New, Query : bind depuis une query
    ''' </summary>
    ''' <param name="queryResult">Une IEnumerable(Of ObservationLaitiere)</param>
    ''' <returns>Une collection ObservationLaitiereCollection</returns>
    Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of ObservationLaitiere)) _
            As ObservationLaitiereCollection

        Dim objNew As ObservationLaitiereCollection = NewInstance()
        objNew.InitializeCollection(queryResult)
        Return objNew

    End Function

#Region "  Méthodes Load  "

    Public Overloads Shared Function Load(ByVal bov As IdentifiantBovin) As ObservationLaitiereCollection

        If bov Is Nothing Then Throw New ArgumentNullException("bov")
        Return InternalLoad(bov, Nothing)

    End Function

    Public Overloads Shared Function Load(ByVal bov As IdentifiantBovin, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ObservationLaitiereCollection

        If bov Is Nothing Then Throw New ArgumentNullException("bov")
        Return InternalLoad(bov, handler)

    End Function

    Public Overloads Shared Function Load(ByVal bov As BaseBovin) As ObservationLaitiereCollection

        If bov Is Nothing Then Throw New ArgumentNullException("bov")
        Return InternalLoad(bov.Numero, Nothing)

    End Function

    Public Overloads Shared Function Load(ByVal bov As BaseBovin, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ObservationLaitiereCollection

        If bov Is Nothing Then Throw New ArgumentNullException("bov")
        Return InternalLoad(bov.Numero, handler)

    End Function

    Public Overloads Shared Function Load(ByVal lact As Lactation) As ObservationLaitiereCollection

        If lact Is Nothing Then Throw New ArgumentNullException("lact")
        ' Uses the lactation's animal and lactation number, so only that lactation's observations
        ' are loaded.
        Return InternalLoad(lact.NumeroAnimal, lact.NumLactation, Nothing)

    End Function

    Public Overloads Shared Function Load(ByVal lact As Lactation, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ObservationLaitiereCollection

        If lact Is Nothing Then Throw New ArgumentNullException("lact")
        Return InternalLoad(lact.NumeroAnimal, lact.NumLactation, handler)

    End Function

    Public Overloads Shared Function Load(ByVal bov As IdentifiantBovin, ByVal numLact As Short) As ObservationLaitiereCollection

        If bov Is Nothing Then Throw New ArgumentNullException("bov")
        Return InternalLoad(bov, numLact, Nothing)

    End Function

    Public Overloads Shared Function Load(ByVal bov As IdentifiantBovin, ByVal numLact As Short, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ObservationLaitiereCollection

        If bov Is Nothing Then Throw New ArgumentNullException("bov")
        Return InternalLoad(bov, numLact, handler)

    End Function

    ''' <summary>
    ''' Whole-animal load sends only the national number to the procedure. It returns Nothing, not
    ''' an empty collection, when no table comes back.
    ''' </summary>
    Private Overloads Shared Function InternalLoad(ByVal bov As IdentifiantBovin, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ObservationLaitiereCollection

        ' Repeats the public null test, so this path stays guarded if it is called directly.
        If bov Is Nothing Then Throw New ArgumentNullException("bov")

        Dim dWkr As BelterexDataWorker = BelterexDataWorker.NewInstance()
        Dim retour As ObservationLaitiereCollection = ObservationLaitiereCollection.NewInstance
        ConnectDataProcessingEvents(retour, dWkr, handler)

        Dim dTable As DataTable = dWkr.GetDataTable(handler, _
            CommandType.StoredProcedure, _
            "belterex.sp_getcol_CL_OBSV_bovin", _
            New SqlParameter("@Bovin", bov.NumeroNational))

        If dTable Is Nothing Then
            retour = Nothing
        Else
            retour.Fill(True, dTable)
        End If
        DisconnectDataProcessingEvents(retour, dWkr, handler)
        Return retour

    End Function

    ''' <summary>
    ''' Same as the whole-animal load, but the lactation number is added as a second parameter.
    ''' </summary>
    Private Overloads Shared Function InternalLoad(ByVal bov As IdentifiantBovin, ByVal numLact As Short, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ObservationLaitiereCollection

        If bov Is Nothing Then Throw New ArgumentNullException("bov")

        Dim dWkr As BelterexDataWorker = BelterexDataWorker.NewInstance()
        Dim retour As ObservationLaitiereCollection = ObservationLaitiereCollection.NewInstance
        ConnectDataProcessingEvents(retour, dWkr, handler)

        Dim dTable As DataTable = dWkr.GetDataTable(handler, _
            CommandType.StoredProcedure, _
            "belterex.sp_getcol_CL_OBSV_lactation", _
            New SqlParameter("@Bovin", bov.NumeroNational), _
            New SqlParameter("@NuLact", numLact))

        If dTable Is Nothing Then
            retour = Nothing
        Else
            retour.Fill(True, dTable)
        End If
        DisconnectDataProcessingEvents(retour, dWkr, handler)
        Return retour

    End Function

#End Region

#End Region

End Class

End Namespace
