Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports Lordaren.InterServices
Imports Microsoft.Data.SqlClient


Namespace Elevage.Objets.GestionCheptel
    ''' <summary>
    ''' One membership of a herd in the C.F.G agreement, read from a row of ede.CFG_ADHESION.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class AdhesionCfg
        Inherits EdeUpdatableDataEntity
        Implements GallaTor.Objets.Core.ICopyable(Of AdhesionCfg)

        Private _NumeroCheptel As IdentifiantCheptel
        Private _NumCFG As String
        Private _Comptable As String
        ''' <summary>
        ''' Held as text, not as a Date; it stays Nothing when the column is null.
        ''' </summary>
        Private _DtCloture As String
        Private _DtAdhesion As Date
        ''' <summary>
        ''' A null column gives Nothing, which for a Date is Date.MinValue; that value means there
        ''' is no radiation date.
        ''' </summary>
        Private _DtRadiation As Date
        Private _Commentaire As String
        Private _ConventionOk As Boolean

#Region "Constructors"
        ''' <summary>
        ''' Constructeur vide.
        ''' </summary>
        Public Sub New()
            ' Public so that a new membership can be built before it exists in the database.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Instanciation d'une adhésion Cfg à partir d'un DataRow.
        ''' </summary>
        ''' <param name="dRow">Enregistrement  de données desquelles est issue l'objet.</param>
        ''' <param name="rowPosition">Pour information, position de l'enregistrement  dans la table (débute à 1).</param>
        Private Sub New(dRow As DataRow, rowPosition As Integer)
            ' rowPosition starts at 1; the Load functions always pass 1 because they read a single
            ' row.
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Initialise une nouvelle instance de la classe à partir de données sérialisées.
        ''' </summary>
        ''' <param name="info">Objet SerializationInfo pour manipuler les données sérialisées.</param>
        ''' <param name="context">Contexte source de la sérialisation.</param>
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Sérialise les données de l'instance pour la sérialisation.
        ''' </summary>
        ''' <param name="info">Objet SerializationInfo pour manipuler les données sérialisées.</param>
        ''' <param name="context">Contexte source de la sérialisation.</param>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Sérialise les données spécifiques à l'objet.
        ''' C'est cette méthode qu'il faut redéfinir pour prendre en compte de nouvelles données
        ''' lors de la sérialisation de l'objet.
        ''' </summary>
        ''' <param name="writer">Le flux de données sérialisées.</param>
        ''' <param name="context">Le contexte de la sérialisation.</param>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            If (writer Is Nothing) Then
                Throw New ArgumentNullException(NameOf(writer))
            End If
            ' The base data is written first, and InternalDeserializeOwnedData reads it first.
            MyBase.InternalSerializeOwnedData(writer, context)
            ' These writes must stay in the same order and use matching types as the reads in
            ' InternalDeserializeOwnedData. A new field is added at the same position in both
            ' methods, or older streams will be read wrongly.
            writer.WriteObject(_NumeroCheptel)
            writer.WriteOptimized(_NumCFG)
            writer.WriteOptimized(_Comptable)
            writer.WriteOptimized(_DtCloture)
            writer.WriteOptimized(_DtAdhesion)
            writer.WriteOptimized(_DtRadiation)
            writer.WriteOptimized(_Commentaire)
            ' Written with plain Write, so it is read back with ReadBoolean and not with an
            ' optimized read.
            writer.Write(_ConventionOk)
        End Sub

        ''' <summary>
        ''' Désérialise les données spécifiques à l'objet.
        ''' C'est cette méthode qu'il faut redéfinir pour prendre en compte de nouvelles données
        ''' lors de la déserialisation de l'objet.
        ''' </summary>
        ''' <param name="reader">Le flux de données sérialisées.</param>
        ''' <param name="context">Le contexte de la sérialisation.</param>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If (reader Is Nothing) Then
                Throw New ArgumentNullException(NameOf(reader))
            End If
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                ' The cast throws if the stream holds an object of another type at this position.
                _NumeroCheptel = CType(.ReadObject(), IdentifiantCheptel)
                _NumCFG = .ReadOptimizedString()
                _Comptable = .ReadOptimizedString()
                _DtCloture = .ReadOptimizedString()
                _DtAdhesion = .ReadOptimizedDateTime()
                _DtRadiation = .ReadOptimizedDateTime()
                _Commentaire = .ReadOptimizedString()
                _ConventionOk = .ReadBoolean()
            End With
        End Sub

#End Region

#Region "Copy"
        Public Shadows Function Copy() As AdhesionCfg Implements GallaTor.Objets.Core.ICopyable(Of AdhesionCfg).Copy
            ' Shadows the base Copy so that the copy is returned as an AdhesionCfg.
            Return CType(MyBase.CopyCore(), AdhesionCfg)
        End Function
#End Region

#Region "Reload"

        ''' <summary>
        ''' Provide an implementation to get a new DataRow object for the Reload() method.
        ''' </summary>
        ''' <returns>A new DataRow object containing latest data.</returns>
        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                ' A reload reads the row again by its Id, through the same procedure that Load(id)
                ' uses.
                Return ReadData(Me.Id)
            End Get
        End Property
#End Region

#Region "Fill Object"
        ''' <summary>
        ''' Remplissage de l'objet depuis un DataRow. 
        ''' </summary>
        ''' <param name="dRow">DataRow contenant les valeurs.</param>
        ''' <param name="rowPosition">Pour information, position de l'enregistrement dans la table (débute à 1).</param>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            If (dRow Is Nothing) Then
                Throw New ArgumentNullException(NameOf(dRow))
            End If
            ' A DBNull ID makes this cast throw, so the row must carry a key.
            MyBase.SetObjectDatabasePrimaryKeyValue(CType(dRow("ID"), Integer))
            ' The country code is always "FR"; the Cheptel column holds only the number.
            _NumeroCheptel = New IdentifiantCheptel("FR", dRow("Cheptel").ToString)
            ' A null NumCFG becomes an empty string, because DBNull.ToString returns String.Empty.
            _NumCFG = dRow("NumCFG").ToString
            _Comptable = If(Not dRow.IsNull("Comptable"), dRow("Comptable").ToString(), String.Empty)
            ' Unlike Comptable and Commentaire, a null closing date stays Nothing, not
            ' String.Empty.
            _DtCloture = If(Not dRow.IsNull("DtCloture"), dRow("DtCloture").ToString(), Nothing)
            ' CDate throws on DBNull, so DtAdhesion must never be null in the table.
            _DtAdhesion = CDate(dRow("DtAdhesion"))
            _DtRadiation = If(Not dRow.IsNull("DtRadiation"), CDate(dRow("DtRadiation")), Nothing)
            _Commentaire = If(Not dRow.IsNull("Commentaire"), dRow("Commentaire").ToString(), String.Empty)
            ' CBool also throws on DBNull, so ConventionOK must be filled.
            _ConventionOk = CBool(dRow("ConventionOK"))
        End Sub

