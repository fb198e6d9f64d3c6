Imports System.Data.OleDb
Imports System.Collections.Generic
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports GallaTor.Data
Imports GallaTor.Data.Common
Imports Lordaren.InterServices.Objets
Imports Lordaren.Core.Data
Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.Belterex

Namespace Elevage.Objets.Statistiques

    ''' <summary>
    ''' Classe permettant de traiter le calcul des UBE
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public NotInheritable Class ImportCalculUbe
        Inherits BaseCalculUbe
        Implements ICopyable(Of ImportCalculUbe)

        ''' <summary>
        ''' Construit une instance à partir des données contenue dans le DataRow
        ''' </summary>
        ''' <param name="dRow"></param>
        ''' <remarks></remarks>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition, True)
        End Sub

#Region " .ctor "
        ''' <summary>
        ''' Constructeur utilisé lors des sérialisations ou désérialisations de l'objet.
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region " Implémentation de ISerialization "
        ''' <summary>
        ''' Méthode permettant de sérialiser l'instance
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region " Implémentation de ICopyable "
        ''' <summary>
        ''' Retourne une copie de l'instance
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shadows Function Copy() As ImportCalculUbe Implements ICopyable(Of ImportCalculUbe).Copy
            ' DirectCast throws InvalidCastException if CopyCore returns anything other than an
            ' ImportCalculUbe.
            Return DirectCast(CopyCore(), ImportCalculUbe)
        End Function
#End Region

#Region " Gestion des données "
        ''' <summary>
        ''' Remplit l'instance à partir du DataRow
        ''' </summary>
        ''' <param name="dRow"></param>
        ''' <param name="rowPosition"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' An empty cell leaves the matching value unset instead of writing zero.
            If (Not dRow.IsNull("Cheptel")) Then
                ' Cheptel must hold at least 10 characters, or Substring throws
                ' ArgumentOutOfRangeException. The first 2 characters and the next 8 form the
                ' identifier, and anything after the tenth is ignored. For example, "1234567890"
                ' gives "12" and "34567890".
                SetNumeroCheptel(New IdentifiantCheptel(dRow.Item("Cheptel").ToString.Substring(0, 2), dRow.Item("Cheptel").ToString.Substring(2, 8)))
            End If

            ' The column names must match the header row exactly, including spaces, underscores,
            ' accents and "(€)". A text cell that is not numeric makes CDec or CInt throw
            ' InvalidCastException.
            If (Not dRow.IsNull("Cotisation_bovine (€)")) Then SetCotisationBovine(CDec(dRow.Item("Cotisation_bovine (€)")))
            If (Not dRow.IsNull("Cotisation_ovine (€)")) Then SetCotisationOvine(CDec(dRow.Item("Cotisation_ovine (€)")))
            If (Not dRow.IsNull("Cotisation_caprine (€)")) Then SetCotisationCaprine(CDec(dRow.Item("Cotisation_caprine (€)")))
            ' CInt rounds fractions half to even, so a cell holding 2.5 yields 2 and one holding
            ' 3.5 yields 4.
            If (Not dRow.IsNull("Nb Jr _Vache")) Then SetNombreJoursVache(CInt(dRow.Item("Nb Jr _Vache")))
            If (Not dRow.IsNull("Nb Jr _Mâle")) Then SetNombreJoursMale(CInt(dRow.Item("Nb Jr _Mâle")))
            If (Not dRow.IsNull("Nb Jr _Génisse")) Then SetNombreJoursGenisse(CInt(dRow.Item("Nb Jr _Génisse")))
            If (Not dRow.IsNull("UBE bovin _vache")) Then SetUbeVache(CDec(dRow.Item("UBE bovin _vache")))
            If (Not dRow.IsNull("UBE bovin_autre")) Then SetUbeAutresBovins(CDec(dRow.Item("UBE bovin_autre")))
            If (Not dRow.IsNull("REOLAN")) Then SetNombreOvinsLait(CInt(dRow.Item("REOLAN")))
            If (Not dRow.IsNull("REOVAN")) Then SetNombreOvinsViande(CInt(dRow.Item("REOVAN")))
            If (Not dRow.IsNull("EFOEAP")) Then SetNombreOvinsEngraissement(CInt(dRow.Item("EFOEAP")))
            If (Not dRow.IsNull("UBE Ovin _reproducteur")) Then SetUbeOvinsReproducteurs(CDec(dRow.Item("UBE Ovin _reproducteur")))
            If (Not dRow.IsNull("UBE Ovin_engraisseur")) Then SetUbeOvinsEngraissement(CDec(dRow.Item("UBE Ovin_engraisseur")))
            If (Not dRow.IsNull("RECAAN")) Then SetNombreCaprinsLait(CInt(dRow.Item("RECAAN")))
            If (Not dRow.IsNull("RECVAN")) Then SetNombreCaprinsViande(CInt(dRow.Item("RECVAN")))
            If (Not dRow.IsNull("EFCEAP")) Then SetNombreCaprinsEngraissement(CInt(dRow.Item("EFCEAP")))
            If (Not dRow.IsNull("UBE Caprin _reproducteur")) Then SetUbeCaprinsReproducteurs(CDec(dRow.Item("UBE Caprin _reproducteur")))
            If (Not dRow.IsNull("UBE caprin_engraisseur")) Then SetUbeCaprinsEngraissement(CDec(dRow.Item("UBE caprin_engraisseur")))
            ' The sheet has no year column, so every imported row gets 1950 until the Annee setter
            ' replaces it.
            SetAnnee(New GallaTor.Objets.References.Annee(1950)) ' mini possible
        End Sub

        ''' <summary>
        ''' Recharger depuis le Storage
        ''' </summary>
        ''' <exception cref="InvalidOperationException">Cette méthode n'est pas supportée.</exception>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Rows come from an Excel sheet, so there is no stored row to reload.
                ThrowNoReloadSupportException()
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Enregistrement du calcul d'UBE importé par stats.Action_CALCUL_UBE (clé : cheptel et année).
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            Return ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "stats.Action_CALCUL_UBE",
                New Microsoft.Data.SqlClient.SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                New Microsoft.Data.SqlClient.SqlParameter("@CpCheptel", SqlDbType.Char, 2) With {.Value = FillParameter(NumeroCheptel.CodePays)},
                New Microsoft.Data.SqlClient.SqlParameter("@NumCheptel", SqlDbType.Char, 8) With {.Value = FillParameter(NumeroCheptel.NumeroSansEntete)},
                New Microsoft.Data.SqlClient.SqlParameter("@CdAnnee", SqlDbType.Char, 2) With {.Value = FillParameter(Annee.Notation2Chiffres)},
                New Microsoft.Data.SqlClient.SqlParameter("@CotisationBovine", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(CotisationBovine)},
                New Microsoft.Data.SqlClient.SqlParameter("@CotisationOvine", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(CotisationOvine)},
                New Microsoft.Data.SqlClient.SqlParameter("@CotisationCaprine", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(CotisationCaprine)},
                New Microsoft.Data.SqlClient.SqlParameter("@NbJoursVache", SqlDbType.Int) With {.Value = FillParameter(NombreJoursVache)},
                New Microsoft.Data.SqlClient.SqlParameter("@NbJoursMale", SqlDbType.Int) With {.Value = FillParameter(NombreJoursMale)},
                New Microsoft.Data.SqlClient.SqlParameter("@NbJoursGenisse", SqlDbType.Int) With {.Value = FillParameter(NombreJoursGenisse)},
                New Microsoft.Data.SqlClient.SqlParameter("@UbeVache", SqlDbType.Decimal) With {.Precision = 6, .Scale = 2, .Value = FillParameter(UbeVache)},
                New Microsoft.Data.SqlClient.SqlParameter("@UbeAutresBovins", SqlDbType.Decimal) With {.Precision = 6, .Scale = 2, .Value = FillParameter(UbeAutresBovins)},
                New Microsoft.Data.SqlClient.SqlParameter("@NbOvinsLait", SqlDbType.Int) With {.Value = FillParameter(NombreOvinsLait)},
                New Microsoft.Data.SqlClient.SqlParameter("@NbOvinsViande", SqlDbType.Int) With {.Value = FillParameter(NombreOvinsViande)},
                New Microsoft.Data.SqlClient.SqlParameter("@NbOvinsEngrais", SqlDbType.Int) With {.Value = FillParameter(NombreOvinsEngraissement)},
                New Microsoft.Data.SqlClient.SqlParameter("@UbeOvinsRepro", SqlDbType.Decimal) With {.Precision = 6, .Scale = 2, .Value = FillParameter(UbeOvinsReproducteurs)},
                New Microsoft.Data.SqlClient.SqlParameter("@UbeOvinsEngrais", SqlDbType.Decimal) With {.Precision = 6, .Scale = 2, .Value = FillParameter(UbeOvinsEngraissement)},
                New Microsoft.Data.SqlClient.SqlParameter("@NbCaprinsLait", SqlDbType.Int) With {.Value = FillParameter(NombreCaprinsLait)},
                New Microsoft.Data.SqlClient.SqlParameter("@NbCaprinsViande", SqlDbType.Int) With {.Value = FillParameter(NombreCaprinsViande)},
                New Microsoft.Data.SqlClient.SqlParameter("@NbCaprinsEngrais", SqlDbType.Int) With {.Value = FillParameter(NombreCaprinsEngraissement)},
                New Microsoft.Data.SqlClient.SqlParameter("@UbeCaprinsRepro", SqlDbType.Decimal) With {.Precision = 6, .Scale = 2, .Value = FillParameter(UbeCaprinsReproducteurs)},
                New Microsoft.Data.SqlClient.SqlParameter("@UbeCaprinsEngrais", SqlDbType.Decimal) With {.Precision = 6, .Scale = 2, .Value = FillParameter(UbeCaprinsEngraissement)},
                New Microsoft.Data.SqlClient.SqlParameter("@Departement", SqlDbType.Char, 2) With {.Value = FillParameter(Departement.ToNumberString())}))
        End Function
