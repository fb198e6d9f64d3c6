Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Lordaren.Elevage.Data
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

Namespace Objets.ManifElevage

    ''' <summary>Exposant d'une manifestation</summary>
    <Serializable()> _
    Public NotInheritable Class Exposant
        Inherits BaseExposant
        Implements ICopyable(Of Exposant)

#Region " Constructeurs "
        ''' <summary>Constructeur usuel d'une instance vierge</summary>
        ''' <remarks>Utilisé pour la déserialisation (binaire, ...)</remarks>
        Private Sub New()
            ' Private, so outside code cannot create a blank exhibitor directly.
            MyBase.New()
        End Sub

        ''' <summary>Constructeur pour instancier un objet depuis une DataRow</summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

#End Region '"Constructeurs"

#Region " Serialization "
        ''' <summary>Constructeur normalement non accessible utilisé pour la déserialisation binaire</summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context) ' Mandatory
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context) ' Mandatory
        End Sub

        ''' <summary>
        ''' No fields of its own to write, so only the base data is serialized.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context) ' Mandatory base call
        End Sub
#End Region '"Serialization"

#Region " Copie Exacte "
        ''' <summary>Copie cet objet sans toucher à la propriété 'DatabasePrimaryKeyValue'</summary>
        ''' <remarks>L'objet ainsi créée est identique à l'objet d'origine,
        ''' notamment du point de vue de la méthode Equals</remarks>
        Public Shadows Function Copy() As Exposant Implements ICopyable(Of Exposant).Copy
            ' DirectCast throws InvalidCastException if CopyCore returns anything other than an
            ' Exposant.
            Return DirectCast(CopyCore(), Exposant)
        End Function
#End Region 'Copie Exacte

#Region " Membres de BaseEntity "
        ''' <summary>Rechargement depuis la base de données non supporté pour un exposant</summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' An exhibitor is never rebuilt from its own row; this getter goes straight to the
                ' no-reload exception call. Return Nothing only gives the getter a value to
                ' return.
                ThrowNoReloadSupportException()
                Return Nothing 'Pour éviter un warning
            End Get
        End Property

        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' Saving goes through the same no-reload call instead of any database write. False is
            ' returned only if that call comes back.
            ThrowNoReloadSupportException()
            Return False
        End Function

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The business identity is the holder herd number converted to IdentifiantTiers
                ' and formatted by its ToString.
                Return CType(NumeroCheptelDetenteur, IdentifiantTiers).ToString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Exposant à une manifestation"
            End Get
        End Property
#End Region

    End Class

    ''' <summary>Collection des exposants d'une manifestation</summary>
    <Serializable()> _
    Public NotInheritable Class ExposantCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of Exposant)

#Region " Constructeurs "
        ''' <summary>Constructeur usuel d'une instance vierge</summary>
        ''' <remarks>Utilisé pour la déserialisation (binaire, ...)</remarks>
        Private Sub New()
            MyBase.New()
        End Sub
#End Region '"Constructeurs"

