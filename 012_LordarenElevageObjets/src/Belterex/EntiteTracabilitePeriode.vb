' Holds one activity period of a traceability entity: a species code, the period's start and end
' dates, a filière code and a rearing mode. Each code is paired with a label that is resolved
' once, when the row is read. Instances can only come from a data row or from deserialization,
' because both constructors are private. After construction every value is exposed read-only. The
' eight fields go through the fast serializer in a fixed order that the write and read methods
' must share. The entity cannot reload itself from the database.
Imports Lordaren.Belterex.Data
Imports Lordaren.Elevage.Objets.Belterex.DictionarySpecialized
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization

Namespace Belterex

    <Serializable()> _
    Public NotInheritable Class EntiteTracabilitePeriode
        Inherits DataEntity
        Implements ICopyable(Of EntiteTracabilitePeriode)

#Region " Constructors "

        ''' <summary>
        ''' Only way to build an instance from the database; the row and its position go to the base
        ''' class unchanged.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Implémentation de DataEntity "

        ''' <summary>
        ''' Writes this class's eight fields after the base data. InternalDeserializeOwnedData must
        ''' read them back field for field and type for type. Adding, removing or reordering a field
        ''' here without the same change there shifts every later read.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_EspeceElem)
            writer.WriteOptimized(_LibEspeceElem)
            writer.WriteOptimized(_DebPrd)
            writer.WriteOptimized(_FinPrd)
            writer.WriteOptimized(_CodeFiliere)
            writer.WriteOptimized(_LibCodeFiliere)
            writer.WriteOptimized(_ModeElevage)
            writer.WriteOptimized(_LibModeElevage)
        End Sub

        ''' <summary>
        ''' Reads the base data first and then the same eight values in the order they were written.
        ''' The two period dates use the DateTime reader and the six codes and labels use the string
        ''' reader.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _EspeceElem = .ReadOptimizedString()
                _LibEspeceElem = .ReadOptimizedString()
                _DebPrd = .ReadOptimizedDateTime()
                _FinPrd = .ReadOptimizedDateTime()
                _CodeFiliere = .ReadOptimizedString()
                _LibCodeFiliere = .ReadOptimizedString()
                _ModeElevage = .ReadOptimizedString()
                _LibModeElevage = .ReadOptimizedString()
            End With
        End Sub

        ''' <summary>
        ''' Typed wrapper over the base CopyCore that casts the result back to this class.
        ''' </summary>
        Public Shadows Function Copy() As EntiteTracabilitePeriode Implements ICopyable(Of EntiteTracabilitePeriode).Copy
            Return DirectCast(MyBase.CopyCore(), EntiteTracabilitePeriode)
        End Function

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' Joins the species label and the period start. For example, "Porc-" is followed
                ' by the start date in the current culture's short format, so the text changes
                ' with the thread culture.
                Return String.Concat(Me._LibEspeceElem, "-", Me._DebPrd.ToShortDateString())
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Période d'activité d'une EGET"
            End Get
        End Property

        ''' <summary>
        ''' EspeceElem and TDDebPrd must be present in the row; TDFinPrd, CodeFil and ModeElv may be
        ''' null.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            _EspeceElem = dRow("EspeceElem").ToString
            ' Code "P" gets the fixed label Porc and never touches the species dictionary. Any
            ' other code is looked up and its LibRef is kept as the label.
            If _EspeceElem = "P" Then
                _LibEspeceElem = "Porc"
            Else
                _LibEspeceElem = EspeceElementaireDictionary.NewInstance()(_EspeceElem).LibRef
            End If
            ' CDate of a DBNull value throws InvalidCastException, so a row without a start date
            ' cannot be loaded.
            _DebPrd = CDate(dRow("TDDebPrd"))
            If Not dRow.IsNull("TDFinPrd") Then
                _FinPrd = CDate(dRow("TDFinPrd"))
            Else
                ' An open period with no end date is stored as Date.MinValue, and DateFinPeriode
                ' returns that value for it.
                _FinPrd = Date.MinValue
            End If
            If Not dRow.IsNull("CodeFil") Then
                _CodeFiliere = dRow("CodeFil").ToString
                _LibCodeFiliere = CodeFiliereDictionary.NewInstance()(_CodeFiliere).LibRef
            Else
                ' A null filière leaves both the code and its label as empty strings rather than
                ' Nothing, and no dictionary lookup is made.
                _CodeFiliere = String.Empty
                _LibCodeFiliere = String.Empty
            End If
            ' Same rule as the filière: the rearing-mode label is looked up only when a code is
            ' present.
            If Not dRow.IsNull("ModeElv") Then
                _ModeElevage = dRow("ModeElv").ToString
                _LibModeElevage = ModeElevageDictionary.NewInstance()(_ModeElevage).LibRef
            Else
                _ModeElevage = String.Empty
                _LibModeElevage = String.Empty
            End If
        End Sub

        ''' <summary>
        ''' Reloading a single period is not supported. The property calls the base helper that
        ''' reports this, and it returns Nothing only if control comes back from that helper.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ThrowNoReloadSupportException()
                Return Nothing
            End Get
        End Property

#End Region

#Region "Propriétés"

        Public ReadOnly Property EspeceElementaire() As String
            Get
                Return Me._EspeceElem
            End Get
        End Property

        Public ReadOnly Property LibelleEspeceElementaire() As String
            Get
                Return Me._LibEspeceElem
            End Get
        End Property

        Public ReadOnly Property DateDebutPeriode() As Date
            Get
                Return _DebPrd
            End Get
        End Property

        Public ReadOnly Property DateFinPeriode() As Date
            Get
                Return _FinPrd
            End Get
        End Property

        Public ReadOnly Property CodeFiliere() As String
            Get
                Return Me._CodeFiliere
            End Get
        End Property

        Public ReadOnly Property LibelleCodeFiliere() As String
            Get
                Return Me._LibCodeFiliere
            End Get
        End Property

        Public ReadOnly Property ModeElevage() As String
            Get
                Return Me._ModeElevage
            End Get
        End Property

        Public ReadOnly Property LibelleModeElevage() As String
            Get
                Return Me._LibModeElevage
            End Get
        End Property

#End Region

#Region "Champs privés"

        Private _EspeceElem As String
        Private _LibEspeceElem As String
        Private _DebPrd As Date
        ''' <summary>
        ''' Holds Date.MinValue when the source row had no end date.
        ''' </summary>
        Private _FinPrd As Date
        Private _CodeFiliere As String
        Private _LibCodeFiliere As String
        Private _ModeElevage As String
        Private _LibModeElevage As String

#End Region

    End Class

End Namespace
