' Represents one actor record with identity, contact and audit fields, all exposed as read-only
' properties. An instance is built from a DataRow by FillEntityFromDataRow, or restored by the
' fast serializer through the paired InternalSerializeOwnedData and InternalDeserializeOwnedData.
' A shared ActeurDictionary maps actor ids to instances. It is loaded on first use from
' ActeurCollection.Load and cleared by ResetDictionary. GetActeur and ActeurExists read this
' dictionary, and the audit properties use it to turn creator and modifier codes into Acteur
' objects and display names. ReadData fetches a single row by id when the entity is reloaded.
Imports System.Collections.Generic
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Core
Imports GallaTor.Data.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.Extensions
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Lordaren.Bellemex.Objets

   ''' <summary>
   ''' Acteur Entity Class
   ''' </summary>
   ''' <remarks></remarks>
   <Serializable()>
   Public NotInheritable Class Acteur

      Inherits DataEntity
      Implements ICopyable(Of Acteur), IBellemexUpdateInfo

#Region " Variables privees "

      ''' <summary>
      ''' Actor identifier. It is the key in the shared dictionary, the database primary key value
      ''' set during fill, and the argument ReadData sends to the stored procedure.
      ''' </summary>
      Private _ActId As String
      Private _ActName As String
      Private _ActFstName As String
      Private _ActCode As String
      Private _ActFunction As String
      Private _ActMail As String
      Private _ActWinLogin As String
      ''' <summary>
      ''' Read from its own NomPrenom column rather than built from _ActName and _ActFstName. It is
      ''' the text UserCreation and UserModification return.
      ''' </summary>
      Private _NomPrenom As String

      ''' <summary>
      ''' The audit codes in _ActCreId and _ActModId are actor ids. They are resolved through the
      ''' shared dictionary by the IBellemexUpdateInfo properties.
      ''' </summary>
      Private _ActCreId As String
      Private _ActCrDt As DateTime
      Private _ActModId As String
      Private _ActUpD As DateTime

#End Region

