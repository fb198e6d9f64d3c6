' Loads title records from SQL Server stored procedures into a serializable collection, and offers
' a dictionary that indexes titles by their IdentifiantTitre. Each public Load overload forwards
' to one of three private loaders. A loader creates a fresh InterServicesDataWorker and an empty
' collection, wires the data-processing events, runs a stored procedure through GetDataTable,
' fills the collection from the returned table, then unwires the events. A loader returns Nothing
' instead of an empty collection when GetDataTable gives back no table. The dictionary is built
' separately, from any sequence of titles.
Namespace Objets

  <System.Serializable()> _
  Public NotInheritable Class TitreMuseCollection
    Inherits GallaTor.Objets.Core.BaseUpdatableDataEntityCollection(Of TitreMuse)

#Region "Constructeur(s)"
    ''' <summary>
    ''' Private, so outside code obtains instances only through NewInstance, the Load overloads or
    ''' deserialization.
    ''' </summary>
    Private Sub New()
      MyBase.New()
    End Sub
    ''' <summary>
    ''' Supplies the worker the base class uses for updates; each access creates a new
    ''' InterServicesDataWorker rather than reusing one.
    ''' </summary>
    Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
      Get
        Return (Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance())
      End Get
    End Property

#Region " Sérialisation "

    ''' <summary>
    ''' Deserialization constructor required by the ISerializable pattern; all state is restored by
    ''' the base collection.
    ''' </summary>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Adds nothing of its own; the base class writes the collection state.
    ''' </summary>
    <Security.SecurityCritical()> Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

#End Region

#End Region ' Constructeur(s)

#Region " Méthodes "

    Public Shared Overloads Function NewInstance() As TitreMuseCollection
      Return (New TitreMuseCollection())
    End Function
    ''' <summary>
    ''' Starts from an empty collection and seeds it from the given sequence through the base
    ''' class's InitializeCollection.
    ''' </summary>
    Public Shared Overloads Function NewInstance(ByVal queryResult As IEnumerable(Of TitreMuse)) As TitreMuseCollection
      Dim toReturn As TitreMuseCollection = NewInstance()
      toReturn.InitializeCollection(queryResult)
      Return (toReturn)
    End Function

    ''' <summary>
    ''' The Load overloads only choose a loader. Those with an exercice go to LoadComptaExercice and
    ''' those with only compta go to LoadCompta. Overloads without a handler pass Nothing for it.
    ''' </summary>
    Public Shared Overloads Function Load(ByVal compta As Lordaren.InterServices.Objets.Comptabilite, _
                                          ByVal exercice As GallaTor.Objets.References.Annee, _
                                          ByVal uniquementAvecRestes As Boolean, _
                                          ByVal avecTitreRecent As GallaTor.Objets.Core.TriState) As TitreMuseCollection
      Return (LoadComptaExercice(compta, exercice, uniquementAvecRestes, avecTitreRecent, Nothing))
    End Function
    Public Shared Overloads Function Load(ByVal compta As Lordaren.InterServices.Objets.Comptabilite, _
                                          ByVal exercice As GallaTor.Objets.References.Annee, _
                                          ByVal uniquementAvecRestes As Boolean, _
                                          ByVal avecTitreRecent As GallaTor.Objets.Core.TriState, _
                                          ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As TitreMuseCollection
      Return (LoadComptaExercice(compta, exercice, uniquementAvecRestes, avecTitreRecent, handler))
    End Function

    Public Shared Overloads Function Load(ByVal compta As Lordaren.InterServices.Objets.Comptabilite, _
                                           ByVal uniquementAvecRestes As Boolean, _
                                           ByVal avecTitreRecent As GallaTor.Objets.Core.TriState) As TitreMuseCollection
      Return (LoadCompta(compta, uniquementAvecRestes, avecTitreRecent, Nothing))
    End Function
    Public Shared Overloads Function Load(ByVal compta As Lordaren.InterServices.Objets.Comptabilite, _
                                           ByVal uniquementAvecRestes As Boolean, _
                                           ByVal avecTitreRecent As GallaTor.Objets.Core.TriState, _
                                           ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As TitreMuseCollection
      Return (LoadCompta(compta, uniquementAvecRestes, avecTitreRecent, handler))
    End Function

    ''' <summary>
    ''' Selects titles by the synchronisation indicator alone, with or without an event handler.
    ''' </summary>
    Public Shared Overloads Function Load(ByVal indic As IndicateurSynchroTitreMuse) As TitreMuseCollection
      Return (LoadIndicSynchroMuse(indic, Nothing))
    End Function
    Public Shared Overloads Function Load(ByVal indic As IndicateurSynchroTitreMuse, _
                                           ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As TitreMuseCollection
      Return (LoadIndicSynchroMuse(indic, handler))
    End Function

#Region " Méthodes Partagées Privées "

    ''' <summary>
    ''' Loads the titles of one accounting for one fiscal year. The steps run in a fixed order:
    ''' validate, create the worker and collection, connect events, query, fill, disconnect. The
    ''' collection must exist before ConnectDataProcessingEvents because it is one of the objects
    ''' being wired.
    ''' </summary>
    Private Shared Function LoadComptaExercice(ByVal compta As Lordaren.InterServices.Objets.Comptabilite, _
                                               ByVal exercice As GallaTor.Objets.References.Annee, _
                                               ByVal uniquementAvecRestes As Boolean, _
                                               ByVal avecTitreRecent As GallaTor.Objets.Core.TriState, _
                                               ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As TitreMuseCollection
      ' Both arguments are dereferenced when the parameters are built, so they are rejected up
      ' front with the offending parameter's name.
      If (compta Is Nothing) Then Throw New ArgumentNullException("compta")
      If (exercice Is Nothing) Then Throw New ArgumentNullException("exercice")

      Dim worker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
      Dim toReturn As TitreMuseCollection = NewInstance()

      ConnectDataProcessingEvents(toReturn, worker, handler)

      ' The TriState is reduced to two flags. @TestTitreRecent is False only for UseDefault.
      ' @AvecTitreRecent is CBool of the enum's underlying value, which is True for any nonzero
      ' value.
      Dim DoestAvecTitreRecent As Boolean = (avecTitreRecent <> GallaTor.Objets.Core.TriState.UseDefault)
      Dim TitreRecent As Boolean = CBool(avecTitreRecent)

      ' The exercice is sent in its four-digit notation and the accounting by its IdComptabilite;
      ' the handler is also handed directly to GetDataTable.
      Dim dt As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_MUSE_TITRE_ComptaExercice", _
                                                New Microsoft.Data.SqlClient.SqlParameter("@CdComptabilite", compta.IdComptabilite), _
                                                New Microsoft.Data.SqlClient.SqlParameter("@Exercice", exercice.Notation4Chiffres), _
                                                New Microsoft.Data.SqlClient.SqlParameter("@UniquementAvecRestes", uniquementAvecRestes), _
                                                New Microsoft.Data.SqlClient.SqlParameter("@TestTitreRecent", DoestAvecTitreRecent), _
                                                New Microsoft.Data.SqlClient.SqlParameter("@AvecTitreRecent", TitreRecent))
      ' A missing table yields Nothing, so callers must test the result before use; a table with
      ' no rows still leaves a non-null collection.
      If (dt Is Nothing) Then
        toReturn = Nothing
      Else
        toReturn.Fill(True, dt)
      End If
      DisconnectDataProcessingEvents(toReturn, worker, handler)

      Return (toReturn)
    End Function

    Private Shared Function LoadCompta(ByVal compta As Lordaren.InterServices.Objets.Comptabilite, _
                                       ByVal uniquementAvecRestes As Boolean, _
                                       ByVal avecTitreRecent As GallaTor.Objets.Core.TriState, _
                                       ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As TitreMuseCollection
      If (compta Is Nothing) Then Throw New ArgumentNullException("compta")

      Dim worker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
      Dim toReturn As TitreMuseCollection = NewInstance()

      ConnectDataProcessingEvents(toReturn, worker, handler)

      Dim DoestAvecTitreRecent As Boolean = (avecTitreRecent <> GallaTor.Objets.Core.TriState.UseDefault)
      Dim TitreRecent As Boolean = CBool(avecTitreRecent)

      Dim dt As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_MUSE_TITRE_Compta", _
                                                New Microsoft.Data.SqlClient.SqlParameter("@CdComptabilite", compta.IdComptabilite), _
                                                New Microsoft.Data.SqlClient.SqlParameter("@UniquementAvecRestes", uniquementAvecRestes), _
                                                New Microsoft.Data.SqlClient.SqlParameter("@TestTitreRecent", DoestAvecTitreRecent), _
                                                New Microsoft.Data.SqlClient.SqlParameter("@AvecTitreRecent", TitreRecent))
      If (dt Is Nothing) Then
        toReturn = Nothing
      Else
        toReturn.Fill(True, dt)
      End If

      DisconnectDataProcessingEvents(toReturn, worker, handler)

      Return (toReturn)
    End Function

    ''' <summary>
    ''' Same load sequence, keyed only by the indicator; there is no argument validation here.
    ''' </summary>
    Private Shared Function LoadIndicSynchroMuse(ByVal indic As IndicateurSynchroTitreMuse, _
                                                 ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As TitreMuseCollection
      Dim worker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
      Dim toReturn As TitreMuseCollection = NewInstance()

      ConnectDataProcessingEvents(toReturn, worker, handler)

      ' The indicator is converted with CInt and sent as an integer parameter.
      Dim dt As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_MUSE_TITRE_IndicateurSynchroMuse", _
                                                New Microsoft.Data.SqlClient.SqlParameter("@IndicateurSynchroMuse", CInt(indic)))
      If (dt Is Nothing) Then
        toReturn = Nothing
      Else
        toReturn.Fill(True, dt)
      End If
      DisconnectDataProcessingEvents(toReturn, worker, handler)
      Return (toReturn)
    End Function

#End Region ' Méthodes Partagées Privées

#End Region ' Méthodes

  End Class

  ''' <summary>
  ''' Indexes titles by IdentifiantTitre for lookup; unlike the collection, it carries no
  ''' data-access behaviour.
  ''' </summary>
  <System.Serializable()> _
  Public NotInheritable Class TitreMuseDictionary
    Inherits Dictionary(Of Lordaren.ComptaMuse.Objets.IdentifiantTitreMuse, TitreMuse)

    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal queryResult As IEnumerable(Of TitreMuse))
      MyBase.New()
      ' The check follows the base constructor call because MyBase.New must be the first statement
      ' of a constructor.
      If (queryResult Is Nothing) Then Throw New ArgumentNullException("queryResult")
      Dim returnedTitre As TitreMuse = Nothing
      For Each returnedTitre In queryResult
        ' Dictionary.Add throws ArgumentException on a repeated IdentifiantTitre, so the source
        ' sequence must hold each title identifier at most once.
        Me.Add(returnedTitre.IdentifiantTitre, returnedTitre)
      Next returnedTitre
    End Sub

#Region " Sérialisation "

    ''' <summary>
    ''' Deserialization constructor that Dictionary's ISerializable support needs; GetObjectData
    ''' below simply forwards to the base.
    ''' </summary>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub

    <Security.SecurityCritical()> Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

#End Region

  End Class

End Namespace
