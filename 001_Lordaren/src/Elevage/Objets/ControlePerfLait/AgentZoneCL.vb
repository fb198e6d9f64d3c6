Imports System.Runtime.Serialization
Imports System.Security
Imports Lordaren.Elevage.Data
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.ControlePerfLait
    ''' <summary>
    ''' Assignment of one agent to one zone. The database key is the agent number, and the zone code
    ''' is the only field this class adds to the base entity.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class AgentZoneCL
        Inherits EdeUpdatableDataEntity
        Implements ICopyable(Of AgentZoneCL)

        ' Champs privés
        Private _CdZone As Integer

        ''' <summary>
        ''' Constructeur public (nouvelle instance).
        ''' </summary>
        ''' <param name="agent">L'agent à affecter à la zone.</param>
        Public Sub New(ByVal agent As Lordaren.Elevage.Objets.Belterex.Secteur)
            ' Checked first because the agent's sector number becomes the key on the next line.
            If agent Is Nothing Then Throw New ArgumentNullException("agent")

            ' The key is the agent's sector number, and NumeroAgent later returns it as text. The
            ' zone code starts at 0, so a new instance fails validation until CodeZone is set to
            ' an existing zone.
            SetObjectDatabasePrimaryKeyValue(agent.NumeroSecteur)
        End Sub

        ''' <summary>
        ''' Constructeur restreint utilisé pour le chargement d'un objet
        ''' avec son pointeur sur sa table de données.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Constructeur utilisé pour la désérialisation.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#Region " Custom serialization "

        ''' <summary>
        ''' Set the SerializationInfo object with the data needed to serialize the target object.
        ''' </summary>
        ''' <param name="info">The object to populate with serialization information.</param>
        ''' <param name="context">The destination context of the serialization. Can be null.</param>
        <SecurityCritical()>
        Public Overrides Sub GetObjectData( _
            ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Serializes the data that is owned by this instance.
        ''' </summary>
        ''' <param name="writer">The <see cref="GallaTor.FastSerializer.SerializationWriter">SerializationWriter</see> over which 
        ''' to serialize the data.</param>
        ''' <param name="context">An optional application-specific context. Can be null.</param>
        Protected Overrides Sub InternalSerializeOwnedData( _
            ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' The base data is written first and the zone code after it.
            ' InternalDeserializeOwnedData must read in exactly this order.
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(Me._CdZone)
        End Sub

        ''' <summary>
        ''' Deserializes the data that is owned by this instance.
        ''' </summary>
        ''' <param name="reader">The <see cref="GallaTor.FastSerializer.SerializationReader">SerializationReader</see> from which to get the data.</param>
        ''' <param name="context">An optional application-specific context. Can be null.</param>
        Protected Overrides Sub InternalDeserializeOwnedData( _
            ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Read back at the same position InternalSerializeOwnedData wrote it.
                Me._CdZone = .ReadOptimizedInt32()
            End With
        End Sub

#End Region

#Region "Copie de l'entité métier"

        ''' <summary>
        ''' Retourne une copie de cette entité métier.
        ''' </summary>
        Public Shadows Function Copy() As AgentZoneCL Implements ICopyable(Of AgentZoneCL).Copy
            Return DirectCast(CopyCore(), AgentZoneCL)
        End Function

#End Region

#Region " DataRow reloading "

        ''' <summary>
        ''' Relit les données concernant cette entité dans la base et 
        ''' retourne la ligne relue.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Reloads by the same key and stored procedure as Load.
                Return ReadData(Me.NumeroAgent)
            End Get
        End Property

#End Region

#Region " FillEntityFromDataRow "

        ''' <summary>
        ''' Renseigne les membres de l'entité métier avec les informations
        ''' de la ligne passée en argument.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' The key is taken from the row's agent number, converted to text.
            SetObjectDatabasePrimaryKeyValue(dRow("NumAgent").ToString())

            ' This writes straight to the field and bypasses CodeZone, so loading does no zone
            ' existence check and raises no change notification. A DBNull CdZone makes this
            ' conversion throw.
            Me._CdZone = CType(dRow("CdZone"), Integer)
        End Sub

#End Region

#Region " Validation "

        ''' <summary>
        ''' Valide cet objet métier
        ''' </summary>
        ''' <param name="e">Un <see cref="GallaTor.Objets.Core.ValidatingEventArgs">ValidatingEventArgs</see>.</param>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnValidating(e)

            ' Validation stops at the first failure, so the user sees only one warning at a time.
            If String.IsNullOrEmpty(Me.NumeroAgent) Then
                GallaTor.UI.Core.UserMessage.MessageWarning( _
                    WarnTitleSaisieIncomplete, "Le numéro d'agent est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' CodeZone also stores 0 for a code that names no existing zone, so an unknown zone is
            ' reported here as a missing one.
            If Me.CodeZone = 0 Then
                GallaTor.UI.Core.UserMessage.MessageWarning( _
                    WarnTitleSaisieIncomplete, "Le code la zone est obligatoire !")
                e.Validated = False
            End If
        End Sub

#End Region

#Region " Propriétés en lecture seule "

        ''' <summary>
        ''' Permet de récupérer l'identité "métier" de cet objet.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return Me.NumeroAgent
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type "métier" de cet objet.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Aff. agent sur zone CL"
            End Get
        End Property

        ''' <summary>
        ''' Retourne le n° d'agent associé à cette affectation.
        ''' </summary>
        Public ReadOnly Property NumeroAgent() As String
            Get
                ' Returns "N/A" instead of Nothing when no key has been set, so callers always get
                ' a string.
                If DatabasePrimaryKeyValue IsNot Nothing Then
                    Return DatabasePrimaryKeyValue.ToString()
                Else
                    Return "N/A"
                End If
            End Get
        End Property

        ''' <summary>
        ''' Retourne l'<see cref="Lordaren.Elevage.Objets.Belterex.Secteur">agent</see>
        ''' affecté sur cette zone.
        ''' </summary>
        Public ReadOnly Property Agent() As Lordaren.Elevage.Objets.Belterex.Secteur
            Get
                ' The agent is looked up again on every read; nothing is cached.
                Return Lordaren.Elevage.Objets.Belterex.Secteur.GetSecteur(Me.NumeroAgent)
            End Get
        End Property

#End Region

#Region " Propriétés accessibles en lecture/écriture "

        ''' <summary>
        ''' Obtient ou définit l'id de la <see cref="Lordaren.Elevage.Objets.ControlePerfLait.ZoneCL">zone</see> affectée.
        ''' </summary>
        Public Property CodeZone() As Integer
            Get
                Return Me._CdZone
            End Get
            Set(ByVal value As Integer)
                ' A zone id that does not exist is stored as 0, and validation then rejects it.
                If Not ZoneCL.ZoneCLExists(value) Then
                    value = 0
                End If
                ' Notifications fire only when the value actually changes. Both names are raised
                ' because Zone is derived from the code.
                If Object.Equals(Me._CdZone, value) = False Then
                    Me.OnPropertyChanging(New String() {"CodeZone", "Zone"})
                    Me._CdZone = value
                    Me.OnPropertyChanged(New String() {"CodeZone", "Zone"})
                End If
            End Set
        End Property

        ''' <summary>
        ''' Obtient la <see cref="Lordaren.Elevage.Objets.ControlePerfLait.ZoneCL">zone</see> 
        ''' affectée sur cette activité.
        ''' </summary>
        Public ReadOnly Property Zone() As ZoneCL
            Get
                Dim uneZone As ZoneCL
                If ZoneCL.ZoneCLExists(Me.CodeZone) Then
                    uneZone = ZoneCL.GetZoneCL(Me.CodeZone)
                Else
                    ' Reading Zone has a side effect. If the stored code's zone no longer exists,
                    ' the code is reset to 0 without any change notification, and Nothing is
                    ' returned.
                    Me._CdZone = 0
                    uneZone = Nothing
                End If
                Return uneZone

            End Get
        End Property

#End Region

#Region " Méthodes d'accès aux données "

        ''' <summary>
        ''' Lit dans la base (et retourne) les données décrivant l'affectation d'un
        ''' <see cref="Lordaren.Elevage.Objets.Belterex.Secteur">agent</see> sur une
        ''' <see cref="Lordaren.Elevage.Objets.ControlePerfLait.ZoneCL">zone.</see>
        ''' </summary>
        ''' <param name="numAgent">Le n° de l'agent.</param>
        Private Shared Function ReadData(ByVal numAgent As String) As DataRow
            ' Returns the row for this agent, or Nothing when there is none; Load relies on that
            ' Nothing.
            Return EdeDataWorker.NewInstance().GetDataRow( _
                CommandType.StoredProcedure, _
                "ede.sp_get_CL_AGTS_ZONES", _
                New SqlParameter("@NumAgent", numAgent))
        End Function

        ''' <summary>
        ''' Charge et retourne une instance de l'objet <see cref="AgentZoneCL">AgentZoneCL</see>
        ''' à partir du n° de l'agent.
        ''' </summary>
        ''' <param name="numAgent">Le n° de l'agent à retourner.</param>
        Public Shared Function Load(ByVal numAgent As String) As AgentZoneCL
            Dim row As DataRow = ReadData(numAgent)
            ' Load returns Nothing when the agent has no assignment row.
            If row IsNot Nothing Then
                Return New AgentZoneCL(row, 1)
            End If

            Return Nothing
        End Function

#End Region

    End Class
End Namespace
