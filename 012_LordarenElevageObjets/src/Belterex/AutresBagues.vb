Imports Microsoft.Data.SqlClient
Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports GallaTor.Objets

Namespace Belterex
    '*****************************
    ' Classe BoucleOvinCaprinCollection
    ''' <summary>
    ''' Représente une collection de boucles OC
    ''' </summary>
    '*****************************

    <Serializable()> _
    Public NotInheritable Class BoucleOvinCaprinCollection
        Inherits BaseDataEntityCollection(Of BoucleOvinCaprin)

#Region " CONSTRUCTEURS "

        '***************************
        ' CONSTRUCTEURS
        '***************************
        ''' <summary>
        ''' Cette classe n'a pas de constructeur public par défaut, on ne peut utiliser
        ''' que les méthodes factory NewInstance() ou Load()
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Private because runtime serialization finds this constructor by reflection. It adds no
        ''' state of its own, so the base restores the whole collection.
        ''' </summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " SERIALISATION "

        '***************************
        ' SERIALISATION
        '***************************
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' This collection declares no fields of its own, so forwarding to the base writes its
            ' whole state.
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " METHODES STATIQUES DE CREATION "

        '*********************************
        ' METHODES STATIQUES DE CREATION
        '*********************************
        ''' <summary>
        ''' Crée une nouvelle collection de boucles OC
        ''' </summary>
        Public Shared Shadows Function NewInstance() As BoucleOvinCaprinCollection
            ' The parameterless constructor is private, so callers get instances only through
            ' NewInstance or the Load methods.
            Return New BoucleOvinCaprinCollection
        End Function

        ''' <summary>
        ''' Crée une nouvelle collection de boucles OC à partir d'un enumerable de BoucleOvinCaprin
        ''' </summary>
        ''' <param name="queryResult">Le enumerable à partir duquel remplir la collection</param>
        ''' <returns>La collection</returns>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of BoucleOvinCaprin)) As BoucleOvinCaprinCollection
            ' Shadows the base factory so the result is typed as this collection. A fresh empty
            ' instance is filled from queryResult through InitializeCollection.
            Dim bOC As BoucleOvinCaprinCollection = BoucleOvinCaprinCollection.NewInstance
            bOC.InitializeCollection(queryResult)
            Return bOC
        End Function

#End Region

