Imports System.Data
Imports Microsoft.Data.SqlClient
Imports GallaTor.Data.SqlServer.SqlServerWorker
Imports GallaTor.Extensions

Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Objets.Belterex

Namespace Elevage.Objets.References

    ''' <summary>
    ''' Représente l'affectation d'une commune à un établissement d'équarissage sur une durée donnée
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class EquarissageCommune
        Inherits EdeUpdatableDataEntity
        Implements GallaTor.Objets.Core.ICopyable(Of EquarissageCommune)

#Region "Champs"

        ''' <summary>
        ''' These fields are filled from the database row, by the binary serializer and by the
        ''' property setters. The end date holds DateTime.MinValue when the period is open.
        ''' </summary>
        Private _CodeInsee As String
        Private _CdEtabEquarissage As String
        Private _DtDebut As DateTime
        Private _DtFin As DateTime

#End Region

#Region "Constructeurs"
        
        ''' <summary>
        ''' Constructeur par défaut
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur décorant la classe de base
        ''' </summary>
        ''' <param name="dRow">Les données constitutives de l'objet</param>
        ''' <param name="rowPosition">La position de l'enregistrement dans le tableau de source de données</param>
        Private Sub New(dRow As DataRow, rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Constructeur privé de SerialisationInfo
        ''' </summary>
        ''' <param name="info">Le magasin d'informations de sérialisation</param>
        ''' <param name="context">Le contexte de sérailisation</param>
        Private Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region "Sérialization"
        ''' <summary>
        ''' Procède à la sérialisation de l'objet
        ''' </summary>
        ''' <param name="info">Le magasin d'informations de sérialisation</param>
        ''' <param name="context">Le contexte de sérailisation</param>
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Permet la sérialisation des données propres à cette entité
        ''' </summary>
        ''' <param name="writer">Le writer servant à la sérialisation</param>
        ''' <param name="context">Le contexte de sérialisation. Non requis</param>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            ' Base data is written first, then the fields in a fixed order.
            ' InternalDeserializeOwnedData must read them back in exactly the same order and
            ' types, so any change here must be matched there.
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            With writer
                .WriteOptimized(_CodeInsee)
                .WriteOptimized(_CdEtabEquarissage)
                .WriteOptimized(_DtDebut)
                .WriteOptimized(_DtFin)
            End With
        End Sub

        ''' <summary>
        ''' Permet la déserialisation des données propres à cette entité
        ''' </summary>
        ''' <param name="reader">La reader servant à la déserialisation</param>
        ''' <param name="context">Le contexte de sérialisation. Non requis</param>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            ' Same order as in InternalSerializeOwnedData: INSEE code, plant code, start date, end
            ' date.
            With reader
                _CodeInsee = .ReadOptimizedString()
                _CdEtabEquarissage = .ReadOptimizedString()
                _DtDebut = .ReadOptimizedDateTime()
                _DtFin = .ReadOptimizedDateTime()
            End With
        End Sub

        ''' <summary>
        ''' Retourne une copie de cet objet
        ''' </summary>
        ''' <returns>La copie réalisée</returns>
        Public Shadows Function Copy() As EquarissageCommune Implements GallaTor.Objets.Core.ICopyable(Of EquarissageCommune).Copy
            ' The cast assumes CopyCore returns an instance of this class.
            Return DirectCast(CopyCore(), EquarissageCommune)
        End Function
#End Region

#Region "Méthodes de lecture des propriétés spécifiques aux classes filles"
        ''' <summary>
        ''' Recharge les données originales de cette instance
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' The original row is read again by IdCommune, the row's key.
                Return ReadData(IdCommune)
            End Get
        End Property

        ''' <summary>
        ''' Permet de récupérer les données de la classe de base de manière systématique
        ''' </summary>
        ''' <param name="dRow">La source de données Base de DataTable</param>
        ''' <param name="rowPosition">La position de l'enregistrement contenant les informations dans de tableau source</param>
        ''' <exception cref="ArgumentNullException">dRow doit être renseigné pour charger l'instance</exception>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' The primary key is the row's own IdCommune, not the INSEE code, which may hold a
            ' letter (Corsica, "2A004"). IdCommune and IdentiteEntiteMetier both read this key.
            MyBase.SetObjectDatabasePrimaryKeyValue(CInt(dRow.Item("IdCommune")))
            _CodeInsee = dRow("CodeInsee").ToString()
            _CdEtabEquarissage = dRow("CdEtabEquarissage").ToString()
            _DtDebut = CDate(dRow("DtDebut"))
            ' A null end date is kept as Nothing, that is DateTime.MinValue, which the rest of the
            ' class treats as an open period with no end.
            _DtFin = If(dRow.IsNull("DtFin"), Nothing, CDate(dRow("DtFin")))
        End Sub

        ''' <summary>
        ''' Valide les données de l'enregistrement
        ''' </summary>
        ''' <param name="e">Les données de l'événement</param>
        Protected Overrides Sub OnValidating(e As GallaTor.Objets.Core.ValidatingEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")

            MyBase.OnValidating(e)

            ' Checks run in order and stop at the first failure, so the user sees one warning at a
            ' time. The field checks come before the two checks below because each of those
            ' queries the database.
            If (String.IsNullOrEmpty(_CodeInsee)) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(MyBase.WarnTitleSaisieIncomplete, "Le code INSEE de la commune est obligatoire !")
                e.Validated = False
                Return
            End If

            If (String.IsNullOrEmpty(_CdEtabEquarissage)) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(MyBase.WarnTitleSaisieIncomplete, "Le code d'établissement d'équarissage est obligatoire !")
                e.Validated = False
                Return
            End If

            ' A DateTime cannot be null, so Nothing here means DateTime.MinValue, the value of a
            ' start date that was never set.
            If (_DtDebut = Nothing) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(MyBase.WarnTitleSaisieIncomplete, "La date de début est obligatoire !")
                e.Validated = False
                Return
            End If

            ' The end date is only checked when it is set. The comparison is strict, so an end
            ' equal to the start, a single-day period, is accepted.
            If (_DtFin <> Nothing) Then
                If (_DtFin < _DtDebut) Then
                    GallaTor.UI.Core.UserMessage.MessageWarning(MyBase.WarnTitleSaisieNonValide, "La date de fin ne peut être inférieur à la date de début")
                    e.Validated = False
                    Return
                End If
            End If

            ' Asks the database whether this period overlaps another period of the same commune;
            ' any count above zero rejects the save.
            If (EstChevauchement(Me)) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(MyBase.WarnTitleSaisieNonValide, "La période de validité de ce compte est incompatible avec les autres périodes de cette commune !")
                e.Validated = False
                Return
            End If

            ' Asks the database whether this period fits the validity of the rendering plant it is
            ' assigned to; any count above zero rejects the save.
            If (EstIncoherent(Me)) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(MyBase.WarnTitleSaisieNonValide, "La période de validité de cette commune est incompatible avec l'établissement d'équarissage auquel elle est rattachée !")
                e.Validated = False
                Return
            End If
        End Sub

        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' The business identity is built from the numeric key rather than from the INSEE
                ' code string.
                Return IdCommune.ToNumberInvariantString()
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Lien Commune/Equarissage"
            End Get
        End Property
#End Region

#Region "Membres IEntiteEquarissage/ICodeIdentifiant/INomIdentifiant"

        Public ReadOnly Property IdCommune As Integer
            Get
                Return CType(Me.DatabasePrimaryKeyValue, Integer)
            End Get
        End Property

        Public Property CodeInsee As String
            Get
                Return _CodeInsee
            End Get
            Set(value As String)
                ' Change events are raised only when the value actually differs, so assigning the
                ' same code raises none.
                If (Not Object.Equals(_CodeInsee, value)) Then
                    MyBase.OnPropertyChanging("CodeInsee")
                    _CodeInsee = value
                    MyBase.OnPropertyChanged("CodeInsee")
                End If
            End Set
        End Property


        Public Property CodeEtablissementEquarissage As String
            Get
                Return _CdEtabEquarissage
            End Get
            Set(value As String)
                If (Not Object.Equals(_CdEtabEquarissage, value)) Then
                    ' The plant object and its name are derived from this code, so their change
                    ' notifications are raised with it, and anything bound to them is refreshed.
                    MyBase.OnPropertyChanging("CodeEtablissementEquarissage", "EtablissementEquarissage", "NomEtablissementEquarissage")
                    _CdEtabEquarissage = value
                    MyBase.OnPropertyChanged("CodeEtablissementEquarissage", "EtablissementEquarissage", "NomEtablissementEquarissage")
                End If
            End Set
        End Property

        Public ReadOnly Property EtablissementEquarissage As EquarissageEtablissement
            Get
                ' A code with no matching plant yields Nothing rather than a failed lookup.
                If (Not EquarissageEtablissement.EtablissementEquarissageExists(_CdEtabEquarissage)) Then
                    Return Nothing
                End If

                Return EquarissageEtablissement.GetEtablissementEquarissage(_CdEtabEquarissage)
            End Get
        End Property

        Public ReadOnly Property NomEtablissementEquarissage As String
            Get
                ' A marker text is returned when the code matches no plant, so a display still
                ' shows a value. The getter above runs twice here, each time with its own lookup.
                If (EtablissementEquarissage Is Nothing) Then
                    Return "## ERROR ##"
                End If

                Return EtablissementEquarissage.NomEtablissement
            End Get
        End Property

        Public Property DateDebut As DateTime
            Get
                Return _DtDebut
            End Get
            Set(ByVal value As DateTime)
                ' Object.Equals boxes both dates and compares their values, so the events fire
                ' only on a real change.
                If (Not Object.Equals(_DtDebut, value)) Then
                    MyBase.OnPropertyChanging("DateDebut")
                    _DtDebut = value
                    MyBase.OnPropertyChanged("DateDebut")
                End If
            End Set
        End Property

        Public Property DateFin As DateTime
            Get
                Return _DtFin
            End Get
            Set(ByVal value As DateTime)
                If (Not Object.Equals(_DtFin, value)) Then
                    MyBase.OnPropertyChanging("DateFin")
                    _DtFin = value
                    MyBase.OnPropertyChanged("DateFin")
                End If
            End Set
        End Property

#End Region

#Region "Méthodes de lecture des données"

        ''' <summary>
        ''' Retourne les données du rattachement
        ''' </summary>
        ''' <param name="id">Id du rattachement recherché</param>
        ''' <returns>Un enregistrement correspondant aux informations du rattachement</returns>
        Private Shared Function ReadData(id As Integer) As DataRow
            Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()
            Return dw.GetDataRow(CommandType.StoredProcedure,
                                        "ref.sp_get_EQUA_COMMUNE_Id",
                                         New SqlParameter("@IdCommune", id))
        End Function