#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Identité de l'objet à sauvegarder
        ''' </summary>
        ''' <exception cref="ArgumentOutOfRangeException">Numéro de cheptel incorrect.</exception>
        ''' <exception cref="ArgumentNullException">Annee vaut Nothing.</exception>
        ''' <exception cref="ArgumentException">Année incorrecte.</exception>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' "????" keeps the identity string buildable when no year has been set yet.
                Dim an As String = "????"
                If (Me.Annee IsNot Nothing) Then
                    an = Me.Annee.Notation4Chiffres
                End If
                Return ("{0} ({1})").ToFormatInvariant(Me.NumeroCheptel.ToString(), an)
            End Get
        End Property
        ''' <summary>
        ''' Type de l'objet à sauvegarder
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Effectif calculé"
            End Get
        End Property


        ''' <summary>
        ''' Obtient ou définit l'année.
        ''' </summary>
        ''' <exception cref="ArgumentNullException">La valeur demandée est nulle.</exception>
        ''' <exception cref="ArgumentException">L'année donnée n'est pas valable.</exception>
        ''' <value>
        ''' <list type="bullet">
        ''' <item>Année.</item>
        ''' <item>Cette année doit correspondre à un an supérieur ou égal à 1900 et inférieur ou égal à l'an 9999.</item>
        ''' </list>
        ''' </value>
        ''' <returns>Une instance de <see cref="GallaTor.Objets.References.Annee">Année</see>.</returns>
        Public Shadows Property Annee() As GallaTor.Objets.References.Annee
            Get
                Return MyBase.Annee
            End Get
            Set(ByVal value As GallaTor.Objets.References.Annee)
                ' Going through SetAnnee applies the same year checks as the base class.
                SetAnnee(value)
            End Set
        End Property

