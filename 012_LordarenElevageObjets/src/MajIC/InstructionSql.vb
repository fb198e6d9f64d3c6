Imports System.Runtime.Serialization

Imports GallaTor.Error
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Data.SqlServer
Imports GallaTor.UI
Imports GallaTor.UI.Core

Imports Lordaren.Belterex.Data
Imports GallaTor.FastSerializer
Imports Microsoft.Data.SqlClient

Namespace MajIC

    ''' <summary>Classe métier représentant une Instruction SQL </summary>
    <Serializable()> _
    Public NotInheritable Class InstructionSql
        Inherits BelterexUpdatableDataEntity
        Implements ICopyable(Of InstructionSql)

#Region " Attributs privés "

        Private _CdTable As Integer
        Private _CdConnexion As ConnexionRechargement
        Private _SqlText As String
        Private _Ordre As Integer
        Private _AvecDepartement As Boolean
        Private _Departement As String
        Private _DtMajOK As Date
        Private _NbEnr As Integer
        ''' <summary>
        ''' Read by DureeExecution as a TimeSpan tick count.
        ''' </summary>
        Private _TpsExec As Long
        ''' <summary>
        ''' Expressed in hours and may be fractional; validation keeps it between 1 and 18.
        ''' </summary>
        Private _TimeOut As Decimal

#End Region

#Region " Constructeurs "

        ''' <summary>Constructeur par défaut</summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>Constructeur avec spécification des valeurs initiales</summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>Constructeur de désérialisation</summary>
        Private Sub New _
            (ByVal info As System.Runtime.Serialization.SerializationInfo, _
             ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " GetObjectData "

        ''' <summary>Sérialisation</summary>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData _
         (ByVal info As System.Runtime.Serialization.SerializationInfo, _
          ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Sérialisation "

        ''' <summary>Sauvegarder des données propres à cette classe avec un serialiseur rapide</summary>
        Protected Overrides Sub InternalSerializeOwnedData _
            (ByVal writer As SerializationWriter, ByVal context As Object)

            If (writer Is Nothing) Then
                Throw New ArgumentNullException("writer")
            End If

            'Serialisation des infos de la super-classe
            MyBase.InternalSerializeOwnedData(writer, context)

            'Serialisation des infos de cette classe
            With writer
                ' The write order here must match the read order in InternalDeserializeOwnedData
                ' field for field. A field added on one side only shifts every value read after
                ' it.
                .WriteOptimized(_CdTable)
                ' The enum is written as its Int32 value and cast back on reading.
                .WriteOptimized(CInt(_CdConnexion))
                .WriteOptimized(_SqlText)
                .WriteOptimized(_Ordre)
                .Write(_AvecDepartement)
                .WriteOptimized(_Departement)
                .WriteOptimized(_DtMajOK)
                .WriteOptimized(_NbEnr)
                .WriteOptimized(_TpsExec)
                .WriteOptimized(_TimeOut)
                ' The lazy-load flag and the loaded Table are written too, so a deserialized copy
                ' keeps an already loaded Table without querying again.
                .Write(_Loaded_Table)
                .WriteObject(_Table)

            End With

        End Sub

        ''' <summary>Restaurer des données avec un désérialiseur rapide</summary>
        Protected Overrides Sub InternalDeserializeOwnedData _
            (ByVal reader As SerializationReader, ByVal context As Object)

            If (reader Is Nothing) Then
                Throw New ArgumentNullException("reader")
            End If

            'Désérialisation des données de la super-classe
            MyBase.InternalDeserializeOwnedData(reader, context)

            'Désérialisation des données de cette classe
            With reader
                ' Reads in exactly the order written by InternalSerializeOwnedData.
                _CdTable = .ReadOptimizedInt32()
                _CdConnexion = CType(.ReadOptimizedInt32, ConnexionRechargement)
                _SqlText = .ReadOptimizedString()
                _Ordre = .ReadOptimizedInt32()
                _AvecDepartement = .ReadBoolean()
                _Departement = .ReadOptimizedString()
                _DtMajOK = .ReadOptimizedDateTime()
                _NbEnr = .ReadOptimizedInt32()
                _TpsExec = .ReadOptimizedInt64()
                _TimeOut = .ReadOptimizedDecimal()
                _Loaded_Table = .ReadBoolean()
                ' Nothing when the Table had not been loaded before serialization.
                _Table = CType(.ReadObject(), Table)
            End With

        End Sub

#End Region

#Region " Implémentation ICopyable "

        ''' <summary>Copier un objet</summary>
        Public Shadows Function Copy() As InstructionSql Implements ICopyable(Of InstructionSql).Copy
            Return CType(CopyCore(), InstructionSql)
        End Function

#End Region

#Region " Propriétés "

        ''' <summary>Identifiant de l'instruction SQL.</summary>
        Public ReadOnly Property IdInstuctionSql() As Integer
            Get
                Return (CType(DatabasePrimaryKeyValue, Integer))
            End Get
        End Property

        ''' <summary>Code de la table sur laquelle l'instruction a porté.</summary>
        Public Property CodeTable() As Integer
            Get
                Return (_CdTable)
            End Get
            Set(ByVal value As Integer)
                ' Events fire only on a real change, with Changing before the field is assigned
                ' and Changed after it. The same pattern is used by every setter below.
                If (Not Object.Equals(_CdTable, value)) Then
                    OnPropertyChanging("CodeTable")
                    _CdTable = value
                    _Loaded_Table = False
                    OnPropertyChanged("CodeTable")
                End If
            End Set
        End Property

        ''' <summary>Code de la connexion utilisée pour la requête.</summary>
        Public Property CodeConnexion() As ConnexionRechargement
            Get
                Return (_CdConnexion)
            End Get
            Set(ByVal value As ConnexionRechargement)
                If (Not Object.Equals(_CdConnexion, value)) Then
                    OnPropertyChanging("CodeConnexion")
                    _CdConnexion = value
                    OnPropertyChanged("CodeConnexion")
                End If
            End Set
        End Property

        ''' <summary>Instruction sql pour cette table.</summary>
        Public Property RequeteSql() As String
            Get
                Return (_SqlText)
            End Get
            Set(ByVal value As String)
                If (Not Object.Equals(_SqlText, value)) Then
                    OnPropertyChanging("RequeteSql")
                    _SqlText = value
                    OnPropertyChanged("RequeteSql")
                End If
            End Set
        End Property

        ''' <summary>Ordre d'exécution de cette instruction de MAJ.</summary>
        Public Property Ordre() As Integer
            Get
                Return (_Ordre)
            End Get
            Set(ByVal value As Integer)
                If (Not Object.Equals(_Ordre, value)) Then
                    OnPropertyChanging("Ordre")
                    _Ordre = value
                    OnPropertyChanged("Ordre")
                End If
            End Set
        End Property

        ''' <summary>L'instruction doit être exécutée pour chacun des départements (OUI/NON).</summary>
        Public Property AvecDepartement() As Boolean
            Get
                Return (_AvecDepartement)
            End Get
            Set(ByVal value As Boolean)
                If (Not Object.Equals(_AvecDepartement, value)) Then
                    OnPropertyChanging("AvecDepartement")
                    _AvecDepartement = value
                    OnPropertyChanged("AvecDepartement")
                End If
            End Set
        End Property

        '''<summary>Département pour lequel l'instruction est exécutée.</summary>
        Public Property Departement() As String
            Get
                Return (_Departement)
            End Get
            Set(ByVal value As String)
                If (Not Object.Equals(_Departement, value)) Then
                    OnPropertyChanging("Departement")
                    _Departement = value
                    OnPropertyChanged("Departement")
                End If
            End Set
        End Property

        '''<summary>Date de la dernière MAJ SANS PROBLEME</summary>
        Public Property DateMajOk() As Date
            Get
                Return (_DtMajOK)
            End Get
            Set(ByVal value As Date)
                If (Not Object.Equals(_DtMajOK, value)) Then
                    ' LibelleMajOk is derived from this date, so it is announced with it.
                    OnPropertyChanging("DateMajOk", "LibelleMajOk")
                    _DtMajOK = value
                    OnPropertyChanged("DateMajOk", "LibelleMajOk")
                End If
            End Set
        End Property

        ''' <summary>Date de la dernière MAJ SANS PROBLEME (Chaine pour affichage, "N/A" si pas de date).</summary>
        Public ReadOnly Property LibelleMajOk() As String
            Get
                ' Date.MinValue stands for no date; FillEntityFromDataRow maps a NULL DtMaj to it.
                If (_DtMajOK <> Date.MinValue) Then
                    Return _DtMajOK.ToShortDateString() & " " & _DtMajOK.ToLongTimeString
                Else
                    Return ("N/A")
                End If
            End Get
        End Property

        '''<summary>Nombre d'enregristrements traités lors de la dernière MAJ.</summary>
        Public Property NombreEnregristrements() As Integer
            Get
                Return (_NbEnr)
            End Get
            Set(ByVal value As Integer)
                If (Not Object.Equals(_NbEnr, value)) Then
                    OnPropertyChanging("NombreEnregristrements", "LibelleNombreEnregristrements")
                    _NbEnr = value
                    OnPropertyChanged("NombreEnregristrements", "LibelleNombreEnregristrements")
                End If
            End Set
        End Property

        '''<summary>Nombre d'enregristrements traités lors de la dernière MAJ (Chaine pour affichage, "N/A" si 0).</summary>
        Public ReadOnly Property LibelleNombreEnregristrements() As String
            Get
                ' A last run that processed zero records also shows "N/A".
                If (_NbEnr <> 0) Then
                    Return _NbEnr.ToNumberString
                Else
                    Return ("N/A")
                End If
            End Get
        End Property

        '''<summary>Temps en ms de traitement de la dernière exécution de l'instruction SQL.</summary>
        Public Property TicksExecution() As Long
            Get
                Return (_TpsExec)
            End Get
            Set(ByVal value As Long)
                If (Not Object.Equals(_TpsExec, value)) Then
                    OnPropertyChanging("TicksExecution", "DureeExecution")
                    _TpsExec = value
                    OnPropertyChanged("TicksExecution", "DureeExecution")
                End If
            End Set
        End Property

        '''<summary>Temps en ms de traitement de la dernière exécution de l'instruction SQL (Chaine pour affichage, "N/A" si 0).</summary>
        Public ReadOnly Property DureeExecution() As String
            Get
                If (_TpsExec <> 0) Then
                    ' New TimeSpan(Long) reads the value as ticks of 100 ns, so 10,000,000 gives
                    ' one second.
                    Dim tps As TimeSpan = New TimeSpan(_TpsExec)
                    Return tps.ToDurationString()
                Else
                    Return ("N/A")
                End If
            End Get
        End Property

        '''<summary>Time-out permis pour l'exécution de cette MAJ (Nombre d'Heures).</summary>
        Public Property TimeOutHours() As Decimal
            Get
                Return (_TimeOut)
            End Get
            Set(ByVal value As Decimal)
                If (Not Object.Equals(_TimeOut, value)) Then
                    ' Minutes and seconds are derived from the hours, so all three are announced
                    ' together.
                    OnPropertyChanging("TimeOutHours", "TimeOutMinutes", "TimeOutSecondes")
                    _TimeOut = value
                    OnPropertyChanged("TimeOutHours", "TimeOutMinutes", "TimeOutSecondes")
                End If
            End Set
        End Property

        '''<summary>Time-out permis pour l'exécution de cette MAJ (Nombre de Minutes).</summary>
        Public ReadOnly Property TimeOutMinutes() As Integer
            Get
                ' Convert.ToInt32 rounds a Decimal to the nearest integer, ties to even. For
                ' example 1.5 h gives 90 min and 0.0125 h gives 0.75, which becomes 1 min. The
                ' validated range of 1 to 18 h gives 60 to 1080 min.
                Return (Convert.ToInt32(TimeOutHours * 60))
            End Get
        End Property

        '''<summary>Time-out permis pour l'exécution de cette MAJ (Nombre de Secondes).</summary>
        Public ReadOnly Property TimeOutSecondes() As Integer
            Get
                ' Built from the rounded minutes, so always a whole number of minutes. For example
                ' 2.25 h gives 135 min, which is 8100 s, and 18 h gives 64800 s.
                Return (TimeOutMinutes * 60)
            End Get
        End Property

