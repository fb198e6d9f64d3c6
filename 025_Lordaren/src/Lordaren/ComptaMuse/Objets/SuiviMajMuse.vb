' Holds, for one accounting code and one Muse table name, the last processing date, the processing
' type and the number of records processed. Load calls ReadData, which runs a stored procedure
' keyed on both values. The returned row goes to the private DataRow constructor, and
' FillEntityFromDataRow maps its columns. ReloadDataRow re-reads the same row through ReadData.
' GetSqlCommand only builds the EXEC text that records a new run; it does not execute it.
' GetMaxDateLastModif reads the newest modification date of the source table. The FastSerializer
' overrides write and read the five fields in one fixed order.
Imports System.Data
Imports System.Data.Common
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization
Imports Lordaren.InterServices
Imports Lordaren.InterServices.Objets
Imports Lordaren.InterServices.Data
Imports GallaTor.Extensions
Imports System.Globalization
Imports Lordaren.ComptaMuse.Process
Imports GallaTor.Objets
Imports Microsoft.Data.SqlClient

Namespace Lordaren.ComptaMuse.Objets

    ''' <summary>
    ''' Suivi des dates de dernière MAJ des données de Muse
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class SuiviMajMuse

        Inherits DataEntity

#Region " CONSTRUCTEURS "

        ''' <summary>
        ''' Builds an entry in memory only. A null compta leaves the code empty, and then ReadData
        ''' will always return Nothing for it. Date, type and count keep their VB defaults
        ''' (Date.MinValue, enum value 0, count 0).
        ''' </summary>
        Public Sub New(ByVal compta As Comptabilite, ByVal tableName As String)

            _CdComptabilite = If(compta Is Nothing, String.Empty, compta.IdComptabilite)
            _TableName = tableName

        End Sub

        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " METHODES DE SERIALISATION "

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' The writes happen in this order: code, table, date, type, count.
        ''' InternalDeserializeOwnedData reads them in exactly this order, so reordering or
        ''' inserting a field here must be mirrored there. The enum is written as an Int32.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_CdComptabilite)
            writer.WriteOptimized(_TableName)
            writer.WriteOptimized(_DateDernierTraitement)
            writer.WriteOptimized(CType(_DernierTraitementType, Int32))
            writer.WriteOptimized(_NbEnrTraites)

        End Sub

        ''' <summary>
        ''' The reads must follow the write order above. The Int32 read at the fourth position is
        ''' cast back to ModeRechargementMuse.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _CdComptabilite = .ReadOptimizedString
                _TableName = .ReadOptimizedString
                _DateDernierTraitement = .ReadOptimizedDateTime
                _DernierTraitementType = CType(.ReadOptimizedInt32, ModeRechargementMuse)
                _NbEnrTraites = .ReadOptimizedInt32
            End With

        End Sub

#End Region

#Region " MODIFICATION EN MEMOIRE DES PROPRIETES "

        ''' <summary>
        ''' Constant label for the entity type. It does not depend on any field.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Suivi Maj Muse"
            End Get
        End Property

#End Region

#Region " METHODES DE CHARGEMENT DES PROPRIETES "

        ''' <summary>
        ''' Chargement intégral de l'objet
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)

            ' A missing column makes dRow.Item throw. A DBNull in DateDernierTraitement,
            ' DernierTraitementType or NbEnrTraites makes CDate, CType or CInt throw, so the row
            ' must carry values in those three columns.
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' Both keys are trimmed, so IdentiteEntiteMetier, ReloadDataRow and
            ' GetMaxDateLastModif compare and send the values without surrounding padding.
            _CdComptabilite = dRow.Item("CdComptabilite").ToString.Trim
            _TableName = dRow.Item("TableName").ToString.Trim
            _DateDernierTraitement = CDate(dRow.Item("DateDernierTraitement"))
            _DernierTraitementType = CType(dRow.Item("DernierTraitementType"), ModeRechargementMuse)
            _NbEnrTraites = CInt(dRow.Item("NbEnrTraites"))

            'Réinitialisation de la PK Objet
            MyBase.SetObjectDatabasePrimaryKeyValue(TableName)

        End Sub

        ''' <summary>
        ''' Récupère les données "disque" en base de données
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Goes through the Comptabilite property, which looks up the code again. If the
                ' lookup yields Nothing or the table name is empty, ReadData returns Nothing
                ' without a database call.
                Return ReadData(Me.Comptabilite, Me.TableName)
            End Get
        End Property

#End Region