#End Region

#Region "Properties"

#Region "Identification"

        ''' <summary>
        ''' Obtient l'identité de l'entité métier.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' The business identity is only the numeric key, so an entity that is not yet
                ' saved has whatever key the base holds.
                Return Id.ToNumberInvariantString()
            End Get
        End Property

        ''' <summary>
        ''' Obtient le type de l'entité métier (par exemple "Cheptel", "Contact", "Facture", etc.)
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Adhésion Convention C.F.G"
            End Get
        End Property

        ''' <summary>
        ''' Obtient l'Id de l'adhésion.
        ''' </summary>
        Public ReadOnly Property Id() As Integer
            Get
                Return CInt(MyBase.DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' Obtient ou définit le numéro de cheptel.
        ''' </summary>
        Public Property NumeroCheptel As IdentifiantCheptel
            Get
                Return _NumeroCheptel
            End Get
            Set(value As IdentifiantCheptel)
                ' Change events are raised only when the value really changes. Object.Equals uses
                ' the Equals of IdentifiantCheptel.
                If Not Object.Equals(_NumeroCheptel, value) Then
                    OnPropertyChanging("NumeroCheptel")
                    _NumeroCheptel = value
                    OnPropertyChanged("NumeroCheptel")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Obtient ou définit le numéro du CFG
        ''' </summary>
        Public Property NumeroCfg As String
            Get
                Return _NumCFG
            End Get
            Set(value As String)
                If Not Object.Equals(_NumCFG, value) Then
                    ' NumeroCfgFormatted is derived from _NumCFG, so both names are announced.
                    OnPropertyChanging("NumeroCfg", "NumeroCfgFormatted")
                    _NumCFG = value
                    OnPropertyChanged("NumeroCfg", "NumeroCfgFormatted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Obtient le numéro du CFG formaté.
        ''' </summary>
        Public ReadOnly Property NumeroCfgFormatted As String
            Get
                Dim i As Integer
                ' Text that is not an Int32 is returned unchanged. This covers Nothing, an already
                ' formatted value with inner spaces, and numbers above Int32.MaxValue. Leading
                ' zeros are lost by the parse, so "0012" is formatted from 12.
                If Not (Int32.TryParse(_NumCFG, i)) Then Return _NumCFG
                Return i.ToCustomString("00 000 000")
            End Get
        End Property

        ''' <summary>
        ''' Obtient ou définit le code Comptable du cheptel.
        ''' </summary>
        Public Property Comptable As String
            Get
                Return _Comptable
            End Get
            Set(value As String)
                If Not Object.Equals(_Comptable, value) Then
                    ' ComptableFormatted is derived from _Comptable, so both names are announced.
                    OnPropertyChanging("Comptable", "ComptableFormatted")
                    _Comptable = value
                    OnPropertyChanged("Comptable", "ComptableFormatted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Obtient le numéro du Comptable formaté.
        ''' </summary>
        Public ReadOnly Property ComptableFormatted As String
            Get
                Dim i As Integer
                ' Same fallback as NumeroCfgFormatted: text that is not numeric, and the empty
                ' string from a null column, are returned as they are.
                If Not (Int32.TryParse(_Comptable, i)) Then Return _Comptable
                Return i.ToNumberFixedString(2)
            End Get
        End Property

        ''' <summary>
        ''' Obtient ou définit la date de clôture de la CFG
        ''' </summary>
        Public Property DateCloture As String
            Get
                Return _DtCloture
            End Get
            Set(value As String)
                If Not Object.Equals(_DtCloture, value) Then
                    OnPropertyChanging("DateCloture")
                    _DtCloture = value
                    OnPropertyChanged("DateCloture")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Obtient ou définit la date d'adhésion à la CFG
        ''' </summary>
        Public Property DateAdhesion As Date
            Get
                Return _DtAdhesion
            End Get
            Set(value As Date)
                ' Object.Equals boxes both dates and compares their values, including the time
                ' part.
                If Not Object.Equals(_DtAdhesion, value) Then
                    OnPropertyChanging("DateAdhesion")
                    _DtAdhesion = value
                    OnPropertyChanged("DateAdhesion")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Obtient ou définit la date de Radiation à la CFG
        ''' </summary>
        Public Property DateRadiation As Date
            Get
                Return _DtRadiation
            End Get
            Set(value As Date)
                ' Setting Date.MinValue clears the radiation date, following the rule used when
                ' the row is read.
                If Not Object.Equals(_DtRadiation, value) Then
                    OnPropertyChanging("DateRadiation")
                    _DtRadiation = value
                    OnPropertyChanged("DateRadiation")
                End If
            End Set
        End Property

        Public Property Commentaire As String
            Get
                Return _Commentaire
            End Get
            Set(value As String)
                If Not Object.Equals(_Commentaire, value) Then
                    OnPropertyChanging("Commentaire")
                    _Commentaire = value
                    OnPropertyChanged("Commentaire")
                End If
            End Set
        End Property

        Public Property ConventionOk As Boolean
            Get
                Return _ConventionOk
            End Get
            Set(value As Boolean)
                If Not Object.Equals(_ConventionOk, value) Then
                    OnPropertyChanging("ConventionOk")
                    _ConventionOk = value
                    OnPropertyChanged("ConventionOk")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Obtient l'entité Cheptel correspondant à cette adhésion
        ''' </summary>
        Public ReadOnly Property Cheptel As Cheptel
            Get
                ' Every read calls Cheptel.Load again; nothing is cached in this object.
                Return Belterex.Cheptel.Load(Me._NumeroCheptel)
            End Get
        End Property

