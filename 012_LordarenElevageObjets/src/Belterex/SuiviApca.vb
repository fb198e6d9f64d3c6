' Holds values labelled "Suivi Qualité APCA", one per herd, period and criterion. A single value
' is read through belterex.sp_get_V_SUIVI_APCA. SuiviApcaCollection loads sets either for one herd
' and period or for one period and criterion with no herd filter, each through its own stored
' procedure. Herd number, period and criterion together form the key used for reloading and for
' the identity string. Fields are set only from a data row or from the fast serializer stream,
' whose write and read orders must match.
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient

Namespace Belterex

    ''' <summary>
    ''' Read-only entity whose fields change only through FillEntityFromDataRow or deserialization.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class SuiviApca
        Inherits GallaTor.Objets.Core.DataEntity
        Implements ICopyable(Of SuiviApca)


#Region " Private data members "

        ''' <summary>
        ''' _NumeroCheptel, _Periode and _Critere together are the key passed to ReadData on reload.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel

        Private _Critere As String

        Private _Libelle As String

        Private _Departement As String

        Private _Periode As String

        ''' <summary>
        ''' _Valeur is written with WriteOptimized and read back with ReadOptimizedDecimal.
        ''' </summary>
        Private _Valeur As Decimal

#End Region 'Private data members

#Region " Constructors "

        ''' <summary>
        ''' Private constructor; Load creates instances from a fetched row, passing 1 as the row
        ''' position.
        ''' </summary>
        Private Sub New(ByVal dRow As System.Data.DataRow, _
                        ByVal rowPosition As Integer)
            MyBase.new(dRow, rowPosition)

        End Sub 'New

#End Region 'Constructors

#Region " NonClonable entities "

        ''' <summary>
        ''' The serialization constructor and GetObjectData defer to the base; this class handles
        ''' its own fields in the FastSerializer overrides below.
        ''' </summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                        ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

        End Sub 'New

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                                  ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub 'GetObjectData


#End Region 'NonClonable entities

#Region " FastSerializable support "

        ''' <summary>
        ''' Writes the base data first, then the fields in a fixed order that
        ''' InternalDeserializeOwnedData must repeat exactly. Changing one side alone shifts every
        ''' later value.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, _
                                                           ByVal context As Object)

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            MyBase.InternalSerializeOwnedData(writer, context)

            With writer
                ' The herd identifier is an object and uses WriteObject; the strings and the
                ' decimal use the optimized writers.
                .WriteObject(_NumeroCheptel)
                .WriteOptimized(_Critere)
                .WriteOptimized(_Libelle)
                .WriteOptimized(_Departement)
                .WriteOptimized(_Periode)
                .WriteOptimized(_Valeur)
            End With
        End Sub 'InternalSerializeOwnedData

        ''' <summary>
        ''' Reads the base data, then the fields in exactly the order and types written above.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, _
                                                             ByVal context As Object)

            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _NumeroCheptel = CType(.ReadObject(), IdentifiantCheptel)
                _Critere = .ReadOptimizedString()
                _Libelle = .ReadOptimizedString()
                _Departement = .ReadOptimizedString()
                _Periode = .ReadOptimizedString()
                _Valeur = .ReadOptimizedDecimal()

            End With

        End Sub 'InternalDeserializeOwnedData

#End Region 'FastSerializable support

#Region " Cloning support "

        ''' <summary>
        ''' Returns the base CopyCore result narrowed to SuiviApca with CType.
        ''' </summary>
        Public Shadows Function Copy() As SuiviApca Implements ICopyable(Of SuiviApca).Copy

            Return CType(MyBase.CopyCore(), SuiviApca)

        End Function 'Copy

#End Region 'Cloning support

#Region " Business methods "

        ''' <summary>
        ''' Builds "herd-period [criterion]"; herd "H", period "P" and criterion "C" give "H-P [C]".
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return ("{0}-{1} [{2}]").ToFormatInvariant(_NumeroCheptel.ToString(), _Periode, _Critere)
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Suivi Qualité APCA"
            End Get
        End Property

        ''' <summary>
        ''' Maps a row whose herd is split into the CpCheptel and Cheptel columns. No column is
        ''' tested for null. Null text columns still become empty strings through DBNull.ToString,
        ''' but Valeur must hold a value CType can convert to Decimal.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, _
                                                      ByVal rowPosition As Integer)

            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            'Champs principaux
            _NumeroCheptel = New IdentifiantCheptel(dRow.Item("CpCheptel").ToString(), dRow.Item("Cheptel").ToString())
            _Critere = dRow.Item("Critere").ToString()
            _Libelle = dRow.Item("Libelle").ToString()
            _Departement = dRow.Item("Departement").ToString()
            _Periode = dRow.Item("Periode").ToString()
            _Valeur = CType(dRow.Item("Valeur"), Decimal)

        End Sub 'FillEntityFromDataRow

        ''' <summary>
        ''' Re-reads the single row for the same herd, period and criterion through ReadData.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                Return ReadData(_NumeroCheptel, _Periode, _Critere)
            End Get
        End Property