#Region " Dictionnaire des objets "

      ''' <summary>
      ''' Shared by every Acteur in the process and not written by the instance serializer. It stays
      ''' Nothing until the Dictionary property first loads it, and ResetDictionary sets it back to
      ''' Nothing.
      ''' </summary>
      Private Shared _DicActeur As ActeurDictionary

      ''' <summary>
      ''' Private map from IdActeur to Acteur. Outside code reaches it only through GetActeur and
      ''' ActeurExists.
      ''' </summary>
      <Serializable()>
      Private NotInheritable Class ActeurDictionary

         Inherits Dictionary(Of String, Acteur)

#Region " Constructeurs "

         Private Sub New()

            MyBase.New()

         End Sub

         ''' <summary>
         ''' Add throws ArgumentException on a repeated key, so every IdActeur in queryResult must
         ''' be distinct for the load to succeed.
         ''' </summary>
         Public Sub New(ByVal queryResult As IEnumerable(Of Acteur))

            For Each item As Acteur In queryResult
               MyBase.Add(item.IdActeur, item)
            Next

         End Sub

#End Region

#Region " Constructeur de désérialisation "

         ''' <summary>
         ''' Lets the formatter rebuild the dictionary's entries through the Dictionary base
         ''' deserialization constructor.
         ''' </summary>
         Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)

         End Sub

         ''' <summary>
         ''' Populates a <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> with the data needed to serialize the target object.
         ''' </summary>
         ''' <param name="info">The <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> to populate with data.</param>
         ''' <param name="context">The destination (see <see cref="T:System.Runtime.Serialization.StreamingContext"></see>) for this serialization.</param>
         ''' <exception cref="T:System.Security.SecurityException">The caller does not have the required permission.</exception>
         <SecurityCritical()>
         Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)

         End Sub

#End Region

#Region " Méthodes fabriques "

         ''' <summary>
         ''' Reads every actor through ActeurCollection.Load, which runs octave.sp_getcol_ACTOR_All,
         ''' and indexes the result by id.
         ''' </summary>
         Public Shared Function Load() As ActeurDictionary

            Dim colActeurs As ActeurCollection = ActeurCollection.Load()

            Return New ActeurDictionary(colActeurs)

         End Function

#End Region

      End Class

#End Region

#Region " Sérialisation "

      ''' <summary>
      ''' Writes the base data first, then twelve fields in a fixed order: eight strings, then
      ''' creator id, creation date, modifier id and update date. InternalDeserializeOwnedData reads
      ''' them back by position. A field added or moved here must be added or moved at the same
      ''' place there, or every later value is read into the wrong field.
      ''' </summary>
      Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter,
                                                         ByVal context As Object)

         If writer Is Nothing Then Throw New ArgumentNullException("writer")

         MyBase.InternalSerializeOwnedData(writer, context)

         writer.WriteOptimized(Me._ActId)
         writer.WriteOptimized(Me._ActName)
         writer.WriteOptimized(Me._ActFstName)
         writer.WriteOptimized(Me._ActCode)
         writer.WriteOptimized(Me._ActFunction)
         writer.WriteOptimized(Me._ActMail)
         writer.WriteOptimized(Me._ActWinLogin)
         writer.WriteOptimized(Me._NomPrenom)

         writer.WriteOptimized(Me._ActCreId)
         writer.WriteOptimized(Me._ActCrDt)
         writer.WriteOptimized(Me._ActModId)
         writer.WriteOptimized(Me._ActUpD)

      End Sub

      ''' <summary>
      ''' Mirrors InternalSerializeOwnedData step for step. The base is read first, then the strings
      ''' and the two dates, each date with ReadOptimizedDateTime to match the DateTime overload
      ''' used when writing.
      ''' </summary>
      Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader,
                                                           ByVal context As Object)

         If reader Is Nothing Then Throw New ArgumentNullException("reader")

         MyBase.InternalDeserializeOwnedData(reader, context)

         With reader
            Me._ActId = .ReadOptimizedString()
            Me._ActName = .ReadOptimizedString()
            Me._ActFstName = .ReadOptimizedString()
            Me._ActCode = .ReadOptimizedString()
            Me._ActFunction = .ReadOptimizedString()
            Me._ActMail = .ReadOptimizedString()
            Me._ActWinLogin = .ReadOptimizedString()
            Me._NomPrenom = .ReadOptimizedString()

            Me._ActCreId = .ReadOptimizedString()
            Me._ActCrDt = .ReadOptimizedDateTime()
            Me._ActModId = .ReadOptimizedString()
            Me._ActUpD = .ReadOptimizedDateTime()
         End With

      End Sub

#End Region

#Region " ICopyable(Of Acteur) Implementation "

      Public Function Copy() As Acteur Implements ICopyable(Of Acteur).Copy

         ' CopyCore is inherited, so the cast relies on it returning an Acteur for this type.
         Return CType(CopyCore(), Acteur)

      End Function

#End Region

#Region " Implémentation de DataEntity "

#Region " Properties "

      Public Overrides ReadOnly Property TypeEntiteMetier As String
         Get
            ' Fixed entity type name, paired with IdentiteEntiteMetier to identify this business
            ' object.
            Return "Acteur"
         End Get
      End Property

      Public Overrides ReadOnly Property IdentiteEntiteMetier As String
         Get
            Return Me.IdActeur
         End Get
      End Property

#End Region