#End Region

#Region " Propriétés liées "

        ''' <summary>Table sur laquelle porte l'instruction SQL.</summary>
        Public ReadOnly Property Table() As Table
            Get
                ' The first access triggers a database read.
                LoadRelatedTable()
                Return (_Table)
            End Get
        End Property
        Private _Loaded_Table As Boolean
        Private _Table As Table
        ''' <summary>Chargement différé de la Table liée</summary>
        Private Sub LoadRelatedTable()
            If (Not _Loaded_Table) Then
                ' The cache is keyed by the flag, not by the code. Setting CodeTable to a new
                ' value resets it, so Table reloads for the new code.
                _Table = Table.Load(_CdTable)
                ' When no table is found the flag stays False, so the next access queries again.
                If (Not _Table Is Nothing) Then
                    _Loaded_Table = True
                End If
            End If
        End Sub

#End Region

#Region " Chargement "

        ''' <summary>Lecture des données dans la base avec un DataReader</summary>
        Private Shared Function ReadData _
            (ByVal idInstructionSql As Integer) As DataRow

            'Demander le chargement de cet objet à la couche Data, exploitant ADO.NET
            Dim dr As DataRow = BelterexDataWorker.NewInstance().GetDataRow _
                (CommandType.StoredProcedure, _
                 "progs.progs.sp_get_MAJIC_INSTRUCTIONSQL", _
                 New SqlParameter("@IdInstructionSql", idInstructionSql))
            Return (dr)

        End Function

        ''' <summary>Créer et charger l'objet métier représentant une Instruction SQL</summary>
        Public Shared Function Load(ByVal idInstructionSql As Integer) As InstructionSql
            Dim dr As DataRow = ReadData(idInstructionSql)
            ' An unknown identifier returns Nothing rather than throwing.
            If (dr Is Nothing) Then
                Return (Nothing)
            Else
                Return (New InstructionSql(dr, 1))
            End If
        End Function

        ''' <summary>Relire la ligne de données de cette entité</summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Rereads the row by the current primary key.
                Return ReadData(IdInstuctionSql)
            End Get
        End Property

        ''' <summary>Remplir cette classe d'affaire à partir d'un DataRow (Appelée dans Load et dans Reload)</summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            'Valider les paramètres
            If (dRow Is Nothing) Then
                Throw (New ArgumentNullException("dRow"))
            End If

            'Charger les attributs à partir des valeurs de la ligne
            SetObjectDatabasePrimaryKeyValue(CInt(dRow.Item("IdInstructionSql")))
            ' CdTable, CdConnexion, Ordre, AvecDepartement and TimeOut are read without a null
            ' check, so a DBNull makes the conversion throw InvalidCastException. SqlText goes
            ' through ToString, which turns a DBNull into an empty string.
            _CdTable = CInt(dRow.Item("CdTable"))
            _CdConnexion = CType(dRow.Item("CdConnexion"), ConnexionRechargement)
            _SqlText = dRow.Item("SqlText").ToString
            _Ordre = CInt(dRow.Item("Ordre"))
            _AvecDepartement = CBool(dRow.Item("AvecDepartement"))
            ' Nullable columns map to neutral values: an empty string, Date.MinValue and 0. The
            ' display properties show these as "N/A".
            _Departement = If(Not dRow.IsNull("Departement"), dRow.Item("Departement").ToString(), String.Empty)
            _DtMajOK = If(Not dRow.IsNull("DtMaj"), CDate(dRow.Item("DtMaj")), Date.MinValue)
            _NbEnr = If(Not dRow.IsNull("NbEnr"), CInt(dRow.Item("NbEnr")), 0)
            _TpsExec = If(Not dRow.IsNull("TpsExec"), CLng(dRow.Item("TpsExec")), 0L)
            _TimeOut = CDec(dRow.Item("TimeOut"))

            ' Clearing the flag makes Table reload for this row's CdTable on next access. Until
            ' then _Table keeps its previous reference.
            _Loaded_Table = False

        End Sub