#Region " PROPRIETES METIER "

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' Joins the code and the table name with an asterisk. For example, code C01 and
                ' table ACTOR give "C01*ACTOR".
                Return Me.CodeComptabilite & "*" & Me.TableName
            End Get
        End Property

        Public ReadOnly Property CodeComptabilite() As String
            Get
                Return _CdComptabilite
            End Get
        End Property

        ''' <summary>
        ''' Comptabilité d'appartenance du suivi
        ''' </summary>
        Public ReadOnly Property Comptabilite() As Comptabilite
            Get
                ' Resolved from the code on every access; no result is cached in this class.
                Return Comptabilite.GetComptabilite(_CdComptabilite)
            End Get
        End Property

        Public ReadOnly Property TableName() As String
            Get
                Return _TableName
            End Get
        End Property

        Public ReadOnly Property DateDernierTraitement() As Date
            Get
                Return _DateDernierTraitement
            End Get
        End Property

        Public ReadOnly Property DernierTraitementType() As ModeRechargementMuse
            Get
                Return _DernierTraitementType
            End Get
        End Property

        ''' <summary>
        ''' This is the only business property with a setter. It is meant to set the count before
        ''' GetSqlCommand is built.
        ''' </summary>
        Public Property NombreEnregistrementsTraites() As Int32
            Get
                Return _NbEnrTraites
            End Get
            Set(ByVal value As Int32)
                ' Object.Equals boxes both Int32 values and compares them by value. Setting the
                ' same count therefore raises neither OnPropertyChanging nor OnPropertyChanged.
                If Not Object.Equals(_NbEnrTraites, value) Then
                    Me.OnPropertyChanging("NombreEnregistrementsTraites")
                    _NbEnrTraites = value
                    Me.OnPropertyChanged("NombreEnregistrementsTraites")
                End If
            End Set
        End Property

#End Region

#Region " METHODES METIER "

        ''' <summary>
        ''' Returns the command text only. Null code or table name become empty strings, and every
        ''' single quote is doubled so the value stays inside its literal; for example, AB'C becomes
        ''' 'AB''C'. The date sent is Date.Now at call time, in invariant culture with milliseconds,
        ''' not the stored DateDernierTraitement. The mode argument is sent as its integer value,
        ''' and the count comes from NombreEnregistrementsTraites.
        ''' </summary>
        Public Function GetSqlCommand(ByVal modeRechargement As ModeRechargementMuse) As String
            Return "EXEC muse.sp_Sync_SUIVI_MAJ_MUSE @CdComptabilite='{0}', @TableName='{1}', @DateDernierTraitement='{2}', @DernierTraitementType={3}, @NbEnrTraites={4};".ToFormatInvariant( _
                If(Me.CodeComptabilite, String.Empty).Replace("'", "''"), If(Me.TableName, String.Empty).Replace("'", "''"), Date.Now.ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture), _
                CType(modeRechargement, Integer), Me.NombreEnregistrementsTraites _
            )
        End Function

        ''' <summary>
        ''' Chooses by table name. MS_PRD returns the hard-coded default date without querying.
        ''' ACTOR returns MAX(ActUpD) from octave.ACTOR. Any other name throws
        ''' InvalidOperationException. The worker is created and disposed by Using on every path,
        ''' including the ones that do not query.
        ''' </summary>
        Public Function GetMaxDateLastModif() As Date

            Using dwh As InterServicesDataWorker = InterServicesDataWorker.NewInstance

                Select Case TableName

                    Case "MS_PRD"
                        Return New Date(1800, 1, 1)

                    Case "ACTOR"

                        Dim sql As String = "SELECT MAX(ActUpD) FROM octave.ACTOR;"

                        Dim result As Object = dwh.ExecuteScalar(CommandType.Text, sql)

                        ' MAX returns DBNull when the table has no rows or only null dates. That
                        ' case falls back to the same hard-coded default date as MS_PRD.
                        Return If(result Is DBNull.Value, New Date(1800, 1, 1), CDate(result))

                    Case Else
                        Throw New InvalidOperationException("La table '" & Me.TableName & "' n'est pas prise en charge par la fonction GetMaxLastModif().")

                End Select

            End Using

        End Function

#End Region

#Region " FONCTIONS DE DONNEES "

        ''' <summary>
        ''' Guards against missing input before any database access, so a null compta or an empty
        ''' table name yields Nothing, just as an absent row does. Load treats Nothing as "not
        ''' found".
        ''' </summary>
        Private Shared Function ReadData(ByVal compta As Comptabilite, ByVal tableName As String) As System.Data.DataRow

            'Pas de comptabilité => Pas de données
            If compta Is Nothing Then Return Nothing

            'Pas de table => Pas de données
            If String.IsNullOrEmpty(tableName) Then Return Nothing

            'Tentative de lecture
            Return InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure _
                , "muse.sp_get_SUIVI_MAJ_MUSE_ComptaTableName" _
                , New SqlParameter("@CdComptabilite", compta.IdComptabilite) _
                , New SqlParameter("@TableName", tableName) _
            )

        End Function

#End Region

#Region " FONCTIONS STATIQUES DE CHARGEMENT D'OBJET "

        ''' <summary>
        ''' Passes row position 1 to the private constructor. Returns Nothing instead of throwing
        ''' when ReadData finds nothing or its inputs are missing.
        ''' </summary>
        Public Shared Function Load(ByVal compta As Comptabilite, ByVal tableName As String) As SuiviMajMuse

            Dim dRow As DataRow = ReadData(compta, tableName)

            If Not dRow Is Nothing Then
                Return New SuiviMajMuse(dRow, 1)
            Else
                Return Nothing
            End If

        End Function

#End Region

#Region " VARIABLES MEMBRES "

        ''' <summary>
        ''' All five fields are set only by the constructors, the row mapping and deserialization.
        ''' After creation, NbEnrTraites is the only one that can change, through its property.
        ''' </summary>
        Private _CdComptabilite As String
        Private _TableName As String
        Private _DateDernierTraitement As Date
        Private _DernierTraitementType As ModeRechargementMuse
        Private _NbEnrTraites As Int32

#End Region

    End Class

End Namespace