#End Region

#Region "Fonctions 'shared' métiers"

        ''' <summary>
        ''' Retourne si les rattachements de la commune contiennent des chevauchements avec le rattachement fourni
        ''' </summary>
        ''' <param name="com">Rattachement à tester</param>
        ''' <returns>Vrai s'il existe des chevauchements</returns>
        Public Shared Function EstChevauchement(com As EquarissageCommune) As Boolean
            If (com Is Nothing) Then Throw New ArgumentNullException("com")

            'Création des variables communes de la requete
            Dim prmid As New SqlParameter("@IdCommune", SqlDbType.Int)
            Dim prmDtDebut As New SqlParameter("@DtDebut", SqlDbType.DateTime)
            Dim prmDtFin As New SqlParameter("@DtFin", SqlDbType.DateTime)
            ' Five characters, the same length that Load takes from a herd number.
            Dim prmCdInsee As New SqlParameter("@CodeInsee", SqlDbType.Char, 5)
            Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()

            prmid.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(com.IdCommune)
            prmDtDebut.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(com.DateDebut)
            prmDtFin.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(com.DateFin)
            prmCdInsee.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(com.CodeInsee)

            ' The procedure receives the commune id, its INSEE code and both dates, and its scalar
            ' result is read as a count.
            Return CInt(dw.ExecuteScalar(CommandType.StoredProcedure,
                                                     "dbo.sp_getchevauchement_EQUA_COMMUNE",
                                                     prmid, prmDtDebut, prmDtFin, prmCdInsee)) > 0
        End Function

        ''' <summary>
        ''' Retourne si la dernière période crée est incoherente avec L'ETBA d'équarissage
        ''' </summary>
        ''' <param name="com">La commune concernée</param>
        ''' <returns>Vrai si la période est incohérente</returns>
        ''' <exception cref="System.ArgumentNullException">paramètre <paramref name="com"/> non renseigné</exception>
        Public Shared Function EstIncoherent(com As EquarissageCommune) As Boolean
            If (com Is Nothing) Then Throw New ArgumentNullException("com")

            'Création des variables communes de la requete
            Dim prmcdEtab As New SqlParameter("@CdEtabEquarissage", SqlDbType.VarChar, 10)
            Dim prmDtDebut As New SqlParameter("@DtDebut", SqlDbType.DateTime)
            Dim prmDtFin As New SqlParameter("@DtFin", SqlDbType.DateTime)
            Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()

            prmcdEtab.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(com.CodeEtablissementEquarissage)
            prmDtDebut.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(com.DateDebut)
            prmDtFin.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(com.DateFin)

            ' Only the plant code and the dates are sent; the commune itself plays no part in this
            ' check.
            Return CInt(dw.ExecuteScalar(CommandType.StoredProcedure,
                                                     "dbo.sp_getIncoherent_EQUA_COMMUNE",
                                                     prmcdEtab, prmDtDebut, prmDtFin)) > 0
        End Function

        ''' <summary>
        ''' Retourne la commune correspondant aux critères passés en paramètres
        ''' </summary>
        ''' <param name="cdInsee">code INSEE à lire</param>
        ''' <returns>Le rattachement correspondant</returns>
        Public Shared Function Load(cdInsee As String, dtRech As DateTime) As EquarissageCommune
            Return InternalLoad(cdInsee, dtRech)
        End Function

        ''' <summary>
        ''' Retourne la commune correspondant aux critères passés en paramètres
        ''' </summary>
        ''' <param name="numChept">Identifiant du cheptel de la commune à lire</param>
        ''' <returns>Le rattachement correspondant</returns>
        Public Shared Function Load(numChept As IdentifiantCheptel, dtRech As DateTime) As EquarissageCommune
            If (numChept Is Nothing) Then Throw New ArgumentNullException("numChept")
            ' The first five characters of the herd number are taken as the commune's INSEE code,
            ' so "01004123" gives "01004". A number shorter than five characters makes Substring
            ' throw.
            Return InternalLoad(numChept.Numero.Substring(0, 5), dtRech)
        End Function

        ''' <summary>
        ''' Retourne la commune correspondant aux critères passés en paramètres
        ''' </summary>
        ''' <param name="cdInsee">code INSEE à lire</param>
        ''' <param name="dtRech">Période de validité devant correspondre au rattachement</param>
        ''' <returns>Le rattachement correspondant</returns>
        Private Shared Function InternalLoad(cdInsee As String, dtRech As DateTime) As EquarissageCommune
            ' Reads the assignment of the commune that is valid on dtRech.
            Dim dr As DataRow = EdeDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure,
                                      "ref.sp_get_EQUA_COMMUNE_CommuneDt",
                                      New SqlParameter("@CodeInsee", cdInsee),
                                      New SqlParameter("@DtRech", dtRech))

            If (dr IsNot Nothing) Then
                ' A single row is read, so its position is fixed at 1.
                Return New EquarissageCommune(dr, 1)
            End If

            ' Nothing when no assignment covers the requested date.
            Return Nothing
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Collection de rattachements de communes à un établissement d'équarissage
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class EquarissageCommuneCollection

        Inherits BaseEdeUpdatableDataEntityCollection(Of EquarissageCommune)

#Region "Constructeurs"

        ''' <summary>
        ''' Constructeur privé (pour le moment) décorant la classe de base
        ''' </summary>
        Private Sub New()
            ' Private so that instances are only obtained through NewInstance and Load.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur privé de SerialisationInfo
        ''' </summary>
        ''' <param name="info">Le magasin d'informations de sérialisation</param>
        ''' <param name="context">Le contexte de sérailisation</param>
        Private Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region "Sérialization"
        ''' <summary>
        ''' Procède à la sérialisation de l'objet
        ''' </summary>
        ''' <param name="info">Le magasin d'informations de sérialisation</param>
        ''' <param name="context">Le contexte de sérailisation</param>
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region "Fabriques"

        ''' <summary>
        ''' Crée une nouvelle instance de la collection
        ''' </summary>
        ''' <returns>La collection créée</returns>
        Public Overloads Shared Function NewInstance() As EquarissageCommuneCollection
            Return New EquarissageCommuneCollection
        End Function

        ''' <summary>
        ''' Crée une nouvelle instance de la collection peuplée avec le contenu du tableau
        ''' </summary>
        ''' <param name="queryResult">Le résultat de requête à charger dans la collection</param>
        ''' <returns>La collection créée</returns>
        Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of EquarissageCommune)) As EquarissageCommuneCollection
            Dim c As EquarissageCommuneCollection = NewInstance()
            c.InitializeCollection(queryResult)
            Return c
        End Function

        ''' <summary>
        ''' Initialise une nouvelle collection
        ''' </summary>
        ''' <returns>La collection créée et initialisée</returns>
        Public Overloads Shared Function Load() As EquarissageCommuneCollection
            ' Every assignment of every commune, with no filter.
            Return InternalLoad(Nothing)
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <param name="handler">L'évènement à gérer</param>
        ''' <returns>La collection créée et initialisée</returns>
        Public Overloads Shared Function Load(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EquarissageCommuneCollection
            Return InternalLoad(handler)
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <returns>La collection créée et initialisée</returns>
        Public Overloads Shared Function Load(cdInsee As String) As EquarissageCommuneCollection
            Return InternalLoad(cdInsee, Nothing)
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <param name="handler">L'évènement à gérer</param>
        ''' <returns>La collection créée et initialisée</returns>
        Public Overloads Shared Function Load(cdInsee As String,
                                              handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EquarissageCommuneCollection
            Return InternalLoad(cdInsee, handler)
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <returns>La collection créée et initialisée</returns>
        Public Overloads Shared Function Load(etab As EquarissageEtablissement) As EquarissageCommuneCollection
            Return InternalLoad(etab, Nothing)
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <param name="handler">L'évènement à gérer</param>
        ''' <returns>La collection créée et initialisée</returns>
        Public Overloads Shared Function Load(etab As EquarissageEtablissement,
                                              handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EquarissageCommuneCollection
            Return InternalLoad(etab, handler)
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <returns>La collection créée et initialisée</returns>
        Public Overloads Shared Function Load(etab As EquarissageEtablissement, dtRech As DateTime) As EquarissageCommuneCollection
            Return InternalLoad(etab, dtRech, Nothing)
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <param name="handler">L'évènement à gérer</param>
        ''' <returns>La collection créée et initialisée</returns>
        Public Overloads Shared Function Load(etab As EquarissageEtablissement,
                                              dtRech As DateTime,
                                              handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EquarissageCommuneCollection
            Return InternalLoad(etab, dtRech, handler)
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <param name="handler">L'évènement à gérer</param>
        ''' <returns>La collection créée et initialisée</returns>
        Private Overloads Shared Function InternalLoad(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EquarissageCommuneCollection
            Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim c As EquarissageCommuneCollection = NewInstance()

            ConnectDataProcessingEvents(c, dw, handler)
            Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "ref.sp_getcol_EQUA_COMMUNE_All")

            ' Nothing, not an empty collection, signals a failed read; callers must test for it.
            If (dt Is Nothing) Then
                c = Nothing
            Else
                c.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(c, dw, handler)
            Return c
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <param name="handler">L'évènement à gérer</param>
        ''' <returns>La collection créée et initialisée</returns>
        Private Overloads Shared Function InternalLoad(cdInsee As String, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EquarissageCommuneCollection
            ' Only Nothing is rejected; an empty code is passed on to the procedure as it is.
            If (cdInsee Is Nothing) Then Throw New ArgumentNullException("cdInsee")

            Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim c As EquarissageCommuneCollection = NewInstance()

            ConnectDataProcessingEvents(c, dw, handler)
            ' Every period of the commune, with no date filter.
            Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "ref.sp_getcol_EQUA_COMMUNE_CommuneAll",
                                                  New SqlParameter("@CodeInsee", cdInsee))

            If (dt Is Nothing) Then
                c = Nothing
            Else
                c.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(c, dw, handler)
            Return c
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <param name="handler">L'évènement à gérer</param>
        ''' <returns>La collection créée et initialisée</returns>
        Private Overloads Shared Function InternalLoad(etab As EquarissageEtablissement,
                                                       handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EquarissageCommuneCollection
            If (etab Is Nothing) Then Throw New ArgumentNullException("etab")

            Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim c As EquarissageCommuneCollection = NewInstance()

            ConnectDataProcessingEvents(c, dw, handler)
            ' Every period of the plant, with no date filter.
            Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "ref.sp_getcol_EQUA_COMMUNE_EtabAll",
                                                  New SqlParameter("@CdEtabEquarissage", etab.IdEtablissementEquarissage))

            If (dt Is Nothing) Then
                c = Nothing
            Else
                c.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(c, dw, handler)
            Return c
        End Function

        ''' <summary>
        ''' Initie la création d'une nouvelle collection en gérant l'événement fourni
        ''' </summary>
        ''' <param name="handler">L'évènement à gérer</param>
        ''' <returns>La collection créée et initialisée</returns>
        Private Overloads Shared Function InternalLoad(etab As EquarissageEtablissement,
                                                       dtRech As DateTime,
                                                       handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EquarissageCommuneCollection
            If (etab Is Nothing) Then Throw New ArgumentNullException("etab")
            ' A DateTime cannot be null, so what is rejected here is the unset value
            ' DateTime.MinValue, reported as a missing argument.
            If (dtRech = Nothing) Then Throw New ArgumentNullException("dtRech")

            Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim c As EquarissageCommuneCollection = NewInstance()

            ConnectDataProcessingEvents(c, dw, handler)
            ' Only the plant's assignments valid on dtRech are returned.
            Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "ref.sp_getcol_EQUA_COMMUNE_EtabDt",
                                                  New SqlParameter("@CdEtabEquarissage", etab.IdEtablissementEquarissage),
                                                  New SqlParameter("@DtRech", dtRech))

            If (dt Is Nothing) Then
                c = Nothing
            Else
                c.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(c, dw, handler)
            Return c
        End Function

#End Region

    End Class

End Namespace
