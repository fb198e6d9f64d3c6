' A reference entity for the daily working time that applies over a validity date range, stored
' through stored procedures. It loads by id or by a search date and fills its fields from a
' DataRow, reading the working time as a minute count. Before saving it validates in a fixed
' order: working time present and above zero, start date set, end not before start, and no overlap
' with other periods, checked in the database. Setters raise Changing and Changed only when the
' value actually differs.
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.Data.SqlServer
Imports GallaTor.UI.Core
Imports GallaTor.Extensions
Imports Lordaren.Elevage.Data
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.ControlePerfLait

    <Serializable()>
    Public NotInheritable Class RefTpsTravailJour
        Inherits EdeUpdatableDataEntity
        Implements ICopyable(Of RefTpsTravailJour)

#Region " Fields "

        ''' <summary>
        ''' A Nothing _DtFinValidite stands for a null end date in the database; validation skips
        ''' the end-before-start check in that case.
        ''' </summary>
        Private _DtDebutValidite As Date
        Private _DtFinValidite As Date
        Private _TpsTravailJour As Duree
        Private _Commentaire As String

#End Region

#Region " Constructeurs "

        Public Sub New()
            MyBase.New()
            ' Nécessaire à la désérialisation binaire.
        End Sub

        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Méthodes & Fonctions "

#Region "Objet Métier"

#Region "Sérialisation binaire"

        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' The field order must match InternalDeserializeOwnedData: start date, end date, duration,
        ''' comment.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then
                Throw New ArgumentNullException("writer")
            End If
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_DtDebutValidite)
            writer.WriteOptimized(_DtFinValidite)
            writer.WriteObject(_TpsTravailJour)
            writer.WriteOptimized(_Commentaire)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then
                Throw New ArgumentNullException("reader")
            End If
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                ' Reads the fields back in the same order they were written.
                _DtDebutValidite = .ReadOptimizedDateTime()
                _DtFinValidite = .ReadOptimizedDateTime()
                _TpsTravailJour = CType(.ReadObject(), Duree)
                _Commentaire = .ReadOptimizedString()
            End With
        End Sub

#End Region

        Public Function Copy() As RefTpsTravailJour Implements ICopyable(Of RefTpsTravailJour).Copy
            Return CType(MyBase.CopyCore(), RefTpsTravailJour)
        End Function

#Region " Logique d'accès en base "

        ''' <summary>
        ''' Lecture des données dans la base de données.
        ''' </summary>
        ''' <returns>DataRow</returns>
        Protected Overloads Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Re-reads the row for the current primary key through ReadData.
                Return ReadData(Me.IdTpsTravailJour)
            End Get
        End Property

        ''' <summary>
        ''' Remplissage de l'objet métier depuis le DataRow passé en paramètre
        ''' </summary>
        ''' <param name="dRow">DataRow contenant les données de l'objet métier</param>
        ''' <param name="rowPosition">Entier indiquant la position de la nouvelle ligne dans la table</param>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If (dRow Is Nothing) Then
                Throw New ArgumentNullException("dRow")
            End If
            ' The primary key is set first so that IdTpsTravailJour reflects the loaded row.
            MyBase.SetObjectDatabasePrimaryKeyValue(CType(dRow("IdTpsTravailJour"), Integer))
            _DtDebutValidite = CType(dRow("DtDebutValidite"), Date)
            ' A null end date becomes Nothing, meaning Date's default value, which the rest of the
            ' class treats as "no end date".
            _DtFinValidite = If(dRow.IsNull("DtFinValidite") = False, CType(dRow("DtFinValidite"), Date), Nothing)
            ' The column is read as a minute count and stored as a Duree with only the minutes
            ' part set.
            _TpsTravailJour = New Duree(0, 0, CType(dRow("TpsTravailJour"), Integer), 0)
            ' A null comment becomes String.Empty, so the property is never Nothing after a load.
            _Commentaire = If(dRow.IsNull("Commentaire") = False, dRow("Commentaire").ToString(), String.Empty)
        End Sub