#Region " Public properties "

        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel

            Get
                Return _NumeroCheptel
            End Get
        End Property

        Public ReadOnly Property Critere() As String
            Get
                Return _Critere
            End Get
        End Property

        Public ReadOnly Property Libelle() As String
            Get
                Return _Libelle
            End Get
        End Property

        Public ReadOnly Property Departement() As String
            Get
                Return _Departement
            End Get
        End Property

        Public ReadOnly Property Periode() As String
            Get
                Return _Periode
            End Get
        End Property

        Public ReadOnly Property Valeur() As Decimal
            Get
                Return _Valeur
            End Get
        End Property

        ''' <summary>
        ''' Calls Cheptel.Load on every read; nothing is cached in this entity.
        ''' </summary>
        Public ReadOnly Property Cheptel() As Cheptel

            Get
                Return Cheptel.Load(_NumeroCheptel)
            End Get
        End Property

#End Region 'Public properties

#End Region 'Business methods

#Region " Data access "

        ''' <summary>
        ''' Splits the herd identifier into country-code and number parameters and sends periode and
        ''' critere unchanged. It creates a new worker for each call.
        ''' </summary>
        Private Shared Function ReadData(ByVal numeroCheptel As IdentifiantCheptel, ByVal periode As String, _
                                                      ByVal critere As String) As System.Data.DataRow

            Dim d As SqlServerWorker = BelterexDataWorker.NewInstance()

            Return d.GetDataRow(System.Data.CommandType.StoredProcedure, _
                                           "belterex.sp_get_V_SUIVI_APCA", _
                                           New Microsoft.Data.SqlClient.SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                                           New Microsoft.Data.SqlClient.SqlParameter("@Cheptel", numeroCheptel.Numero), _
                                           New Microsoft.Data.SqlClient.SqlParameter("@Periode", periode), _
                                           New Microsoft.Data.SqlClient.SqlParameter("@Critere", critere) _
                                                       )

        End Function 'ReadData


#Region " Load methods "


        ''' <summary>
        ''' Returns Nothing when no row matches. Only the herd is checked for Nothing; periode and
        ''' critere go straight into the parameters.
        ''' </summary>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal periode As String, ByVal critere As String) As SuiviApca

            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            Dim record As System.Data.DataRow = ReadData(numeroCheptel, periode, critere)

            If record IsNot Nothing Then
                Return New SuiviApca(record, 1)
            Else
                Return Nothing
            End If

        End Function 'Load

#End Region 'Load methods

#End Region 'Data access

    End Class 'SuiviApca

    ''' <summary>
    ''' Typed collection of SuiviApca. The Load overloads that take a herd route to LoadCheptel;
    ''' those that take a period and criterion route to LoadPeriodeCritere.
    ''' </summary>
    <Serializable()> _
        Public NotInheritable Class SuiviApcaCollection
        Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of SuiviApca)


#Region " Constructors "

        ''' <summary>
        ''' The constructors are private, so callers go through NewInstance or Load.
        ''' </summary>
        Private Sub New()
            MyBase.New()

        End Sub 'New


        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                        ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

        End Sub 'New

#End Region 'Constructors

#Region " Non clonable entities "

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                                  ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub 'GetObjectData

#End Region 'Non clonable entities

#Region " Shared methods "