#Region " Private Methods "

      ''' <summary>
      ''' Maps one result row onto the fields. Every string is trimmed, so an ActId of " A12 " is
      ''' stored as "A12" and looked up in the dictionary under that value. A missing column throws
      ''' when indexed.
      ''' </summary>
      Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

         If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

         ' These columns are not null-checked. A DBNull becomes an empty string through ToString,
         ' so a null ActId yields an IdActeur of "".
         Me._ActId = dRow("ActId").ToString().Trim
         Me._ActName = dRow("ActName").ToString().Trim
         ' Optional columns map DB null to String.Empty, so after a fill Prenom, Code, Fonction,
         ' Mail and WindowsLogin hold a string rather than Nothing.
         Me._ActFstName = If(dRow.IsNull("ActFstName"), String.Empty, dRow("ActFstName").ToString().Trim)
         Me._ActCode = If(dRow.IsNull("ActCode"), String.Empty, dRow("ActCode").ToString().Trim)
         Me._ActFunction = If(dRow.IsNull("ActFunction"), String.Empty, dRow("ActFunction").ToString().Trim)
         Me._ActMail = If(dRow.IsNull("ActMail"), String.Empty, dRow("ActMail").ToString().Trim)
         Me._ActWinLogin = If(dRow.IsNull("ActWinLogin"), String.Empty, dRow("ActWinLogin").ToString().Trim)
         Me._NomPrenom = dRow("NomPrenom").ToString().Trim

         Me._ActCreId = dRow("ActCreId").ToString().Trim
         ' CDate on a DBNull throws InvalidCastException, so rows must carry both ActCrDt and
         ' ActUpD.
         Me._ActCrDt = CDate(dRow("ActCrDt"))
         Me._ActModId = dRow("ActModId").ToString().Trim
         Me._ActUpD = CDate(dRow("ActUpD"))

         ' Must run after _ActId is assigned, because IdActeur reads that field.
         Me.SetObjectDatabasePrimaryKeyValue(Me.IdActeur)

      End Sub

#End Region

#Region " Protected Methods "

      Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
         Get
            ' Gives Nothing without a database call when IdActeur is null or empty, because
            ' ReadData returns early in that case.
            Return ReadData(Me.IdActeur)
         End Get
      End Property

#End Region

#End Region

#Region " IBellemexUpdateInfo "

      Public ReadOnly Property DateCreation As DateTime Implements IBellemexUpdateInfo.DateCreation
         Get
            Return Me._ActCrDt
         End Get
      End Property

      Public ReadOnly Property CodeUserCreation As String Implements IBellemexUpdateInfo.CodeUserCreation
         Get
            Return Me._ActCreId
         End Get
      End Property

      ''' <summary>
      ''' Each call goes through the shared dictionary. The first use in the process loads all
      ''' actors, and an unknown code gives Nothing.
      ''' </summary>
      Public ReadOnly Property ActeurCreation As Acteur Implements IBellemexUpdateInfo.ActeurCreation
         Get
            Return GetActeur(Me._ActCreId)
         End Get
      End Property

      Public ReadOnly Property UserCreation As String Implements IBellemexUpdateInfo.UserCreation
         Get
            ' An unknown creator code yields an empty string rather than Nothing, so callers can
            ' display the result directly.
            Dim actCre As Acteur = GetActeur(Me._ActCreId)
            If actCre IsNot Nothing Then
               Return actCre.NomPrenom
            Else
               Return String.Empty
            End If
         End Get
      End Property


      Public ReadOnly Property DateModification As DateTime Implements IBellemexUpdateInfo.DateModification
         Get
            Return Me._ActUpD
         End Get
      End Property

      Public ReadOnly Property CodeUserModification As String Implements IBellemexUpdateInfo.CodeUserModification
         Get
            Return Me._ActModId
         End Get
      End Property

      Public ReadOnly Property ActeurModification As Acteur Implements IBellemexUpdateInfo.ActeurModification
         Get
            ' Same lookup as ActeurCreation, using the modifier code.
            Return GetActeur(Me._ActModId)
         End Get
      End Property

      Public ReadOnly Property UserModification As String Implements IBellemexUpdateInfo.UserModification
         Get
            ' Same fallback as UserCreation: an empty string when the modifier code is not in the
            ' dictionary.
            Dim actMod As Acteur = GetActeur(Me._ActModId)
            If actMod IsNot Nothing Then
               Return actMod.NomPrenom
            Else
               Return String.Empty
            End If
         End Get
      End Property


#End Region

#Region " Properties "

      Public ReadOnly Property IdActeur As String
         Get
            Return Me._ActId
         End Get
      End Property

      Public ReadOnly Property Nom As String
         Get
            Return Me._ActName
         End Get
      End Property

      Public ReadOnly Property Prenom As String
         Get
            Return Me._ActFstName
         End Get
      End Property

      Public ReadOnly Property Code As String
         Get
            Return Me._ActCode
         End Get
      End Property

      Public ReadOnly Property Fonction As String
         Get
            Return Me._ActFunction
         End Get
      End Property

      Public ReadOnly Property Mail As String
         Get
            Return Me._ActMail
         End Get
      End Property

      Public ReadOnly Property WindowsLogin As String
         Get
            Return Me._ActWinLogin
         End Get
      End Property


      Public ReadOnly Property NomPrenom As String
         Get
            Return Me._NomPrenom
         End Get
      End Property

#End Region

#Region " Constructeur "

      ''' <summary>
      ''' Constructeur
      ''' </summary>
      ''' <param name="dRow">Source de données</param>
      ''' <param name="rowPosition">Position de la ligne dans la Source de Données</param>
      ''' <remarks></remarks>
      Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)

         ' Appel au constructeur parent
         MyBase.New(dRow, rowPosition)

      End Sub

   #Region " Constructeur de désérialisation "

      Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

         MyBase.New(info, context)

      End Sub

      ''' <summary>
      ''' Populates a <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> with the data needed to serialize the target object.
      ''' </summary>
      ''' <param name="info">The <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> to populate with data.</param>
      ''' <param name="context">The destination (see <see cref="T:System.Runtime.Serialization.StreamingContext"></see>) for this serialization.</param>
      ''' <exception cref="T:System.Security.SecurityException">The caller does not have the required permission.</exception>
      <SecurityCritical()>
      Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

         MyBase.GetObjectData(info, context)

      End Sub

   #End Region

#End Region

#Region " Méthodes statiques "

      ''' <summary>
      ''' Method permettant de lire les données d'un Acteur présent
      ''' dans la Base de Données Bellemex
      ''' </summary>
      ''' <param name="actId">Identifiant de l'acteur recherché</param>
      ''' <returns>DataRow correspondant a la requete
      ''' (<c>Null</c> si non trouvé)
      ''' </returns>
      ''' <remarks></remarks>
      Private Shared Function ReadData(ByVal actId As String) As DataRow

         ' A null or empty id returns Nothing without opening a database call.
         If String.IsNullOrEmpty(actId) Then Return Nothing

         Return InterServicesDataWorker.NewInstance().GetDataRow(
            CommandType.StoredProcedure,
            "octave.sp_get_ACTOR_Id",
            New SqlParameter() {
               New SqlParameter("@ActId", actId)
            }
         )

      End Function

      ''' <summary>
      ''' Loads the shared map the first time it is read. Later reads reuse the same instance until
      ''' ResetDictionary clears it.
      ''' </summary>
      Private Shared ReadOnly Property Dictionary As ActeurDictionary
         Get
            If _DicActeur Is Nothing Then
               _DicActeur = ActeurDictionary.Load()
            End If
            Return _DicActeur
         End Get
      End Property

      ''' <summary>
      ''' Looks up only the cached map and never queries the database per call. codeActeur must not
      ''' be Nothing, because Dictionary.ContainsKey throws ArgumentNullException for a null key.
      ''' </summary>
      Public Shared Function GetActeur(ByVal codeActeur As String) As Acteur
         If Dictionary.ContainsKey(codeActeur) Then
            ' The caller gets the result of Copy rather than the instance held in the shared map.
            Return Dictionary.Item(codeActeur).Copy
         Else
            Return Nothing
         End If
      End Function

      ''' <summary>
      ''' Answers from the cached load. An actor added to the database after the first load is not
      ''' seen until ResetDictionary runs.
      ''' </summary>
      Public Shared Function ActeurExists(ByVal codeActeur As String) As Boolean
        Return Dictionary.ContainsKey(codeActeur)
      End Function

      ''' <summary>
      ''' Drops the cache, so the next GetActeur, ActeurExists or audit lookup reloads the full
      ''' actor list.
      ''' </summary>
      Public Shared Sub ResetDictionary()
         _DicActeur = Nothing
      End Sub

#End Region

   End Class

End Namespace