#Region " Serialization "
        ''' <summary>Constructeur normalement non accessible utilisé pour la déserialisation binaire</summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context) ' Mandatory
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context) ' Mandatory
        End Sub
#End Region '"Serialization"

#Region " Nouvelles instances "
        ''' <summary>Crée une nouvelle instance de liste des exposants vierge</summary>
        Public Shared Shadows Function NewInstance() As ExposantCollection
            Return New ExposantCollection()
        End Function

        ''' <summary>Crée une nouvelle instance de ExposantCollection à partir d'un résultat de requête LINQ</summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of Exposant)) As ExposantCollection
            Dim col As ExposantCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function
#End Region '"Nouvelles instances"

#Region " Chargements "
#Region " Méthodes avec passage d'une instance déjà existante de l'évènement "
        ''' <summary>Charge tous les exposants d'une manifestation</summary>
        ''' <param name="evt">Evènement</param>
        ''' <returns>Liste des exposants de l'évènement donné</returns>
        Public Shared Shadows Function Load(ByVal evt As Evenement) As ExposantCollection
            Return InternalLoad(evt, Nothing)
        End Function

        ''' <summary>Charge tous les exposants d'une manifestation</summary>
        ''' <param name="evt">Evènement</param>
        ''' <param name="handler">Gestionnaire pour la gestion des évènements de (dé)sérialisation</param>
        ''' <returns>Liste des exposants de l'évènement donné</returns>
        Public Shared Shadows Function Load( _
            ByVal evt As Evenement, _
            ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) _
            As ExposantCollection

            Return InternalLoad(evt, handler)
        End Function

        ''' <summary>Charge tous les exposants d'une manifestation pour une catégorie de race</summary>
        ''' <param name="evt">Evènement</param>
        ''' <param name="grp">Groupe de race</param>
        ''' <returns>Liste des exposants d'un groupe de race donné dans un évènement donné</returns>
        Public Shared Shadows Function Load(ByVal evt As Evenement, ByVal grp As Groupe) As ExposantCollection
            ' The pseudo group built by Groupe.AllGroup has no race, so its CodeRace is empty and
            ' an empty @RaceSujet is sent.
            Return InternalLoad(evt, grp, Nothing)
        End Function

        ''' <summary>Charge tous les exposants d'une manifestation pour une catégorie de race</summary>
        ''' <param name="evt">Evènement</param>
        ''' <param name="grp">Groupe de race</param>
        ''' <param name="handler">Gestionnaire pour la gestion des évènements de (dé)sérialisation</param>
        ''' <returns>Liste des exposants d'un groupe de race donné dans un évènement donné</returns>
        Public Shared Shadows Function Load( _
            ByVal evt As Evenement, _
            ByVal grp As Groupe, _
            ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) _
            As ExposantCollection

            Return InternalLoad(evt, grp, handler)
        End Function
#End Region '"Méthodes avec passage d'une instance déjà existante de l'évènement"

#Region "Implémentation + Retour"

        Private Shared Function InternalLoad( _
            ByVal evt As Evenement, _
            ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) _
            As ExposantCollection

            ' Checked before a data worker is created, so a missing event costs no database call.
            If evt Is Nothing Then Throw New ArgumentNullException("evt")

            Dim objDataWorker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim col As ExposantCollection = NewInstance()
            ' Events are connected before the query and disconnected after Fill, so the handler
            ' stays attached through both the read and the fill.
            ConnectDataProcessingEvents(col, objDataWorker, handler)
            Dim dt As DataTable = objDataWorker.GetDataTable(handler, _
                                                             CommandType.StoredProcedure, _
                                                             "ede.sp_getcol_MANELV_Exposant_Event", _
                                                             New SqlParameter("@CdEvenement", evt.IdEvenement))
            ' Nothing, not an empty collection, is returned when the procedure gives no table, so
            ' callers must test for both.
            If dt Is Nothing Then
                col = Nothing
            Else
                ' True is passed here, whereas GroupeCollection passes False to keep the read
                ' order.
                col.Fill(True, dt)
            End If
            DisconnectDataProcessingEvents(col, objDataWorker, handler)
            Return col
        End Function

        Private Shared Function InternalLoad( _
            ByVal evt As Evenement, _
            ByVal grp As Groupe, _
            ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) _
            As ExposantCollection

            If evt Is Nothing Then Throw New ArgumentNullException("evt")
            ' Both arguments are checked before any database work starts.
            If grp Is Nothing Then Throw New ArgumentNullException("grp")

            Dim objDataWorker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim col As ExposantCollection = NewInstance()
            ConnectDataProcessingEvents(col, objDataWorker, handler)
            Dim dt As DataTable = objDataWorker.GetDataTable(handler, _
                                                             CommandType.StoredProcedure, _
                                                             "ede.sp_getcol_MANELV_Exposant_EventRace", _
                                                             New SqlParameter("@CdEvenement", evt.IdEvenement), _
                                                             New SqlParameter("@RaceSujet", grp.CodeRace))
            ' Same contract as the event-only load: Nothing when no table comes back.
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If
            DisconnectDataProcessingEvents(col, objDataWorker, handler)
            Return col
        End Function

#End Region '"Implémentation + Retour"
#End Region '"Chargements"
    End Class
End Namespace
