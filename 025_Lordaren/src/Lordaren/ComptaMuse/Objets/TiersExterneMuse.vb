' Represents one external third party synchronised from Muse, keyed by accounting code and IDTIGR.
' It carries the company name, five address lines, postal code, town, country, phone, fax,
' registration numbers, VAT number, entry date, holder number and mail. Load calls ReadData, which
' runs the muse.sp_get_MS_TRG_Pk stored procedure. The row goes to the private constructor, and
' FillEntityFromDataRow maps its columns. ReloadDataRow re-reads the row from the stored code and
' id. Every business property is read-only, so an instance changes only through a reload or
' deserialization. The FastSerializer overrides write and read twenty fields in one fixed order.
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports GallaTor.Extensions
Imports System.Data
Imports System.Data.Common
Imports System.Runtime.Serialization
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient


Namespace Lordaren.ComptaMuse.Objets

    ''' <summary>
    ''' Métier "Relation Externe" issu de la synchronisation environnement Muse
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class TiersExterneMuse
        Inherits DataEntity
        Implements ICopyable(Of TiersExterneMuse)

#Region " CONSTRUCTEURS "

        ''' <summary>
        ''' Private, so Load is the only way shown here to get an instance from the database. The
        ''' row and its position go straight to the base DataEntity constructor.
        ''' </summary>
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
        ''' Writes twenty fields in order. _DADESA, the only integer, sits between _NTVINT and
        ''' _NUDETE. InternalDeserializeOwnedData must read at the same positions, so any added
        ''' field needs matching code in both methods.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)


            writer.WriteOptimized(_CdComptabilite)
            writer.WriteOptimized(_IDTIGR)
            writer.WriteOptimized(_RASOCI)
            writer.WriteOptimized(_ADRES1)
            writer.WriteOptimized(_ADRES2)
            writer.WriteOptimized(_ADRES3)
            writer.WriteOptimized(_ADRES4)
            writer.WriteOptimized(_ADRES5)
            writer.WriteOptimized(_COPOST)
            writer.WriteOptimized(_VITIER)
            writer.WriteOptimized(_PATIER)
            writer.WriteOptimized(_TELEPH)
            writer.WriteOptimized(_TELECO)
            writer.WriteOptimized(_NUSIRE)
            writer.WriteOptimized(_NUMNIC)
            writer.WriteOptimized(_NUMNAF)
            writer.WriteOptimized(_NTVINT)
            writer.WriteOptimized(_DADESA)
            writer.WriteOptimized(_NUDETE)
            writer.WriteOptimized(_TIMAIL)

        End Sub

        ''' <summary>
        ''' Mirrors the write order exactly. The eighteenth value is read with ReadOptimizedInt32
        ''' because _DADESA is an Integer; the others are strings.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader

                _CdComptabilite = .ReadOptimizedString
                _IDTIGR = .ReadOptimizedString
                _RASOCI = .ReadOptimizedString
                _ADRES1 = .ReadOptimizedString
                _ADRES2 = .ReadOptimizedString
                _ADRES3 = .ReadOptimizedString
                _ADRES4 = .ReadOptimizedString
                _ADRES5 = .ReadOptimizedString
                _COPOST = .ReadOptimizedString
                _VITIER = .ReadOptimizedString
                _PATIER = .ReadOptimizedString
                _TELEPH = .ReadOptimizedString
                _TELECO = .ReadOptimizedString
                _NUSIRE = .ReadOptimizedString
                _NUMNIC = .ReadOptimizedString
                _NUMNAF = .ReadOptimizedString
                _NTVINT = .ReadOptimizedString
                _DADESA = .ReadOptimizedInt32
                _NUDETE = .ReadOptimizedString
                _TIMAIL = .ReadOptimizedString
            End With

        End Sub

#End Region

#Region " METHODES DE REPLICATION "

        ''' <summary>
        ''' The base CopyCore produces the copy; this method only casts it to TiersExterneMuse.
        ''' </summary>
        Public Function Copy() As TiersExterneMuse Implements ICopyable(Of TiersExterneMuse).Copy
            Return CType(Me.CopyCore, TiersExterneMuse)
        End Function

#End Region

#Region " MODIFICATION EN MEMOIRE DES PROPRIETES "

        ''' <summary>
        ''' The identity is the third-party id alone, without the accounting code. Two entries with
        ''' the same IDTIGR under different comptas therefore show the same identity.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return _IDTIGR
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Tiers Ext. Muse"
            End Get
        End Property