#Region " Creation methods "

        Public Shared Function NewInstance() As SuiviApcaCollection

            Return New SuiviApcaCollection()

        End Function 'NewInstance


        ''' <summary>
        ''' Builds a collection from an existing sequence through InitializeCollection, with no
        ''' database call.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As System.Collections.Generic.IEnumerable(Of SuiviApca)) _
                                    As SuiviApcaCollection

            Dim col As SuiviApcaCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col

        End Function 'NewInstance

#End Region 'Creation methods

#Region " Data access "

#Region " Load methods "

        ''' <summary>
        ''' The herd overloads reject a Nothing herd before delegating. Those with a handler forward
        ''' it for progress events; the others pass Nothing.
        ''' </summary>
        Public Overloads Shared Function Load(ByVal chept As Cheptel, _
                                               ByVal periode As String) As SuiviApcaCollection

            If chept Is Nothing Then
                Throw New ArgumentNullException("chept")
            End If

            Return LoadCheptel(chept.NumeroCheptel, periode, Nothing)

        End Function 'Load


        Public Overloads Shared Function Load(ByVal chept As Cheptel, _
                                               ByVal periode As String, _
                                               ByVal handler As EventHandler(Of DataProcessingEventArgs)) _
                                    As SuiviApcaCollection

            If chept Is Nothing Then
                Throw New ArgumentNullException("chept")
            End If

            Return LoadCheptel(chept.NumeroCheptel, periode, handler)

        End Function 'Load

        Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                               ByVal periode As String) As SuiviApcaCollection

            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            Return LoadCheptel(numeroCheptel, periode, Nothing)

        End Function 'Load

        Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                      ByVal periode As String, _
                                      ByVal handler As EventHandler(Of DataProcessingEventArgs)) _
                                      As SuiviApcaCollection

            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            Return LoadCheptel(numeroCheptel, periode, handler)

        End Function 'Load

        ''' <summary>
        ''' The period and criterion overloads do no argument check and delegate straight to
        ''' LoadPeriodeCritere.
        ''' </summary>
        Public Overloads Shared Function Load(ByVal periode As String, _
                                               ByVal critere As String) As SuiviApcaCollection

            Return LoadPeriodeCritere(periode, critere, Nothing)

        End Function 'Load


        Public Overloads Shared Function Load(ByVal periode As String, _
                                        ByVal critere As String, _
                                       ByVal handler As EventHandler(Of DataProcessingEventArgs)) _
                             As SuiviApcaCollection

            Return LoadPeriodeCritere(periode, critere, handler)

        End Function 'Load

        ''' <summary>
        ''' Loads every row for one herd and period. Event wiring brackets the query: it is
        ''' connected before GetDataTable and disconnected after the fill, on both branches.
        ''' </summary>
        Private Shared Function LoadCheptel( _
                                           ByVal numeroCheptel As IdentifiantCheptel, _
                                           ByVal periode As String, _
                                           ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                                            ) As SuiviApcaCollection

            ' Création dans la méthode du data worker utilisé
            ' pour respecter l'isolation des transactions
            ' entre appels concurrents
            Dim d As BelterexDataWorker = BelterexDataWorker.NewInstance()

            ' Création de la collection
            Dim col As SuiviApcaCollection = NewInstance()

            ' Connexion des événements de la collection
            ' à ceux du data worker
            BaseDataEntityCollection(Of SuiviApca).ConnectDataProcessingEvents(col, d, handler)

            ' Récupération des données dans un DataTable
            Dim dt As System.Data.DataTable = _
                d.GetDataTable(handler, _
                               System.Data.CommandType.StoredProcedure, _
                               "belterex.sp_getcol_V_SUIVI_APCA", _
                               New Microsoft.Data.SqlClient.SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                               New Microsoft.Data.SqlClient.SqlParameter("@Cheptel", numeroCheptel.Numero), _
                               New Microsoft.Data.SqlClient.SqlParameter("@Periode", periode) _
                                )

            ' A Nothing table makes the method return Nothing instead of an empty collection, so
            ' callers must handle both outcomes.
            If dt Is Nothing Then
                col = Nothing
            Else
                ' Remplissage de la collection
                ' à partir du DataTable
                col.Fill(True, dt)
            End If

            ' Déconnexion des événements pour libérer les ressources
            BaseDataEntityCollection(Of SuiviApca).DisconnectDataProcessingEvents(col, d, handler)

            ' Retour de la collection
            Return col

        End Function 'LoadCheptel


        ''' <summary>
        ''' Same steps as LoadCheptel, but filters by period and criterion through a separate
        ''' procedure that takes no herd parameter.
        ''' </summary>
        Private Shared Function LoadPeriodeCritere( _
                                           ByVal periode As String, _
                                           ByVal critere As String, _
                                           ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                                            ) As SuiviApcaCollection

            ' Création dans la méthode du data worker utilisé
            ' pour respecter l'isolation des transactions
            ' entre appels concurrents
            Dim d As BelterexDataWorker = BelterexDataWorker.NewInstance()

            ' Création de la collection
            Dim col As SuiviApcaCollection = NewInstance()

            ' Connexion des événements de la collection
            ' à ceux du data worker
            BaseDataEntityCollection(Of SuiviApca).ConnectDataProcessingEvents(col, d, handler)

            ' Récupération des données dans un DataTable
            Dim dt As System.Data.DataTable = _
                d.GetDataTable(handler, _
                               System.Data.CommandType.StoredProcedure, _
                               "belterex.sp_getcol_V_SUIVI_APCA_PeriodeCritere", _
                               New Microsoft.Data.SqlClient.SqlParameter("@Periode", periode), _
                               New Microsoft.Data.SqlClient.SqlParameter("@Critere", critere) _
                                )

            ' As in LoadCheptel, Nothing is returned when no table comes back, while an empty
            ' table still goes to Fill.
            If dt Is Nothing Then
                col = Nothing
            Else
                ' Remplissage de la collection
                ' à partir du DataTable
                col.Fill(True, dt)
            End If

            ' Déconnexion des événements pour libérer les ressources
            BaseDataEntityCollection(Of SuiviApca).DisconnectDataProcessingEvents(col, d, handler)

            ' Retour de la collection
            Return col

        End Function 'LoadPeriodeCritere


#End Region 'Load methods

#End Region 'Data access

#End Region 'Shared methods

    End Class 'SuiviApcaCollection

End Namespace
