' Loads lists of cattle movements (Mvt) from the Belterex database for one animal or one herd.
' Herd loads can add a search date, an age-group filter, or a restriction to entries or exits over
' a period for statistics. Every public Load* overload checks its arguments, reduces a herd or
' animal object to its identifier and hands it to a private Internal* function. Each Internal*
' function runs the same sequence: create a BelterexDataWorker and an empty collection, connect
' the progress handler, call one stored procedure through GetDataTable, fill the collection from
' the returned DataTable, then disconnect the handler. The collection also counts adult females
' over its loaded items.
Imports System.Runtime.Serialization
Imports Lordaren.Belterex.Data
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports Microsoft.Data.SqlClient

Namespace Belterex


''' <summary>
''' Sealed, serializable collection of Mvt entities; both constructors are private, so outside
''' deserialization instances come only from the shared factory and Load* functions.
''' </summary>
<Serializable()>
Public NotInheritable Class MvtCollection
    Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of Lordaren.Elevage.Objets.Belterex.Mvt)

#Region " Constructeurs "

    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Deserialization constructor of the ISerializable pattern; all state is restored by the base
    ''' collection.
    ''' </summary>
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

#End Region

    ''' <summary>
    ''' Delegates entirely to the base collection, so this type writes no serialized state of its
    ''' own.
    ''' </summary>
    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