#End Region

#Region " METHODES DE CHARGEMENT DES PROPRIETES "

        ''' <summary>
        ''' Values are kept as read, with no trimming. Columns read without an IsNull guard still
        ''' give an empty string for DBNull, because DBNull.ToString returns String.Empty. A missing
        ''' column makes dRow.Item throw.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)

            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            _CdComptabilite = dRow.Item("CdComptabilite").ToString
            _IDTIGR = dRow.Item("IDTIGR").ToString
            _RASOCI = dRow.Item("RASOCI").ToString
            _ADRES1 = dRow.Item("ADRES1").ToString
            ' The optional columns are mapped to String.Empty when null, so these fields hold an
            ' empty string rather than a DBNull-derived value after loading.
            _ADRES2 = If(Not dRow.IsNull("ADRES2"), dRow.Item("ADRES2").ToString, String.Empty)
            _ADRES3 = If(Not dRow.IsNull("ADRES3"), dRow.Item("ADRES3").ToString, String.Empty)
            _ADRES4 = If(Not dRow.IsNull("ADRES4"), dRow.Item("ADRES4").ToString, String.Empty)
            _ADRES5 = If(Not dRow.IsNull("ADRES5"), dRow.Item("ADRES5").ToString, String.Empty)
            _COPOST = dRow.Item("COPOST").ToString
            _VITIER = dRow.Item("VITIER").ToString
            _PATIER = dRow.Item("PATIER").ToString
            _TELEPH = If(Not dRow.IsNull("TELEPH"), dRow.Item("TELEPH").ToString, String.Empty)
            _TELECO = If(Not dRow.IsNull("TELECO"), dRow.Item("TELECO").ToString, String.Empty)
            _NUSIRE = If(Not dRow.IsNull("NUSIRE"), dRow.Item("NUSIRE").ToString, String.Empty)
            _NUMNIC = If(Not dRow.IsNull("NUMNIC"), dRow.Item("NUMNIC").ToString, String.Empty)
            _NUMNAF = If(Not dRow.IsNull("NUMNAF"), dRow.Item("NUMNAF").ToString, String.Empty)
            _NTVINT = If(Not dRow.IsNull("NTVINT"), dRow.Item("NTVINT").ToString, String.Empty)
            ' CInt throws if DADESA is DBNull, so the row must carry a value. The raw integer is
            ' stored here and converted to a Date only when DateSaisie is read.
            _DADESA = CInt(dRow.Item("DADESA"))
            _NUDETE = If(Not dRow.IsNull("NUDETE"), dRow.Item("NUDETE").ToString, String.Empty)
            _TIMAIL = If(Not dRow.IsNull("TIMAIL"), dRow.Item("TIMAIL").ToString, String.Empty)

        End Sub

        ''' <summary>
        ''' Re-reads using the stored code and id. Unlike SuiviMajMuse, there is no guard here, so
        ''' null or empty values are passed straight to the stored procedure.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                Return ReadData(_CdComptabilite, _IDTIGR)
            End Get
        End Property

#End Region

#Region " FONCTIONS DE DONNEES "

        ''' <summary>
        ''' Passes both values as SqlParameter objects to the stored procedure and returns its row.
        ''' Load treats Nothing as "not found".
        ''' </summary>
        Private Shared Function ReadData(codeCompta As String, codeTiers As String) As DataRow

            Return InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure _
                , "muse.sp_get_MS_TRG_Pk" _
                , New SqlParameter("@CdComptabilite", codeCompta) _
                , New SqlParameter("@IDTIGR", codeTiers) _
                )

        End Function
#End Region

#Region " FONCTIONS STATIQUES DE CHARGEMENT D'OBJET "

        ''' <summary>
        ''' A null compta throws ArgumentNullException, whereas SuiviMajMuse.Load returns Nothing in
        ''' that case. codeTiers is passed on unchecked, and row position 1 goes to the constructor.
        ''' </summary>
        Public Shared Function Load(compta As Comptabilite, codeTiers As String) As TiersExterneMuse

            If compta Is Nothing Then Throw New ArgumentNullException("compta")
            Dim dRow As DataRow = ReadData(compta.IdComptabilite, codeTiers)

            If Not dRow Is Nothing Then
                Return New TiersExterneMuse(dRow, 1)
            Else
                Return Nothing
            End If

        End Function

#End Region


#Region " PROPRIETES METIER "
        'Relations
        Public ReadOnly Property CodeComptabilite As String
            Get
                Return _CdComptabilite
            End Get
        End Property
        ''' <summary>
        ''' Checks ComptabiliteExists first, so an unknown code returns Nothing instead of calling
        ''' GetComptabilite. The lookup runs again on every access.
        ''' </summary>
        Public ReadOnly Property Comptabilite As Comptabilite
            Get
                If Not Comptabilite.ComptabiliteExists(_CdComptabilite) Then Return Nothing
                Return Comptabilite.GetComptabilite(_CdComptabilite)
            End Get
        End Property

        'Réplication
        Public ReadOnly Property IdTiers As String
            Get
                Return _IDTIGR
            End Get
        End Property

        Public ReadOnly Property RaisonSociale As String
            Get
                Return _RASOCI
            End Get
        End Property

        Public ReadOnly Property Adresse1 As String
            Get
                Return _ADRES1
            End Get
        End Property

        Public ReadOnly Property Adresse2 As String
            Get
                Return _ADRES2
            End Get
        End Property

        Public ReadOnly Property Adresse3 As String
            Get
                Return _ADRES3
            End Get
        End Property

        Public ReadOnly Property Adresse4 As String
            Get
                Return _ADRES4
            End Get
        End Property

        Public ReadOnly Property Adresse5 As String
            Get
                Return _ADRES5
            End Get
        End Property

        Public ReadOnly Property CodePostal As String
            Get
                Return _COPOST
            End Get
        End Property

        Public ReadOnly Property Commune As String
            Get
                Return _VITIER
            End Get
        End Property

        Public ReadOnly Property Pays As String
            Get
                Return _PATIER
            End Get
        End Property

        Public ReadOnly Property Telephone As String
            Get
                Return _TELEPH
            End Get
        End Property

        Public ReadOnly Property Telecopie As String
            Get
                Return _TELECO
            End Get
        End Property

        Public ReadOnly Property NumeroSiren As String
            Get
                Return _NUSIRE
            End Get
        End Property

        Public ReadOnly Property NumeroNic As String
            Get
                Return _NUMNIC
            End Get
        End Property

        Public ReadOnly Property CodeNaf As String
            Get
                Return _NUMNAF
            End Get
        End Property

        Public ReadOnly Property NumeroTvaIntracommunautaire As String
            Get
                Return _NTVINT
            End Get
        End Property

        ''' <summary>
        ''' Converts the stored integer with ToOracleDate on every read; the resulting Date is not
        ''' cached.
        ''' </summary>
        Public ReadOnly Property DateSaisie As Date
            Get
                Return _DADESA.ToOracleDate(True)
            End Get
        End Property

        Public ReadOnly Property NumeroDetenteur As String
            Get
                Return _NUDETE
            End Get
        End Property

        Public ReadOnly Property Mail As String
            Get
                Return _TIMAIL
            End Get
        End Property

#End Region


#Region " VARIABLES MEMBRES "

        ''' <summary>
        ''' These fields are named after the source columns. They are set only by
        ''' FillEntityFromDataRow and InternalDeserializeOwnedData, and _DADESA keeps the raw
        ''' integer form of the entry date.
        ''' </summary>
        Private _CdComptabilite As String
        Private _IDTIGR As String
        Private _RASOCI As String
        Private _ADRES1 As String
        Private _ADRES2 As String
        Private _ADRES3 As String
        Private _ADRES4 As String
        Private _ADRES5 As String
        Private _COPOST As String
        Private _VITIER As String
        Private _PATIER As String
        Private _TELEPH As String
        Private _TELECO As String
        Private _NUSIRE As String
        Private _NUMNIC As String
        Private _NUMNAF As String
        Private _NTVINT As String
        Private _DADESA As Integer
        Private _NUDETE As String
        Private _TIMAIL As String

#End Region

    End Class

End Namespace
