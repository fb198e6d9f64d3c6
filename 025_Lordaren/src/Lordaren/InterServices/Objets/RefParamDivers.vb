' Represents one row of the global parameters table: a code with optional text, date and number, a
' boolean and a comment. FillEntityFromDataRow maps a DataRow into the entity and replaces nulls
' with defaults. ReloadDataRow re-reads the row by code through sp_get_REF_PARAM. The shared
' Get*Param helpers do not query the database themselves; they look the code up in the shared
' RefParamDiversDictionary.
#Region " Imports "

Imports System.Runtime.Serialization
Imports Microsoft.Data.SqlClient
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Data
Imports GallaTor.Objets.Core

#End Region

Namespace Lordaren.InterServices.Objets

  <Serializable()> _
  Public NotInheritable Class RefParamDivers
    Inherits BaseRefParamDivers
    Implements ICopyable(Of RefParamDivers)

#Region " Constructors "

    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds the entity from a DataRow at the given position through the base class.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
      MyBase.New(dRow, rowPosition)
    End Sub

    Public Sub New(ByVal codeRef As String, _
                   ByVal refTexte As String, _
                   ByVal refDate As Nullable(Of DateTime), _
                   ByVal refNombre As Integer, _
                   ByVal refBoolean As Boolean, _
                   ByVal commentaire As String)
      MyBase.New(codeRef, refTexte, refDate, refNombre, refBoolean, commentaire)
    End Sub

#End Region

#Region " Serialization "

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

      MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region " ICopyable "

    ''' <summary>
    ''' Shadows hides the base Copy so callers get a typed RefParamDivers; the cast succeeds only if
    ''' CopyCore returns this runtime type.
    ''' </summary>
    Public Shadows Function Copy() As RefParamDivers Implements ICopyable(Of RefParamDivers).Copy
      Return CType(MyBase.CopyCore(), RefParamDivers)
    End Function

#End Region

#Region "DataBase methods"

#Region "Properties"

    ''' <summary>
    ''' The row is fetched again by the current CodeRef, so the reload depends on that code still
    ''' existing in the table.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
      Get
        Return ReadData(CodeRef)
      End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Null columns become an empty string, a Nothing date or 0. RefBoolean is converted without a
    ''' null check, so that column must hold a value, otherwise CBool throws on DBNull.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
      If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

      SetCodeRef(dRow("CodeRef").ToString)

      If Not dRow.IsNull("RefTexte") Then
        SetRefTexte(dRow("RefTexte").ToString)
      Else
        SetRefTexte(String.Empty)
      End If

      If Not dRow.IsNull("RefDate") Then
        SetRefDate(CDate(dRow("RefDate")))
      Else
        SetRefDate(Nothing)
      End If

      If Not dRow.IsNull("RefNombre") Then
        SetRefNombre(CInt(dRow("RefNombre")))
      Else
        SetRefNombre(0)
      End If

      SetRefBoolean(CBool(dRow("RefBoolean")))

      If Not dRow.IsNull("Commentaire") Then
        SetCommentaire(dRow("Commentaire").ToString)
      Else
        SetCommentaire(String.Empty)
      End If

    End Sub

#End Region

#End Region

#Region "Properties"

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
      Get
        Return "Paramètres divers (InterSevices)"
      End Get
    End Property

#End Region

#Region "SQL"

#Region "Data Reading"

    Private Shared Function ReadData(ByVal codeRef As String) As DataRow
      Return InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
              "dbo.sp_get_REF_PARAM", _
              New SqlParameter("@CodeRef", codeRef))
    End Function

#End Region

#End Region

#Region " Factory methods "

    ''' <summary>
    ''' An empty or Nothing code throws ArgumentNullException and an unknown code throws
    ''' InvalidOperationException. The first call also loads the whole dictionary. The lookup locks
    ''' the dictionary instance, the same object ReloadFromDatabase locks while refilling.
    ''' </summary>
    Private Shared Function GrabDicEntry(ByVal code As String) As RefParamDivers
      If String.IsNullOrEmpty(code) Then Throw New ArgumentNullException("code")

      Dim dic As RefParamDiversDictionary = RefParamDiversDictionary.NewInstance

      SyncLock dic
        If Not dic.ContainsKey(code) Then Throw New InvalidOperationException(String.Format("Le paramètre '{0}' n'a pas été trouvé dans la table des paramètres globaux.", code))

        Return dic.Item(code)
      End SyncLock
    End Function

    Public Shared Function GetTexteParam(ByVal code As String) As String
      Return GrabDicEntry(code).RefTexte
    End Function

    ''' <summary>
    ''' Returns Nothing when the row's RefDate was null.
    ''' </summary>
    Public Shared Function GetDateParam(ByVal code As String) As Nullable(Of Date)
      Return GrabDicEntry(code).RefDate
    End Function

    ''' <summary>
    ''' The value comes back wrapped as nullable; rows read with a null RefNombre were stored as 0,
    ''' so 0 is returned for them.
    ''' </summary>
    Public Shared Function GetNombreParam(ByVal code As String) As Nullable(Of Integer)
      Return GrabDicEntry(code).RefNombre
    End Function

    Public Shared Function GetBooleanParam(ByVal code As String) As Boolean
      Return GrabDicEntry(code).RefBoolean
    End Function

#End Region

  End Class

End Namespace
