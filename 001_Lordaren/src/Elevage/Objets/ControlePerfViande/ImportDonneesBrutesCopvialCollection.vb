Option Compare Binary
Option Explicit On
Option Strict On

Imports GallaTor
Imports GallaTor.Data.Common
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions

Namespace Elevage.Objets.ControlePerfViande
    ''' <summary>
    ''' Représente une collection <see cref="ImportDonneesBrutesCopvial"/>
    ''' </summary>
    <System.Serializable()>
    Public NotInheritable Class ImportDonneesBrutesCopvialCollection
        Inherits BaseEdeUpdatableDataEntityAvecHistoMajCollection(Of ImportDonneesBrutesCopvial)

#Region " Constructors "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="ImportDonneesBrutesCopvialCollection" /> class. 
        ''' <para>Cannot be called except from inside this class (Factory Method Pattern). </para>
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Prevents a default instance of the <see cref="ImportDonneesBrutesCopvialCollection" /> class from being created. 
        ''' <para>Used for deserialization. </para>
        ''' </summary>
        ''' <param name="info">The object that holds the serialized object data.</param>
        ''' <param name="context">The <see cref="System.Runtime.Serialization.StreamingContext" /> that contains contextual information about the source or destination.</param>
        ''' <remarks>Do not use explicitly.</remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' The class declares no fields of its own, so the base class restores everything.
            MyBase.New(info, context)
        End Sub

#End Region

#Region " GetObjectData "

        ''' <summary>
        ''' Sérialise l'objet.
        ''' <para>Ne pas utiliser explicitement !</para>
        ''' </summary>
        ''' <param name="info">objet contenant les données sérialisées.</param>
        ''' <param name="context">flux de sérialisation.</param>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo,
                                           ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Nothing to add beyond the base data, for the same reason.
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " New Instance "
        ''' <summary>
        ''' Factory method, create a new empty instance.
        ''' </summary>
        ''' <returns>A new instance of <see cref="ImportDonneesBrutesCopvialCollection" /></returns>
        Public Shared Function NewInstance() As ImportDonneesBrutesCopvialCollection
            ' The constructor is private, so the two NewInstance overloads and Load are the only
            ' ways to obtain a collection.
            Return New ImportDonneesBrutesCopvialCollection()
        End Function

        ''' <summary>
        ''' Factory method, create a new instance filled with the query result.
        ''' </summary>
        ''' <param name="queryResult"> The query result. </param>
        ''' <returns>A new instance of <see cref="ImportDonneesBrutesCopvialCollection" /></returns>
        Public Shared Function NewInstance(ByVal queryResult As Generic.IEnumerable(Of ImportDonneesBrutesCopvial)) As ImportDonneesBrutesCopvialCollection
            Dim lInstance As ImportDonneesBrutesCopvialCollection = NewInstance()
            ' Fills the fresh empty instance from the query result.
            lInstance.InitializeCollection(queryResult)
            Return lInstance
        End Function
#End Region