#End Region

#Region "Suppression d'un calcul d'UBE"

        ''' <summary>
        ''' Supprimer un calcul d'UBE
        ''' </summary>
        ''' <param name="an">Année</param>
        ''' <param name="dept">Numéro de département</param>
        ''' <returns>True en cas de réussite.</returns>
        ''' <exception cref="ArgumentNullException">An ou dept est Nothing/null.</exception>
        Public Function DeleteCalculUbe(ByVal an As GallaTor.Objets.References.Annee, ByVal dept As GallaTor.Objets.References.Departement) As Boolean
            If (an Is Nothing) Then Throw New ArgumentNullException("an")
            If (dept = Nothing) Then Throw New ArgumentNullException("dept")

            Dim param1 As New Microsoft.Data.SqlClient.SqlParameter("@CdAnnee", SqlDbType.Char, 2)
            Dim param2 As New Microsoft.Data.SqlClient.SqlParameter("@Departement", SqlDbType.Char, 2)

            ' The stored procedure receives the year in its two-digit notation, matching the
            ' 2-character parameter.
            param1.Value = FillParameter(an.Notation2Chiffres)
            param2.Value = FillParameter(dept)
            Return ExecuteNonQuery(CommandType.StoredProcedure, "stats.sp_Delete_CALCUL_UBE", param1, param2).Success
        End Function

#End Region

#Region " Accès aux données "

        ''' <summary>
        ''' Retourne le Storage permettant d'accéder aux données d'un import de calcul d'UBE.
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared ReadOnly Property UbeStorage() As GallaTor.Data.DBWorker
            Get
                Return EdeDataWorker.NewInstance()
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Collection d'instances de <see cref="ImportCalculUbe">objets de calcul d'UBE</see>
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public NotInheritable Class ImportCalculUbeCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of ImportCalculUbe)

#Region " Constructeurs "

        ''' <summary>
        ''' Constructeur par défaut.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub New()
            MyBase.New()
        End Sub
#End Region

#Region " .ctor "
        ''' <summary>
        ''' Constructeur utilisé lors des sérialisations ou désérialisations de l'objet.
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region "Implémentation de ISerializable"

        ''' <summary>
        ''' Méthode permettant de sérialiser l'objet
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Factories "

        ''' <summary>
        ''' Retourne une collection vide, ne contenant aucun élément.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function NewInstance() As ImportCalculUbeCollection
            Return New ImportCalculUbeCollection()
        End Function

        ''' <summary>
        ''' Retourne une collection préremplie des éléments contenus dans la collection passée en paramètre
        ''' </summary>
        ''' <param name="queryResult"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of ImportCalculUbe)) As ImportCalculUbeCollection
            Dim col As ImportCalculUbeCollection = ImportCalculUbeCollection.NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

#End Region

#Region "Load"

        ''' <summary>
        ''' Charge depuis une source excel une liste de calculs d'UBE
        ''' </summary>
        ''' <param name="sExcelFileName">Fichier excel</param>
        ''' <param name="sNomFeuille">Nom de la feuille de calcul</param>
        ''' <returns>Une collection de calculs d'UBE.</returns>
        ''' <exception cref="ArgumentNullException">sExcelFileName ou sNomFeuille est Nothing/null.</exception>
        Public Shared Overloads Function Load(ByVal sExcelFileName As String, ByVal sNomFeuille As String) As ImportCalculUbeCollection
            If (sExcelFileName Is Nothing) Then Throw New ArgumentNullException("sExcelFileName")
            If (sNomFeuille Is Nothing) Then Throw New ArgumentNullException("sNomFeuille")

            ' Passing Nothing as the handler loads the sheet without any progress notification.
            Return ImportCalculUbeCollection.LoadExcel(sExcelFileName, sNomFeuille, Nothing)
        End Function

        ''' <summary>
        ''' Charge depuis une source excel une liste de calculs d'UBE
        ''' </summary>
        ''' <param name="sExcelFileName">Fichier excel</param>
        ''' <param name="sNomFeuille">Nom de la feuille de calcul</param>
        ''' <param name="handler">gestionnaire d'événements de la classe <see cref="Lordaren.Core.Data.MiscOleDBDataWorker"/></param>
        ''' <returns>Une collection de calculs d'UBE.</returns>
        ''' <exception cref="ArgumentNullException">sExcelFileName ou sNomFeuille est Nothing/null.</exception>
        ''' <remarks></remarks>
        Public Shared Overloads Function Load(ByVal sExcelFileName As String, ByVal sNomFeuille As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ImportCalculUbeCollection
            If (sExcelFileName Is Nothing) Then Throw New ArgumentNullException("sExcelFileName")
            If (sNomFeuille Is Nothing) Then Throw New ArgumentNullException("sNomFeuille")

            Return ImportCalculUbeCollection.LoadExcel(sExcelFileName, sNomFeuille, handler)
        End Function

        Private Shared Function LoadExcel(ByVal sExcelFileName As String, ByVal sNomFeuille As String, ByVal handler As System.EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ImportCalculUbeCollection
            Dim sConnString As String

            Dim iRetourMsgbox As GallaTor.UI.Core.UserMessageResponse
            ' The user is asked to choose the driver on every load.
            iRetourMsgbox = GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.YesNo, _
                                                                           "Pilote à utiliser", _
                                                                           "Pour la connexion au fichier Excel, voulez-vous utiliser le pilote Microsoft.ACE.OLEDB.12.0 ?" & Environment.NewLine & Environment.NewLine & _
                                                                           "OUI : Pilote Microsoft.ACE.OLEDB.12.0" & Environment.NewLine & Environment.NewLine & _
                                                                           "NON : Microsoft.Jet.OLEDB.4.0")
            ' Only an explicit No selects Jet; any other response falls through to ACE.
            If (iRetourMsgbox = GallaTor.UI.Core.UserMessageResponse.No) Then
                ' Jet with "Excel 8.0" reads the older .xls format. HDR=Yes makes the first row
                ' the column names, which FillEntityFromDataRow depends on. IMEX=1 reads
                ' mixed-type columns as text.
                sConnString = GallaTor.Data.Common.OleDBWorker.BuildConnectionString( _
                    "Microsoft.Jet.OLEDB.4.0", sExcelFileName, ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1""")
            Else

                ' "Excel 12.0 Xml" targets the .xlsx format. IMEX=1 is not set here, so the
                ' provider infers each column type from the rows it samples.
                sConnString = GallaTor.Data.Common.OleDBWorker.BuildConnectionString("Microsoft.ACE.OLEDB.12.0", sExcelFileName, ";Extended Properties=" + Chr(34) + "Excel 12.0 Xml;HDR=YES" + Chr(34) + ";")
            End If

            Dim dbw As MiscOleDBDataWorker = MiscOleDBDataWorker.NewInstance()
            dbw.ChaineConnexion = sConnString

            Dim col As ImportCalculUbeCollection = NewInstance()
            ' The handler is attached before GetDataTable so the events raised while the sheet is
            ' read reach it.
            ImportCalculUbeCollection.ConnectDataProcessingEvents(col, dbw, handler)

            Dim dTable As DataTable
            ' Closing brackets are removed from the sheet name so it cannot end the bracketed
            ' identifier early. The "$" suffix makes the OLE DB Excel providers read the whole
            ' worksheet.
            dTable = dbw.GetDataTable(handler, CommandType.Text, "SELECT * FROM [" & sNomFeuille.Replace("]", "") & "$];")

            ' When no table is returned, Nothing is returned to the caller rather than an empty
            ' collection.
            If (dTable Is Nothing) Then
                col = Nothing
            Else
                col.Fill(True, False, dTable)
            End If

            ' This detaches what was attached above, so dbw keeps no reference to the handler
            ' after the load.
            ImportCalculUbeCollection.DisconnectDataProcessingEvents(col, dbw, handler)
            Return col
        End Function

#End Region

    End Class

End Namespace