#Region " METHODES STATIQUES DE RECHERCHE "

        '**********************************
        ' METHODES STATIQUES DE RECHERCHE
        '**********************************
        ''' <summary>
        ''' Renvoie une collection de boucles OC à partir des critères de la commande
        ''' </summary>
        Public Overloads Shared Function Load(ByVal chept As Cheptel, _
                                                ByVal typeCommande As String, _
                                                    ByVal sousTypeCommande As String) As BoucleOvinCaprinCollection

            ' Only the Cheptel itself is checked here. If its NumeroCheptel is Nothing, LoadStock
            ' throws an ArgumentNullException naming numeroCheptel instead.
            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            ' Nothing as handler means this overload reports no progress.
            Return LoadStock(chept.NumeroCheptel, typeCommande, sousTypeCommande, Nothing)
        End Function

        ''' <summary>
        ''' Renvoie une collection de boucles OC à partir des critères de la commande et avec reporting
        ''' de l'avancement
        ''' </summary>
        Public Overloads Shared Function Load(ByVal chept As Cheptel, _
                                                ByVal typeCommande As String, _
                                                    ByVal sousTypeCommande As String, _
                                                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BoucleOvinCaprinCollection

            ' Same check as the overload without handler. A Nothing NumeroCheptel is caught again
            ' in LoadStock.
            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            ' Same load as the overload above, with progress events passed to handler.
            Return LoadStock(chept.NumeroCheptel, typeCommande, sousTypeCommande, handler)
        End Function

        ''' <summary>
        ''' Renvoie une collection de boucles OC à partir des critères de la commande
        ''' </summary>
        Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                                ByVal typeCommande As String, _
                                                    ByVal sousTypeCommande As String) As BoucleOvinCaprinCollection

            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            ' Nothing as handler means this overload reports no progress.
            Return LoadStock(numeroCheptel, typeCommande, sousTypeCommande, Nothing)
        End Function

        ''' <summary>
        ''' Renvoie une collection de boucles OC à partir des critères de la commande et avec reporting
        ''' de l'avancement
        ''' </summary>
        Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                                    ByVal typeCommande As String, _
                                                    ByVal sousTypeCommande As String, _
                                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BoucleOvinCaprinCollection

            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            Return LoadStock(numeroCheptel, typeCommande, sousTypeCommande, handler)
        End Function

        ''' <summary>
        ''' Renvoie une collection de boucles OC seulement d'I1 à partir des critères de la commande 
        ''' </summary>
        Public Overloads Shared Function LoadUniquementI1(ByVal chept As Cheptel, _
                                                          ByVal dtDebutRech As Date, _
                                                          ByVal dtFinRech As Date) As BoucleOvinCaprinCollection

            ' Only the Cheptel is checked here. A Nothing NumeroCheptel makes LoadStockI1 throw an
            ' ArgumentNullException naming numeroCheptel.
            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            ' The two dates are passed through unchanged; no check is made that dtDebutRech comes
            ' before dtFinRech.
            Return LoadStockI1(chept.NumeroCheptel, dtDebutRech, dtFinRech, Nothing)
        End Function

        ''' <summary>
        ''' Renvoie une collection de boucles OC seulement d'I1 à partir des critères de la commande et avec reporting
        ''' de l'avancement
        ''' </summary>
        Public Overloads Shared Function LoadUniquementI1(ByVal chept As Cheptel, _
                                                          ByVal dtDebutRech As Date, _
                                                          ByVal dtFinRech As Date, _
                                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BoucleOvinCaprinCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            ' Same load as the overload above, with progress events passed to handler.
            Return LoadStockI1(chept.NumeroCheptel, dtDebutRech, dtFinRech, handler)
        End Function

        ''' <summary>
        ''' Renvoie une collection de boucles OC seulement d'I1 à partir des critères de la commande
        ''' </summary>
        Public Overloads Shared Function LoadUniquementI1(ByVal numeroCheptel As IdentifiantCheptel, _
                                                          ByVal dtDebutRech As Date, _
                                                          ByVal dtFinRech As Date) As BoucleOvinCaprinCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            Return LoadStockI1(numeroCheptel, dtDebutRech, dtFinRech, Nothing)
        End Function

        ''' <summary>
        ''' Renvoie une collection de boucles OC seulement d'I1 à partir des critères de la commande et avec reporting
        ''' de l'avancement
        ''' </summary>
        Public Overloads Shared Function LoadUniquementI1(ByVal numeroCheptel As IdentifiantCheptel, _
                                                          ByVal dtDebutRech As Date, _
                                                          ByVal dtFinRech As Date, _
                                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BoucleOvinCaprinCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            Return LoadStockI1(numeroCheptel, dtDebutRech, dtFinRech, handler)
        End Function

        ''' <summary>
        ''' Renvoie le nombre de bagues seulement d'I1 à partir des critères de la commande 
        ''' </summary>
        Public Overloads Shared Function GetCountUniquementI1(ByVal chept As Cheptel, _
                                                          ByVal dtDebutRech As Date, _
                                                          ByVal dtFinRech As Date) As Integer

            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            ' A Cheptel with no NumeroCheptel reaches the overload below, which throws an
            ' ArgumentNullException naming numeroCheptel.
            Return GetCountUniquementI1(chept.NumeroCheptel, dtDebutRech, dtFinRech)
        End Function

        ''' <summary>
        ''' Renvoie les nombre de bagues seulement d'I1 à partir des critères de la commande 
        ''' </summary>
        Public Overloads Shared Function GetCountUniquementI1(ByVal numeroCheptel As IdentifiantCheptel, _
                                                          ByVal dtDebutRech As Date, _
                                                          ByVal dtFinRech As Date) As Integer
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            Dim dataWork As BelterexDataWorker = BelterexDataWorker.NewInstance
            ' Takes the same four parameters, with the same names, as the row query in
            ' LoadStockI1, but only a single value comes back.
            Dim rowsCount As Object = dataWork.ExecuteScalar(CommandType.StoredProcedure, "belterex.sp_getcount_V_REPOC_I1_SEUL", _
                                                             New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                                                             New SqlParameter("@Cheptel", numeroCheptel.Numero), _
                                                             New SqlParameter("@DtDeb", dtDebutRech), _
                                                             New SqlParameter("@DtFin", dtFinRech))
            ' A query that returns no row yields Nothing, which is reported as 0 rather than as an
            ' error.
            If (rowsCount IsNot Nothing) Then
                Return CInt(rowsCount)
            End If
            Return 0
        End Function

#End Region

        '*********************************
        ' METHODES PRIVEES DE RECHERCHE
        '*********************************
#Region " METHODES PRIVEES "

        ''' <summary>
        ''' Charge en base
        ''' </summary>
        ''' <param name="numeroCheptel">Le numéro du cheptel</param>
        ''' <returns>La collection </returns>
        Private Overloads Shared Function LoadStock(ByVal numeroCheptel As IdentifiantCheptel, _
                                                    ByVal typeCommande As String, _
                                                    ByVal sousTypeCommande As String, _
                                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BoucleOvinCaprinCollection

            ' The check is repeated here because the Cheptel overloads test only the Cheptel, not
            ' its NumeroCheptel.
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            Dim dataWorker As BelterexDataWorker = BelterexDataWorker.NewInstance
            Dim bOCCol As BoucleOvinCaprinCollection = BoucleOvinCaprinCollection.NewInstance
            ' Events are connected before the query and disconnected after the fill, so both steps
            ' are covered. handler is Nothing when the caller asked for no reporting.
            BoucleOvinCaprinCollection.ConnectDataProcessingEvents(bOCCol, dataWorker, handler)

            ' chargement des données
            Dim dTable As DataTable = dataWorker.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_REPOC", _
                                                              New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                                                              New SqlParameter("@Cheptel", numeroCheptel.Numero), _
                                                              New SqlParameter("@TyComm", typeCommande), _
                                                              New SqlParameter("@SsTyCo", sousTypeCommande))
            ' A Nothing table makes the method return Nothing rather than an empty collection, so
            ' callers must test the result.
            If (dTable Is Nothing) Then
                bOCCol = Nothing
            Else
                ' remplissage de la collection
                bOCCol.Fill(True, dTable)
            End If

            ' Paired with the connect call above and reached on both branches.
            BoucleOvinCaprinCollection.DisconnectDataProcessingEvents(bOCCol, dataWorker, handler)

            Return bOCCol
        End Function

        ''' <summary>
        ''' Charge uniquement les bagues seulement d'I1 en base
        ''' </summary>
        ''' <param name="numeroCheptel">Le numéro du cheptel</param>
        ''' <returns>La collection </returns>
        Private Overloads Shared Function LoadStockI1(ByVal numeroCheptel As IdentifiantCheptel, _
                                                  ByVal dtDebutRech As Date, _
                                                  ByVal dtFinRech As Date, _
                                                  ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BoucleOvinCaprinCollection

            ' The check is repeated here because the Cheptel overloads test only the Cheptel, not
            ' its NumeroCheptel.
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            Dim dataWorker As BelterexDataWorker = BelterexDataWorker.NewInstance
            Dim bOCCol As BoucleOvinCaprinCollection = BoucleOvinCaprinCollection.NewInstance
            ' Connected before the query and disconnected after the fill, so progress covers both
            ' the read and the fill.
            BoucleOvinCaprinCollection.ConnectDataProcessingEvents(bOCCol, dataWorker, handler)

            ' chargement des données
            Dim dTable As DataTable = dataWorker.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_V_REPOC_I1_SEUL", _
                                                              New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                                                              New SqlParameter("@Cheptel", numeroCheptel.Numero), _
                                                              New SqlParameter("@DtDeb", dtDebutRech), _
                                                              New SqlParameter("@DtFin", dtFinRech))
            ' A Nothing table makes the method return Nothing, not an empty collection; callers
            ' must test the result.
            If (dTable Is Nothing) Then
                bOCCol = Nothing
            Else
                ' remplissage de la collection
                bOCCol.Fill(True, dTable)
            End If

            BoucleOvinCaprinCollection.DisconnectDataProcessingEvents(bOCCol, dataWorker, handler)

            Return bOCCol
        End Function

#End Region

    End Class


    ' -----------------------
    ' classe BoucleR2Elec
    ' -----------------------
    Public Class BoucleR2Elec
        Public Property Numero As IdentifiantBovin
        Public Property TypeElectronique As String
        Public Property DateCommande As Date

        ''' <summary>
        ''' An explicit public parameterless constructor lets instances be built with object
        ''' initializers.
        ''' </summary>
        Public Sub New()

        End Sub
    End Class
End Namespace
