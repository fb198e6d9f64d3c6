' Stores and reloads one follow-up step of an invoicing edition-history entry, identified by the
' pair CodeEditHisto and Rang. The shared Load and the ReloadDataRow refresh path both read
' through the same single-row procedure, and FillEntityFromDataRow maps that row onto the
' properties. Saving sends every field, plus a one-character mode, to a single action procedure
' and lets the base class interpret the result. LoadRangMaximum asks the database for the highest
' rank stored under the same CodeEditHisto.
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions.SqlServer
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.TypeParsing.TypeParser
Imports GallaTor.Extensions
Imports Lordaren.InterServices.Data

Imports Microsoft.Data.SqlClient

Namespace Editions

   ''' <summary>
   ''' Représente le suivi d'une édition historisée.
   ''' </summary>
   <Serializable()>
   Public NotInheritable Class EditHistoSuiviFact
      Inherits SqlServerBaseEditHistoSuivi

#Region " Declarations "

      ''' <summary>
      ''' Constructeur par défaut
      ''' </summary>
      ''' <remarks></remarks>
      Public Sub New()
         MyBase.New()
      End Sub

      ''' <summary>
      ''' Constructeur à partir d'un enregistrement de données
      ''' </summary>
      ''' <param name="dRow"></param>
      ''' <param name="rowPosition"></param>
      ''' <remarks></remarks>
      Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
         ' Used by Load to build the entity from a row that has already been read.
         MyBase.New(dRow, rowPosition)
      End Sub

      ''' <summary>
      ''' Constructeur à partir des données sérialisées
      ''' </summary>
      ''' <param name="info"></param>
      ''' <param name="context"></param>
      ''' <remarks></remarks>
      Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                      ByVal context As System.Runtime.Serialization.StreamingContext)
         MyBase.New(info, context)
      End Sub

#End Region

#Region " Chargement des données depuis un enregistrement "

      ''' <summary>
      ''' Retoune un enregistrement contenant les données à partir desquelles les données seront chargées.
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Protected Overrides ReadOnly Property ReloadDataRow As DataRow
         Get
            ' A refresh reads by the current key values, so CodeEditHisto and Rang must be set
            ' before a reload.
            Return EditHistoSuiviFact.ReadData(Me.CodeEditHisto, Me.Rang)
         End Get
      End Property

      ''' <summary>
      ''' Recherche et retourne le travailleur de données lié à cet objet et qui sera utilisé pour effectuer les opérations de mise à jour dans la base de données et de gestion de transactions (le cas échéant).
      ''' </summary>
      Protected Overrides ReadOnly Property UpdateDataWorker As DBWorker
         Get
            ' Updates of this follow-up run through the InterServices database worker.
            Return InterServicesDataWorker.NewInstance
         End Get
      End Property

      Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
         Dim pMode As New SqlParameter("@MODE", SqlDbType.Char, 1)
         Dim pCdEditHisto As New SqlParameter("@CdEditHisto", SqlDbType.Int)
         ' The TinyInt type matches the Byte range of Rang, 0 to 255.
         Dim pRang As New SqlParameter("@Rang", SqlDbType.TinyInt)
         Dim pDtHeEdition As New SqlParameter("@DtHeEdition", SqlDbType.DateTime)

         Dim pSuiviReponse As New SqlParameter("@SuiviReponse", SqlDbType.Bit)
         Dim pCdReponse As New SqlParameter("@CdReponse", SqlDbType.Char, 2)
         Dim pDtReponse As New SqlParameter("@DtReponse", SqlDbType.DateTime)


         pMode.Value = FillParameter(mode)
         pCdEditHisto.Value = FillParameter(Me.CodeEditHisto)
         ' Rang is assigned directly, while the other values are passed through FillParameter.
         pRang.Value = Me.Rang
         pDtHeEdition.Value = FillParameter(Me.DateHeureEdition)

         pSuiviReponse.Value = FillParameter(Me.SuiviReponse)
         pCdReponse.Value = FillParameter(Me.CodeReponse)
         pDtReponse.Value = FillParameter(Me.DateReponse)

         Dim r As QueryResult = MyBase.ExecuteNonQuery(CommandType.StoredProcedure, _
                                                            "dbo.Action_FAC_EDI_HISTO_SUIVI", _
                                                            pMode, _
                                                            pCdEditHisto, _
                                                            pRang, _
                                                            pDtHeEdition, _
                                                            pSuiviReponse, _
                                                            pDtReponse, _
                                                            pCdReponse)
         Return MyBase.ProcessEntityWithUpdateResults(r)
      End Function
#End Region

#Region " Chargement des données à partir d'un enregistrement "

      ''' <summary>
      ''' The base fields are loaded first, then this type's columns. A column missing from the row
      ''' makes the DataRow indexer throw.
      ''' </summary>
      Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
         If (dRow Is Nothing) Then
            Throw New ArgumentNullException("dRow")
         End If

         MyBase.FillEntityFromDataRow(dRow, rowPosition)

         Me.CodeEditHisto = CInt(dRow("CdEditHisto"))
         ' CByte throws OverflowException if the stored rank falls outside 0 to 255.
         Me.Rang = CByte(dRow("Rang"))
         Me.DateHeureEdition = CDate(dRow("DtHeEdition"))

         Me.SuiviReponse = CBool(dRow("SuiviReponse"))
         ' Nullable columns map to sentinel values: a DBNull CdReponse becomes an empty string and
         ' a DBNull DtReponse becomes DateTime.MinValue. Callers must test for these values, not
         ' for Nothing.
         Me.CodeReponse = If(dRow.IsNull("CdReponse"), String.Empty, dRow("CdReponse").ToString())
         Me.DateReponse = If(dRow.IsNull("DtReponse"), DateTime.MinValue, CDate(dRow("DtReponse")))
      End Sub

      ''' <summary>
      ''' When no follow-up exists, the scalar is Nothing or DBNull and the method returns 0. If
      ''' ranks 0, 1 and 2 are stored, it returns whatever maximum the procedure reports, for
      ''' example 2.
      ''' </summary>
      Protected Overrides Function LoadRangMaximum() As Byte
         Dim o As Object = InterServicesDataWorker.NewInstance().ExecuteScalar(CommandType.StoredProcedure, _
                                                                                          "dbo.sp_getmax_FAC_EDI_HISTO_SUIVI", _
                                                                                          New SqlParameter("@CdEditHisto", Me.CodeEditHisto))
         Return CByte(If(o Is Nothing OrElse o Is DBNull.Value, _
                          0, _
                          o))
      End Function

#End Region

#Region " Chargement des données "

      Private Shared Function ReadData(ByVal cdEditHisto As Integer, ByVal rang As Byte) As DataRow
         Return InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, _
                                                                                                 "dbo.sp_get_FAC_EDI_HISTO_SUIVI", _
                                                                                                 New SqlParameter("@CdEditHisto", cdEditHisto), _
                                                                                                 New SqlParameter("@Rang", rang))
      End Function

      ''' <summary>
      ''' A Nothing row is treated as not found and returns Nothing instead of an entity.
      ''' </summary>
      Public Shared Function Load(ByVal cdEditHisto As Integer, ByVal rang As Byte) As EditHistoSuiviFact
         Dim dRow As DataRow = EditHistoSuiviFact.ReadData(cdEditHisto, rang)
         If (dRow IsNot Nothing) Then
            ' Row position 1 is passed because exactly one row was fetched.
            Return New EditHistoSuiviFact(dRow, 1)
         Else
            Return Nothing
         End If
      End Function

#End Region

   End Class
End Namespace