#End Region

#End Region

#Region "Load data"
        ''' <summary>
        ''' Lecture d'une ligne de données par rapport à son Id.
        ''' </summary>
        ''' <param name="id">Id de la ligne recherchée.</param>
        ''' <returns>Objet DataRow.</returns>
        Private Shared Function ReadData(id As Integer) As DataRow
            Dim worker As EdeDataWorker = EdeDataWorker.NewInstance()
            ' The reload and Load(id) both go through this one procedure, so they always read the
            ' same columns.
            Return worker.GetDataRow(CommandType.StoredProcedure, "ede.sp_get_CFG_ADHESION_by_ID",
                                     New SqlParameter("@ID", id))
        End Function


        ''' <summary>
        ''' Charger une adhésion depuis son ID.
        ''' </summary>
        ''' <param name="id">Id de la ligne recherchée.</param>
        ''' <returns>Une adhésion ou Null.</returns>
        Public Shared Function Load(id As Integer) As AdhesionCfg
            Dim dR As DataRow = ReadData(id)
            ' Returns Nothing when no row has this id.
            Return If(dR IsNot Nothing, New AdhesionCfg(dR, 1), Nothing)
        End Function

        ''' <summary>
        ''' Charge la cfg correspondant au cheptel spécifié.
        ''' </summary>
        ''' <param name="chept">Cheptel pour lequel rechercher la Cfg</param>
        ''' <returns>Un objet cfg ou null</returns>
        ''' <exception cref="ArgumentNullException">Si l'identifiant est null.</exception>

        Public Shared Function Load(chept As Cheptel) As AdhesionCfg
            If chept Is Nothing Then
                Throw New ArgumentNullException(NameOf(chept))
            End If
            ' A cheptel with a Nothing NumeroCheptel is rejected by the overload called here.
            Return AdhesionCfg.Load(chept.NumeroCheptel)
        End Function

        ''' <summary>
        ''' Charge la cfg correspondant au cheptel spécifié.
        ''' </summary>
        ''' <param name="numeroCheptel">numéro du cheptel</param>
        ''' <returns>Un objet cfg ou null</returns>
        ''' <exception cref="ArgumentNullException">Si l'identifiant est null.</exception>
        Public Shared Function Load(numeroCheptel As IdentifiantCheptel) As AdhesionCfg
            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException(NameOf(numeroCheptel))
            End If
            Dim worker As EdeDataWorker = EdeDataWorker.NewInstance()
            ' Sorted newest first, so the most recent adhesion of the herd is the first row of the
            ' result. A herd with several memberships still yields a single object.
            Dim dR As DataRow = worker.GetDataRow(CommandType.Text, "SELECT * FROM ede.CFG_ADHESION WHERE (Cheptel=@NumCheptel) ORDER BY DtAdhesion Desc;",
                                     New SqlParameter("@NumCheptel", numeroCheptel.Numero))
            ' Returns Nothing when the herd has no adhesion.
            Return If(dR IsNot Nothing, New AdhesionCfg(dR, 1), Nothing)
        End Function
#End Region

    End Class

End Namespace