#Region " PropriétÈs "

    ''' <summary>
    ''' Counts the loaded movements whose animal is female and was born on or before the instant one
    ''' year before now. It is evaluated against Date.Now on every read, so two reads of an
    ''' unchanged collection can differ. An animal present in several movements is counted once per
    ''' movement.
    ''' </summary>
    Public ReadOnly Property NombreFemellesPlus1An() As Integer
        Get
            ' And does not short-circuit, so both conditions are evaluated for every item.
            ' Example: at instant T, a female born exactly at T minus one year is counted, but one
            ' born a second later is not; a male is never counted, whatever its age.
            Return Items.Where(Function(bov) bov.DateNaissance <= Date.Now.AddYears(-1) And bov.Sexe = Sexe.Femelle).Count()
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Returns a new empty collection; every Internal* loader starts from this and fills it
    ''' afterwards.
    ''' </summary>
    Public Shared Function NewInstance() As MvtCollection
        Return New MvtCollection()
    End Function

    ''' <summary>
    ''' Builds a collection from an in-memory sequence of Mvt through the base InitializeCollection,
    ''' with no data worker, stored procedure or handler involved.
    ''' </summary>
    Public Shared Function NewInstance(queryResult As IEnumerable(Of Mvt)) As MvtCollection
        Dim col As MvtCollection = MvtCollection.NewInstance
        col.InitializeCollection(queryResult)
        Return col
    End Function

    ''' <summary>
    ''' Loads every movement of the animal identified by bov.Numero, without progress notification;
    ''' a Nothing animal is rejected before any database access.
    ''' </summary>
    Public Shared Function LoadFromBovin(ByVal bov As Lordaren.Elevage.Objets.Belterex.BaseBovin) As MvtCollection
        If bov Is Nothing Then
            Throw New ArgumentNullException("bov")
        End If
        Return MvtCollection.InternalLoadFromBovin(bov.Numero, Nothing)
    End Function

    ''' <summary>
    ''' The handler receives the data worker's processing events; Nothing is accepted, since the
    ''' handler-less overloads pass exactly that.
    ''' </summary>
    Public Shared Function LoadFromBovin( _
                        ByVal bov As Lordaren.Elevage.Objets.Belterex.BaseBovin, _
                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection
        If bov Is Nothing Then
            Throw New ArgumentNullException("bov")
        End If
        Return MvtCollection.InternalLoadFromBovin(bov.Numero, handler)
    End Function

    ''' <summary>
    ''' Takes the animal identifier directly; it must not be Nothing because its CodePays and
    ''' NumeroNational become the procedure parameters.
    ''' </summary>
    Public Shared Function LoadFromBovin(ByVal bovin As Lordaren.Elevage.Objets.Belterex.IdentifiantBovin) As MvtCollection
        If bovin Is Nothing Then
            Throw New ArgumentNullException("bovin")
        End If
        Return MvtCollection.InternalLoadFromBovin(bovin, Nothing)
    End Function

    ''' <summary>
    ''' All four LoadFromBovin overloads end in InternalLoadFromBovin, so they return the same rows
    ''' for the same animal.
    ''' </summary>
    Public Shared Function LoadFromBovin( _
                        ByVal bovin As Lordaren.Elevage.Objets.Belterex.IdentifiantBovin, _
                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection
        If bovin Is Nothing Then
            Throw New ArgumentNullException("bovin")
        End If
        Return MvtCollection.InternalLoadFromBovin(bovin, handler)
    End Function

#Region " Liés à un cheptel "

    ''' <summary>
    ''' Loads all movements of a herd with no date filter, taking the herd number from the Cheptel
    ''' object.
    ''' </summary>
    Public Shared Function LoadFromCheptel(ByVal chept As Lordaren.Elevage.Objets.Belterex.Cheptel) As MvtCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        Return MvtCollection.InternalLoadFromCheptel(chept.NumeroCheptel, Nothing)
    End Function


    Public Shared Function LoadFromCheptel(ByVal chept As Lordaren.Elevage.Objets.Belterex.Cheptel, _
                                           ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        Return MvtCollection.InternalLoadFromCheptel(chept.NumeroCheptel, handler)
    End Function


    ''' <summary>
    ''' Accepts the herd identifier directly, so no Cheptel object is needed to run the query.
    ''' </summary>
    Public Shared Function LoadFromCheptel(ByVal numeroCheptel As Lordaren.Elevage.Objets.Belterex.IdentifiantCheptel) As MvtCollection
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If
        Return MvtCollection.InternalLoadFromCheptel(numeroCheptel, Nothing)
    End Function

    Public Shared Function LoadFromCheptel(ByVal numeroCheptel As Lordaren.Elevage.Objets.Belterex.IdentifiantCheptel, _
                                                   ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If
        Return MvtCollection.InternalLoadFromCheptel(numeroCheptel, handler)
    End Function

    ''' <summary>
    ''' The dated overloads switch to belterex.sp_getcol_MVT_dtrech. dtRecherche is not validated
    ''' here, so an unset Date (its default value) is sent to the procedure as it is.
    ''' </summary>
    Public Shared Function LoadFromCheptel(ByVal chept As Lordaren.Elevage.Objets.Belterex.Cheptel, ByVal dtRecherche As Date) As MvtCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        Return MvtCollection.InternalLoadFromCheptel(chept.NumeroCheptel, dtRecherche, Nothing)
    End Function

    Public Shared Function LoadFromCheptel(ByVal chept As Lordaren.Elevage.Objets.Belterex.Cheptel, _
                                           ByVal dtRecherche As Date, _
                                           ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        Return MvtCollection.InternalLoadFromCheptel(chept.NumeroCheptel, dtRecherche, handler)
    End Function


    Public Shared Function LoadFromCheptel(ByVal numeroCheptel As Lordaren.Elevage.Objets.Belterex.IdentifiantCheptel, _
                                           ByVal dtRecherche As Date) As MvtCollection
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If
        Return MvtCollection.InternalLoadFromCheptel(numeroCheptel, dtRecherche, Nothing)
    End Function

    Public Shared Function LoadFromCheptel(ByVal numeroCheptel As Lordaren.Elevage.Objets.Belterex.IdentifiantCheptel, _
                                           ByVal dtRecherche As Date, _
                                           ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If
        Return MvtCollection.InternalLoadFromCheptel(numeroCheptel, dtRecherche, handler)
    End Function

    ''' <summary>
    ''' Loads the herd's movements at dtRecherche, restricted to a production type, a sex, an animal
    ''' type and an age range. ageMin and ageMax are passed through unchecked, so an inverted or
    ''' negative range reaches the procedure unchanged.
    ''' </summary>
    Public Shared Function LoadFromCheptelGroupeAge( _
                        ByVal chept As Lordaren.Elevage.Objets.Belterex.Cheptel, _
                        ByVal dtRecherche As Date, _
                        ByVal typeProd As Lordaren.Elevage.Objets.Belterex.TypeProduction, _
                        ByVal sex As Lordaren.Elevage.Objets.Belterex.Sexe, _
                        ByVal typeBovin As Lordaren.Elevage.Objets.Belterex.TypeAnimal, _
                        ByVal ageMin As Integer, _
                        ByVal ageMax As Integer) As MvtCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        Return MvtCollection.InternalLoadFromCheptelGroupeAge( _
                 chept.NumeroCheptel, dtRecherche, typeProd, sex, typeBovin, ageMin, ageMax, Nothing)
    End Function

    Public Shared Function LoadFromCheptelGroupeAge( _
                        ByVal chept As Lordaren.Elevage.Objets.Belterex.Cheptel, _
                        ByVal dtRecherche As Date, _
                        ByVal typeProd As Lordaren.Elevage.Objets.Belterex.TypeProduction, _
                        ByVal sex As Lordaren.Elevage.Objets.Belterex.Sexe, _
                        ByVal typeBovin As Lordaren.Elevage.Objets.Belterex.TypeAnimal, _
                        ByVal ageMin As Integer, _
                        ByVal ageMax As Integer, _
                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        Return MvtCollection.InternalLoadFromCheptelGroupeAge( _
                 chept.NumeroCheptel, dtRecherche, typeProd, sex, typeBovin, ageMin, ageMax, handler)
    End Function

    ''' <summary>
    ''' Identifier-based variant of the age-group load; the enum arguments are turned into procedure
    ''' codes only inside InternalLoadFromCheptelGroupeAge.
    ''' </summary>
    Public Shared Function LoadFromCheptelGroupeAge( _
                        ByVal numeroCheptel As Lordaren.Elevage.Objets.Belterex.IdentifiantCheptel, _
                        ByVal dtRecherche As Date, _
                        ByVal typeProd As Lordaren.Elevage.Objets.Belterex.TypeProduction, _
                        ByVal sex As Lordaren.Elevage.Objets.Belterex.Sexe, _
                        ByVal typeBovin As Lordaren.Elevage.Objets.Belterex.TypeAnimal, _
                        ByVal ageMin As Integer, _
                        ByVal ageMax As Integer) As MvtCollection
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If
        Return MvtCollection.InternalLoadFromCheptelGroupeAge( _
                 numeroCheptel, dtRecherche, typeProd, sex, typeBovin, ageMin, ageMax, Nothing)
    End Function

    Public Shared Function LoadFromCheptelGroupeAge( _
                        ByVal numeroCheptel As Lordaren.Elevage.Objets.Belterex.IdentifiantCheptel, _
                        ByVal dtRecherche As Date, _
                        ByVal typeProd As Lordaren.Elevage.Objets.Belterex.TypeProduction, _
                        ByVal sex As Lordaren.Elevage.Objets.Belterex.Sexe, _
                        ByVal typeBovin As Lordaren.Elevage.Objets.Belterex.TypeAnimal, _
                        ByVal ageMin As Integer, _
                        ByVal ageMax As Integer, _
                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If
        Return MvtCollection.InternalLoadFromCheptelGroupeAge( _
                 numeroCheptel, dtRecherche, typeProd, sex, typeBovin, ageMin, ageMax, handler)
    End Function

    '=========================================================
    'Cas spécifiques des entrèes dans les stats IPGs
    Public Shared Function LoadFromCheptelStatsEntrees( _
                        ByVal chept As Cheptel, _
                        ByVal dtDebut As Date, _
                        ByVal dtFin As Date, _
                        ByVal delainMin As Integer) As MvtCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        ' For a Date, Nothing is the type's default value (DateTime.MinValue), so these guards
        ' reject an unset start or end date; a start later than the end is not checked.
        If dtDebut = Nothing Then
            Throw New ArgumentNullException("dtDebut")
        End If
        If dtFin = Nothing Then
            Throw New ArgumentNullException("dtFin")
        End If
        ' Passing Nothing as the cause makes the internal loader send '%' as the entry type.
        Return MvtCollection.InternalLoadFromCheptelStatsEntrees( _
                    chept.NumeroCheptel, dtDebut, dtFin, delainMin, Nothing, Nothing)
    End Function

    Public Shared Function LoadFromCheptelStatsEntrees( _
                        ByVal chept As Cheptel, _
                        ByVal dtDebut As Date, _
                        ByVal dtFin As Date, _
                        ByVal delainMin As Integer, _
                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        If dtDebut = Nothing Then
            Throw New ArgumentNullException("dtDebut")
        End If
        If dtFin = Nothing Then
            Throw New ArgumentNullException("dtFin")
        End If
        Return MvtCollection.InternalLoadFromCheptelStatsEntrees( _
                    chept.NumeroCheptel, dtDebut, dtFin, delainMin, Nothing, handler)
    End Function

    ''' <summary>
    ''' Restricts the entry statistics to one CauseEntree; Nothing is allowed here and behaves like
    ''' the overload without a cause.
    ''' </summary>
    Public Shared Function LoadFromCheptelStatsEntrees( _
                        ByVal chept As Cheptel, _
                        ByVal dtDebut As Date, _
                        ByVal dtFin As Date, _
                        ByVal delainMin As Integer, _
                        ByVal typeMvtEntree As CauseEntree) As MvtCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        If dtDebut = Nothing Then
            Throw New ArgumentNullException("dtDebut")
        End If
        If dtFin = Nothing Then
            Throw New ArgumentNullException("dtFin")
        End If
        Return MvtCollection.InternalLoadFromCheptelStatsEntrees( _
                    chept.NumeroCheptel, dtDebut, dtFin, delainMin, typeMvtEntree, Nothing)
    End Function

    ''' <summary>
    ''' Full form of the entry statistics load, with both a cause filter and a progress handler.
    ''' </summary>
    Public Shared Function LoadFromCheptelStatsEntrees( _
                        ByVal chept As Cheptel, _
                        ByVal dtDebut As Date, _
                        ByVal dtFin As Date, _
                        ByVal delainMin As Integer, _
                        ByVal typeMvtEntree As CauseEntree, _
                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        If dtDebut = Nothing Then
            Throw New ArgumentNullException("dtDebut")
        End If
        If dtFin = Nothing Then
            Throw New ArgumentNullException("dtFin")
        End If
        Return MvtCollection.InternalLoadFromCheptelStatsEntrees( _
                    chept.NumeroCheptel, dtDebut, dtFin, delainMin, typeMvtEntree, handler)
    End Function

    ''' <summary>
    ''' The exit statistics overloads mirror the entry ones: same argument guards, a CauseSortie
    ''' filter instead of a CauseEntree, and the exits procedure.
    ''' </summary>
    Public Shared Function LoadFromCheptelStatsSorties( _
                        ByVal chept As Cheptel, _
                        ByVal dtDebut As Date, _
                        ByVal dtFin As Date, _
                        ByVal delainMin As Integer) As MvtCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        If dtDebut = Nothing Then
            Throw New ArgumentNullException("dtDebut")
        End If
        If dtFin = Nothing Then
            Throw New ArgumentNullException("dtFin")
        End If
        Return MvtCollection.InternalLoadFromCheptelStatsSorties( _
                    chept.NumeroCheptel, dtDebut, dtFin, delainMin, Nothing, Nothing)
    End Function

    Public Shared Function LoadFromCheptelStatsSorties( _
                        ByVal chept As Cheptel, _
                        ByVal dtDebut As Date, _
                        ByVal dtFin As Date, _
                        ByVal delainMin As Integer, _
                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        If dtDebut = Nothing Then
            Throw New ArgumentNullException("dtDebut")
        End If
        If dtFin = Nothing Then
            Throw New ArgumentNullException("dtFin")
        End If
        Return MvtCollection.InternalLoadFromCheptelStatsSorties( _
                    chept.NumeroCheptel, dtDebut, dtFin, delainMin, Nothing, handler)
    End Function

    ''' <summary>
    ''' Nothing for typeMvtSortie gives the same query as the overload without a cause.
    ''' </summary>
    Public Shared Function LoadFromCheptelStatsSorties( _
                        ByVal chept As Cheptel, _
                        ByVal dtDebut As Date, _
                        ByVal dtFin As Date, _
                        ByVal delainMin As Integer, _
                        ByVal typeMvtSortie As CauseSortie) As MvtCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        If dtDebut = Nothing Then
            Throw New ArgumentNullException("dtDebut")
        End If
        If dtFin = Nothing Then
            Throw New ArgumentNullException("dtFin")
        End If
        Return MvtCollection.InternalLoadFromCheptelStatsSorties( _
                    chept.NumeroCheptel, dtDebut, dtFin, delainMin, typeMvtSortie, Nothing)
    End Function

    Public Shared Function LoadFromCheptelStatsSorties( _
                        ByVal chept As Cheptel, _
                        ByVal dtDebut As Date, _
                        ByVal dtFin As Date, _
                        ByVal delainMin As Integer, _
                        ByVal typeMvtSortie As CauseSortie, _
                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        If dtDebut = Nothing Then
            Throw New ArgumentNullException("dtDebut")
        End If
        If dtFin = Nothing Then
            Throw New ArgumentNullException("dtFin")
        End If
        Return MvtCollection.InternalLoadFromCheptelStatsSorties( _
                    chept.NumeroCheptel, dtDebut, dtFin, delainMin, typeMvtSortie, handler)
    End Function
#End Region

    '===================================================
    ' Overloads internes
    '===================================================
    Private Shared Function InternalLoadFromBovin( _
                        ByVal bovin As Lordaren.Elevage.Objets.Belterex.IdentifiantBovin, _
                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection
        ' A fresh worker is created for each load; this class keeps nothing in shared fields
        ' between calls.
        Dim wkBelterex As Lordaren.Belterex.Data.BelterexDataWorker = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance
        Dim col As MvtCollection = MvtCollection.NewInstance
        ' Connect must come before GetDataTable and Disconnect after Fill, so the handler stays
        ' attached for the whole load; the handler is also passed to GetDataTable itself.
        ConnectDataProcessingEvents(col, wkBelterex, handler)
        ' The animal is keyed by its country code plus national number, sent as @CpBovin and
        ' @Bovin.
        Dim dt As DataTable = wkBelterex.GetDataTable(handler, _
                                     CommandType.StoredProcedure, _
                                     "belterex.sp_getcol_MVT_bovin", _
                                      {New SqlParameter("@CpBovin", bovin.CodePays), _
                                       New SqlParameter("@Bovin", bovin.NumeroNational)})
        ' When the worker returns no table, the method returns Nothing instead of a collection, so
        ' callers of every Load* overload must test the result for Nothing.
        If dt Is Nothing Then
            col = Nothing
        Else
            col.Fill(True, dt)
        End If
        DisconnectDataProcessingEvents(col, wkBelterex, handler)
        Return col
    End Function

#Region " Mvts liés à un cheptel "
    ''' <summary>
    ''' Every movement of the herd, with no date filter. The parameter names must match those of
    ''' belterex.sp_getcol_MVT_cheptel.
    ''' </summary>
    Private Shared Function InternalLoadFromCheptel( _
                        ByVal numeroCheptel As Lordaren.Elevage.Objets.Belterex.IdentifiantCheptel, _
                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection

        Dim wkBelterex As Lordaren.Belterex.Data.BelterexDataWorker = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance
        Dim col As MvtCollection = MvtCollection.NewInstance
        ConnectDataProcessingEvents(col, wkBelterex, handler)
        ' The herd is keyed by country code and herd number as @CpCheptel and @Cheptel, the pair
        ' that every herd procedure in this class receives first.
        Dim dt As DataTable = wkBelterex.GetDataTable(handler, _
                                         CommandType.StoredProcedure, _
                                         "belterex.sp_getcol_MVT_cheptel", _
                                          {New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                                           New SqlParameter("@Cheptel", numeroCheptel.Numero)})
        If dt Is Nothing Then
            col = Nothing
        Else
            col.Fill(True, dt)
        End If
        DisconnectDataProcessingEvents(col, wkBelterex, handler)
        Return col
    End Function

    Private Shared Function InternalLoadFromCheptel( _
                        ByVal numeroCheptel As Lordaren.Elevage.Objets.Belterex.IdentifiantCheptel, _
                        ByVal dtRecherche As Date, _
                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection
        Dim wkBelterex As Lordaren.Belterex.Data.BelterexDataWorker = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance
        Dim col As MvtCollection = MvtCollection.NewInstance
        ConnectDataProcessingEvents(col, wkBelterex, handler)
        ' Adds @DtRecherche to the herd key; the Date goes to the procedure unchanged, including
        ' any time part.
        Dim dt As DataTable = wkBelterex.GetDataTable(handler, _
                                         CommandType.StoredProcedure, _
                                         "belterex.sp_getcol_MVT_dtrech", _
                                          {New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                                           New SqlParameter("@Cheptel", numeroCheptel.Numero), _
                                           New SqlParameter("@DtRecherche", dtRecherche)})
        If dt Is Nothing Then
            col = Nothing
        Else
            col.Fill(True, dt)
        End If
        DisconnectDataProcessingEvents(col, wkBelterex, handler)
        Return col
    End Function

#End Region

#Region " Mvts d'un cheptel avec critères de traitement "

    ''' <summary>
    ''' Translates the enum filters into the codes expected by belterex.sp_getcol_MVT_GroupeAge, then
    ''' loads like the other functions.
    ''' </summary>
    Private Shared Function InternalLoadFromCheptelGroupeAge( _
                                    ByVal numeroCheptel As Lordaren.Elevage.Objets.Belterex.IdentifiantCheptel, _
                                    ByVal dtRecherche As Date, _
                                    ByVal typeProd As Lordaren.Elevage.Objets.Belterex.TypeProduction, _
                                    ByVal sex As Lordaren.Elevage.Objets.Belterex.Sexe, _
                                    ByVal typeBovin As Lordaren.Elevage.Objets.Belterex.TypeAnimal, _
                                    ByVal ageMin As Integer, _
                                    ByVal ageMax As Integer, _
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection

        Dim wkBelterex As Lordaren.Belterex.Data.BelterexDataWorker = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance
        Dim col As MvtCollection = MvtCollection.NewInstance
        ConnectDataProcessingEvents(col, wkBelterex, handler)

        ' Sex is sent as a one-character string: '1' for Mâle, '2' for Femelle, and '%' for
        ' NonDefini or any other value.
        Dim strSexe As String
        Select Case sex
            Case Sexe.Mâle : strSexe = "1"
            Case Sexe.Femelle : strSexe = "2"
            Case Sexe.NonDefini : strSexe = "%"
            Case Else : strSexe = "%"
        End Select

        ' Production type becomes a byte code: Laitier 1, Viande 2, Mixte 3, and 0 for NonDefini
        ' or any unlisted value. For example, TypeProduction.Viande is sent as @TypeProd = 2.
        Dim numTypeProd As Byte
        Select Case typeProd
            Case TypeProduction.Laitier : numTypeProd = CByte(1)
            Case TypeProduction.Viande : numTypeProd = CByte(2)
            Case TypeProduction.Mixte : numTypeProd = CByte(3)
            Case TypeProduction.NonDefini : numTypeProd = CByte(0)
            Case Else : numTypeProd = CByte(0)
        End Select

        ' Only TypeAnimal.Vache sets the flag; every other animal type sends False, so the
        ' procedure receives a two-way flag, not the enum value.
        Dim estVache As Boolean = (typeBovin = TypeAnimal.Vache)

        ' Here dtRecherche is sent under the name @DtTraitement, while the dated herd load sends
        ' it as @DtRecherche.
        Dim dt As DataTable = wkBelterex.GetDataTable(handler, _
                                     CommandType.StoredProcedure, _
                                     "belterex.sp_getcol_MVT_GroupeAge", _
                                      {New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                                       New SqlParameter("@Cheptel", numeroCheptel.Numero), _
                                       New SqlParameter("@DtTraitement", dtRecherche), _
                                       New SqlParameter("@TypeProd", numTypeProd), _
                                       New SqlParameter("@Sexe", strSexe), _
                                       New SqlParameter("@EstVache", estVache), _
                                       New SqlParameter("@AgeMin", ageMin), _
                                       New SqlParameter("@AgeMax", ageMax)})
        If dt Is Nothing Then
            col = Nothing
        Else
            col.Fill(True, dt)
        End If

        DisconnectDataProcessingEvents(col, wkBelterex, handler)
        Return col
    End Function

#Region " Stats IPGs "
    Private Shared Function InternalLoadFromCheptelStatsEntrees( _
                        ByVal numeroCheptel As Lordaren.Elevage.Objets.Belterex.IdentifiantCheptel, _
                        ByVal dtDebut As Date, _
                        ByVal dtFin As Date, _
                        ByVal delainMin As Integer, _
                        ByVal typeMvtEntree As CauseEntree, _
                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection

        Dim wkBelterex As Lordaren.Belterex.Data.BelterexDataWorker = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance
        Dim col As MvtCollection = MvtCollection.NewInstance
        ConnectDataProcessingEvents(col, wkBelterex, handler)
        ' A missing cause becomes '%', the same string used for an unspecified sex in the
        ' age-group load; otherwise the cause's Code is sent. Example: the overloads without a
        ' cause pass Nothing, so @TypeMvtEntree = '%'.
        Dim typeEntree As String = If(typeMvtEntree Is Nothing, "%", typeMvtEntree.Code)

        ' delainMin is sent as @DelaiMin with no range check, so zero or a negative value reaches
        ' the procedure unchanged; the period goes as @DtDebRech and @DtFinRech.
        Dim dt As DataTable = wkBelterex.GetDataTable(handler, _
                                     CommandType.StoredProcedure, _
                                     "belterex.sp_getcol_MVT_StatsIPG_Entrees", _
                                      {New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                                       New SqlParameter("@Cheptel", numeroCheptel.Numero), _
                                       New SqlParameter("@DtDebRech", dtDebut), _
                                       New SqlParameter("@DtFinRech", dtFin), _
                                       New SqlParameter("@DelaiMin", delainMin), _
                                       New SqlParameter("@TypeMvtEntree", typeEntree)})
        If dt Is Nothing Then
            col = Nothing
        Else
            col.Fill(True, dt)
        End If
        DisconnectDataProcessingEvents(col, wkBelterex, handler)
        Return col
    End Function

    ''' <summary>
    ''' Exits counterpart of the entry statistics, with belterex.sp_getcol_MVT_StatsIPG_Sorties.
    ''' </summary>
    Private Shared Function InternalLoadFromCheptelStatsSorties( _
                        ByVal numeroCheptel As Lordaren.Elevage.Objets.Belterex.IdentifiantCheptel, _
                        ByVal dtDebut As Date, _
                        ByVal dtFin As Date, _
                        ByVal delainMin As Integer, _
                        ByVal typeMvtSortie As CauseSortie, _
                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtCollection

        Dim wkBelterex As Lordaren.Belterex.Data.BelterexDataWorker = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance
        Dim col As MvtCollection = MvtCollection.NewInstance
        ConnectDataProcessingEvents(col, wkBelterex, handler)
        ' Same Nothing-to-'%' rule for the exit cause, sent as @TypeMvtSortie.
        Dim typeSortie As String = If(typeMvtSortie Is Nothing, "%", typeMvtSortie.Code)

        Dim dt As DataTable = wkBelterex.GetDataTable(handler, _
                                     CommandType.StoredProcedure, _
                                     "belterex.sp_getcol_MVT_StatsIPG_Sorties", _
                                      {New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                                       New SqlParameter("@Cheptel", numeroCheptel.Numero), _
                                       New SqlParameter("@DtDebRech", dtDebut), _
                                       New SqlParameter("@DtFinRech", dtFin), _
                                       New SqlParameter("@DelaiMin", delainMin), _
                                       New SqlParameter("@TypeMvtSortie", typeSortie)})
        ' As in every loader here, a missing table makes the result Nothing rather than a
        ' collection.
        If dt Is Nothing Then
            col = Nothing
        Else
            col.Fill(True, dt)
        End If
        DisconnectDataProcessingEvents(col, wkBelterex, handler)
        Return col
    End Function
#End Region

#End Region


End Class

End Namespace