#End Region

#Region " Sauvegarde "

        ''' <summary>Sauvegarder en base par progs.Action_MAJIC_INSTRUCTIONSQL ; une insertion relit l'IdInstructionSql créé.</summary>
        ''' <remarks>Le département (texte, vide si aucun) part en tinyint, comme la procédure le déclare.</remarks>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            Dim pIdInstructionSql As New SqlParameter("@IdInstructionSql", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(IdInstuctionSql))}
            Dim ok As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "progs.Action_MAJIC_INSTRUCTIONSQL",
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdInstructionSql,
                New SqlParameter("@CdTable", SqlDbType.Int) With {.Value = FillParameter(_CdTable)},
                New SqlParameter("@CdConnexion", SqlDbType.Int) With {.Value = FillParameter(CInt(_CdConnexion))},
                New SqlParameter("@SqlText", SqlDbType.VarChar, 1000) With {.Value = FillParameter(_SqlText)},
                New SqlParameter("@Ordre", SqlDbType.Int) With {.Value = FillParameter(_Ordre)},
                New SqlParameter("@AvecDepartement", SqlDbType.Bit) With {.Value = FillParameter(_AvecDepartement)},
                New SqlParameter("@Departement", SqlDbType.TinyInt) With {.Value = If(String.IsNullOrEmpty(_Departement), DBNull.Value, FillParameter(_Departement))},
                New SqlParameter("@DtMaj", SqlDbType.DateTime) With {.Value = FillParameter(_DtMajOK)},
                New SqlParameter("@NbEnr", SqlDbType.Int) With {.Value = FillParameter(_NbEnr)},
                New SqlParameter("@TpsExec", SqlDbType.BigInt) With {.Value = FillParameter(_TpsExec)},
                New SqlParameter("@TimeOut", SqlDbType.Decimal) With {.Precision = 2, .Scale = 0, .Value = FillParameter(_TimeOut)}))
            If ok AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdInstructionSql.Value))
            Return ok
        End Function