#Region " Methodes "

        ''' <summary>
        ''' Charge une collection à partir d'un fichier Excel.
        ''' </summary>
        ''' <param name="sExcelFileName">fichier contenant les données.</param>
        ''' <param name="sNomFeuille">feuille à considérer.</param>
        ''' <returns>une collection ou <c>null</c> en cas d'échec.</returns>
        ''' <exception cref="ArgumentNullException"><paramref name="sExcelFileName"/> ou <paramref name="sNomFeuille"/> <c>null</c>.</exception>
        Public Overloads Shared Function Load(ByVal sExcelFileName As String,
                                              ByVal sNomFeuille As String
                                             ) As ImportDonneesBrutesCopvialCollection
            If (sExcelFileName Is Nothing) Then Throw New ArgumentNullException(NameOf(sExcelFileName))
            If (sNomFeuille Is Nothing) Then Throw New ArgumentNullException(NameOf(sNomFeuille))

            ' A Nothing handler means no error handler is attached to the read.
            Return LoadExcel(sExcelFileName, sNomFeuille, Nothing)
        End Function

        ''' <summary>
        ''' Charge une collection à partir d'un fichier Excel.
        ''' </summary>
        ''' <param name="sExcelFileName">fichier contenant les données.</param>
        ''' <param name="sNomFeuille">feuille à considérer.</param>
        ''' <param name="handler">gestionnaire d'erreur (peut valoir nothing/null).</param>
        ''' <returns>une collection ou <c>null</c> en cas d'échec.</returns>
        ''' <exception cref="ArgumentNullException"><paramref name="sExcelFileName"/> ou <paramref name="sNomFeuille"/> <c>null</c>.</exception>
        Public Overloads Shared Function Load(ByVal sExcelFileName As String,
                                              ByVal sNomFeuille As String,
                                              ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)
                                             ) As ImportDonneesBrutesCopvialCollection
            If (sExcelFileName Is Nothing) Then Throw New ArgumentNullException(NameOf(sExcelFileName))
            If (sNomFeuille Is Nothing) Then Throw New ArgumentNullException(NameOf(sNomFeuille))

            Return LoadExcel(sExcelFileName, sNomFeuille, handler)
        End Function

        ''' <summary>
        ''' Charge une collection à partir d'un fichier Excel.
        ''' </summary>
        ''' <param name="sExcelFileName">fichier contenant les données.</param>
        ''' <param name="sNomFeuille">feuille à considérer.</param>
        ''' <param name="handler">gestionnaire d'erreur (peut valoir nothing/null).</param>
        ''' <returns>une collection ou <c>null</c> en cas d'échec.</returns>
        Private Shared Function LoadExcel(ByVal sExcelFileName As String,
                                          ByVal sNomFeuille As String,
                                          ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ImportDonneesBrutesCopvialCollection
            If (sExcelFileName Is Nothing) Then Throw New ArgumentNullException(NameOf(sExcelFileName))
            If (sNomFeuille Is Nothing) Then Throw New ArgumentNullException(NameOf(sNomFeuille))

            ' Jet 4.0 with "Excel 8.0" reads workbooks in the .xls format. HDR=Yes takes the first
            ' sheet row as column names, and IMEX=1 makes Jet read mixed-type columns as text.
            Dim conString As String = OleDBWorker.BuildConnectionString("Microsoft.Jet.OLEDB.4.0", sExcelFileName, ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1""")
            Dim lDataWorker As Lordaren.Core.Data.MiscOleDBDataWorker = Lordaren.Core.Data.MiscOleDBDataWorker.NewInstance()
            lDataWorker.ChaineConnexion = conString

            Dim lInstance As ImportDonneesBrutesCopvialCollection = NewInstance()
            ' Events are wired before the query runs so the handler receives the processing events
            ' of GetDataTable. They are unwired at the end of this method.
            ConnectDataProcessingEvents(lInstance, lDataWorker, handler)

            ' Pas de paramètre pour la requete OleDb : le nom de feuille ne peut contenir de crochet.
            Dim lDataTable As DataTable = lDataWorker.GetDataTable(handler,
                                                                   CommandType.Text,
                                                                   String.Concat("SELECT * FROM [", sNomFeuille.Replace("]", String.Empty), "$];"))
            ' The query takes the sheet name with a "$" suffix, so "Feuil1" reads [Feuil1$]. Any
            ' "]" is dropped first, so "A]B" reads sheet "AB$". A Nothing table means the read
            ' failed, and the method then returns Nothing, not an empty collection.
            If (lDataTable Is Nothing) Then
                lInstance = Nothing
            Else
                ' Rows are loaded into the instance created above, which is the one the events
                ' were wired to.
                lInstance.Fill(True, lDataTable)
            End If

            ' Always unwired, on success and on failure, so the worker keeps no reference to the
            ' handler.
            DisconnectDataProcessingEvents(lInstance, lDataWorker, handler)

            Return lInstance
        End Function

#End Region

    End Class
End Namespace