#End Region

        ''' <summary>
        ''' The checks run in order, and the first failure shows one warning and stops. The overlap
        ''' check queries the database only after all the local checks pass.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If
            MyBase.OnValidating(e)

            If (Me.TpsTravailJour Is Nothing) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le temps de travail par jour est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
            ' A zero or negative total in seconds is rejected; for example, a Duree of 0 minutes
            ' fails here.
            If (Me.TpsTravailJour.DureeTotaleSecondes <= 0) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le temps de travail par jour doit être supérieur à 0 minutes !")
                e.Validated = False
                Exit Sub
            End If
            ' Comparing a Date with Nothing compares it with Date's default value, so an unset
            ' start date is caught here.
            If (Me.DateDebutValidite = Nothing) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date de début de validité du temps de travail par jour est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
            ' Runs only when an end date is set. Equal start and end dates are accepted; only an
            ' end strictly before the start is rejected.
            If (Me.DateFinValidite <> Nothing) AndAlso (Me.DateFinValidite < Me.DateDebutValidite) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date de fin d'activité ne peut être inférieure à la date de début d'activité")
                e.Validated = False
                Exit Sub
            End If
            If RefTpsTravailJour.EstChevauchement(Me) = True Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La période de validité de ce temps de travail/jour est incompatible avec les autres périodes de ce temps de travail/jour !")
                e.Validated = False
                Exit Sub
            End If
        End Sub

#End Region

#End Region

#Region " Propriétés "

#Region "Objet Métier"

        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return Me.IdTpsTravailJour.ToNumberInvariantString()
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Ref. Temps Travail/Jour"
            End Get
        End Property

#End Region

        Public ReadOnly Property IdTpsTravailJour As Integer
            Get
                Return CType(MyBase.DatabasePrimaryKeyValue, Integer)
            End Get
        End Property

        Public Property DateDebutValidite As Date
            Get
                Return _DtDebutValidite
            End Get
            Set(ByVal value As Date)
                ' Object.Equals compares values; Changing is raised before the assignment and
                ' Changed after it, and only when the value differs.
                If (Object.Equals(_DtDebutValidite, value) = False) Then
                    MyBase.OnPropertyChanging("DateDebutValidite")
                    _DtDebutValidite = value
                    MyBase.OnPropertyChanged("DateDebutValidite")
                End If
            End Set
        End Property

        Public Property DateFinValidite As Date
            Get
                Return _DtFinValidite
            End Get
            Set(ByVal value As Date)
                If (Object.Equals(_DtFinValidite, value) = False) Then
                    MyBase.OnPropertyChanging("DateFinValidite")
                    _DtFinValidite = value
                    MyBase.OnPropertyChanged("DateFinValidite")
                End If
            End Set
        End Property

        Public Property TpsTravailJour As Duree
            Get
                Return _TpsTravailJour
            End Get
            Set(ByVal value As Duree)
                If (Object.Equals(_TpsTravailJour, value) = False) Then
                    MyBase.OnPropertyChanging("TpsTravailJour")
                    _TpsTravailJour = value
                    MyBase.OnPropertyChanged("TpsTravailJour")
                End If
            End Set
        End Property

        Public Property Commentaire As String
            Get
                Return _Commentaire
            End Get
            Set(ByVal value As String)
                If (Object.Equals(_Commentaire, value) = False) Then
                    MyBase.OnPropertyChanging("Commentaire")
                    _Commentaire = value
                    MyBase.OnPropertyChanged("Commentaire")
                End If
            End Set
        End Property

#End Region

#Region " Accès aux données "

        ''' <summary>
        ''' Lecture des données.
        ''' </summary>
        ''' <returns>DataRow des données</returns>
        Private Shared Function ReadData(ByVal id As Integer) As DataRow
            Dim sqlWorker As SqlServerWorker = EdeDataWorker.NewInstance()
            Return sqlWorker.GetDataRow(CommandType.StoredProcedure, "ref.sp_get_CL_TPS_TRAVAIL_JOUR_Id", _
                                        New SqlParameter("@IdTpsTravailJour", id))
        End Function

        ''' <summary>
        ''' Sends the entity's id, start date and end date to a stored procedure that returns a
        ''' count. Any count above zero counts as an overlap.
        ''' </summary>
        Public Shared Function EstChevauchement(ByVal tps As RefTpsTravailJour) As Boolean
            If (tps Is Nothing) Then
                Throw New ArgumentNullException("tps")
            End If
            Dim pIdTpsTravailJour As SqlParameter = New SqlParameter("@IdTpsTravailJour", SqlDbType.Int)
            Dim pDateDebutValidite As SqlParameter = New SqlParameter("@DtDebutValidite", SqlDbType.DateTime)
            Dim pDateFinValidite As SqlParameter = New SqlParameter("@DtFinValidite", SqlDbType.DateTime)

            Dim sqlWorker As EdeDataWorker = EdeDataWorker.NewInstance
            pIdTpsTravailJour.Value = SqlServerWorker.FillParameter(tps.IdTpsTravailJour)
            pDateDebutValidite.Value = SqlServerWorker.FillParameter(tps.DateDebutValidite)
            pDateFinValidite.Value = SqlServerWorker.FillParameter(tps.DateFinValidite)

            Dim nbLignesRelatives As Integer = CInt(sqlWorker.ExecuteScalar( _
                                                    CommandType.StoredProcedure, "dbo.sp_getchevauchement_CL_TPS_TRAVAIL_JOUR", _
                                                    pIdTpsTravailJour, pDateDebutValidite, pDateFinValidite))
            Return (nbLignesRelatives > 0)
        End Function

#End Region

#Region " Fabriques & Chargements "

        ''' <summary>
        ''' Returns Nothing when no row matches; otherwise it builds the entity from the row at
        ''' position 1.
        ''' </summary>
        Public Shared Function Load(ByVal id As Integer) As RefTpsTravailJour
            Dim dRow As DataRow = ReadData(id)
            If (dRow Is Nothing) Then
                Return Nothing
            End If
            Return New RefTpsTravailJour(dRow, 1)
        End Function

        ''' <summary>
        ''' Public entry point for loading by date; it delegates to InternalLoad.
        ''' </summary>
        Public Shared Function Load(ByVal dtRech As Date) As RefTpsTravailJour
            Return InternalLoad(dtRech)
        End Function

        Private Shared Function InternalLoad(ByVal dtRech As Date) As RefTpsTravailJour
            ' The worker is cast to SqlServerWorker to call GetDataRow with the search date; the
            ' stored procedure decides which record applies to dtRech.
            Dim dRow As DataRow = CType(EdeDataWorker.NewInstance(),
                                        SqlServerWorker).GetDataRow(CommandType.StoredProcedure,
                                                                    "ref.sp_get_CL_TPS_TRAVAIL_JOUR_DtRech",
                                                                    New SqlParameter("@DtRech", dtRech))
            ' No record for that date gives Nothing rather than an exception.
            If (dRow Is Nothing) Then
                Return Nothing
            End If
            Return New RefTpsTravailJour(dRow, 1)
        End Function

#End Region

    End Class

End Namespace