#End Region

#Region " ValidationDonnees "

        ''' <summary>Valider les données de cet objet métier avant la Sauvegarde</summary>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            ' Base validation runs first, and its result stays in e.
            MyBase.OnValidating(e)

            'Valider les paramètres
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If

            'Code Table obligatoire
            If (_CdTable = 0 And DataState <> GallaTor.Objets.Core.DataState.Deleted) Then
                UserMessage.MessageWarning _
                    (WarnTitleSaisieIncomplete, _
                     "Le code de la table rattachée est obligatoire !")
                e.Validated = False
                ' Each failed rule shows one warning and stops, so the user sees only the first
                ' problem found.
                Exit Sub
            End If

            'Connexion obligatoire
            If (_CdConnexion = ConnexionRechargement.NonDefini) Then
                UserMessage.MessageWarning _
                    (WarnTitleSaisieIncomplete, _
                     "Le type de connexion est obligatoire !")
                e.Validated = False
                Exit Sub 'si pas de connexion -> abandon validation
            End If

            'Requete SQL obligatoire
            If (String.IsNullOrEmpty(_SqlText)) Then
                UserMessage.MessageWarning _
                    (WarnTitleSaisieIncomplete, _
                     "La requête SQL est obligatoire !")
                e.Validated = False
                Exit Sub 'si pas de requete sql -> abandon validation
            End If

            'Ordre obligatoire
            If (_Ordre = 0) Then
                UserMessage.MessageWarning _
                    (WarnTitleSaisieIncomplete, _
                     "L'ordre d'éxecution de cette instruction est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            'Departement obligatoire si caractérisation par département
            If (String.IsNullOrEmpty(_Departement) And _AvecDepartement) Then
                UserMessage.MessageWarning _
                    (WarnTitleSaisieIncomplete, _
                     "Le département est obligatoire si l'instruction est règlée sur 'AvecDepartement' !")
                e.Validated = False
                Exit Sub
            End If

            'Departement non renseigné si caractérisation globale
            If (Not String.IsNullOrEmpty(_Departement) And Not _AvecDepartement) Then
                UserMessage.MessageWarning _
                    (WarnTitleSaisieIncomplete, _
                     "Le département ne doit pas être renseigné si l'instruction n'est pas règlée sur 'AvecDepartement' !")
                e.Validated = False
                Exit Sub
            End If

            'Timeout minimal de 1 heure
            If (_TimeOut < 1) Then
                UserMessage.MessageWarning _
                    (WarnTitleSaisieNonValide, _
                     "Le Time-Out d'une instruction SQL doit être au minimum de 1 heure !")
                e.Validated = False
                Exit Sub
            End If

            'Timeout maximal de 18 heures
            If (_TimeOut > 18) Then
                UserMessage.MessageWarning _
                    (WarnTitleSaisieNonValide, _
                     "Le Time-Out d'une instruction SQL peut être au maximum de 18 heures !")
                e.Validated = False
            End If
        End Sub


#End Region

#Region " Représentation textuelle "

        ''' <summary>Identification unique de cette entité</summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The primary key is written invariantly so the text is the same on every culture.
                Return (IdInstuctionSql.ToNumberInvariantString)
            End Get
        End Property

        ''' <summary>Libellé du Type de l'objet affiché dans cet EntitéMétier</summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return ("Instruction SQL MAJIC")
            End Get
        End Property

#End Region


    End Class

End Namespace
