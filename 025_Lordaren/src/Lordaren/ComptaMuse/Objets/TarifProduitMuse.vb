' Holds one price period of a product: start date, amount before tax, amount including tax, and
' end date. The Friend constructor takes dates as Int32 values, converts them with ToOracleDate,
' and derives the end date from either an end value or a usage limit. The FastSerializer overrides
' write and read the four fields in a fixed order. Copy delegates to the base CopyCore.
' TarifProduitMuseCollection.GetTarif picks among these objects by DateDebut alone.
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization
Imports GallaTor.Extensions

Namespace Lordaren.ComptaMuse.Objets

    ''' <summary>
    ''' Tarif d'un produit à une date donnée
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class TarifProduitMuse

        Inherits BaseEntity
        Implements ICopyable(Of TarifProduitMuse)

#Region " CONSTRUCTEURS "

        ''' <summary>
        ''' A dtFin of zero means no end value. DateFin then takes the converted dtLimiteUilisation.
        ''' Otherwise dtFin is treated as exclusive: if it converts to day D, DateFin is D minus one
        ''' day.
        ''' </summary>
        Friend Sub New( _
            ByVal dtDebut As Int32, ByVal montantHT As Decimal, ByVal montantTTC As Decimal _
            , ByVal dtFin As Int32, ByVal dtLimiteUilisation As Int32 _
        )
            _DateDebut = dtDebut.ToOracleDate(True)
            _MontantHT = montantHT
            _MontantTTC = montantTTC
            _DateFin = If(dtFin = 0, dtLimiteUilisation.ToOracleDate(True), dtFin.ToOracleDate(True).AddDays(-1))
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
        ''' Writes start date, HT amount, TTC amount and end date in this order.
        ''' InternalDeserializeOwnedData must read the same sequence.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_DateDebut)
            writer.WriteOptimized(_MontantHT)
            writer.WriteOptimized(_MontantTTC)
            writer.WriteOptimized(_DateFin)

        End Sub

        ''' <summary>
        ''' Reads the same sequence as the writer. Swapping the two decimal reads would silently
        ''' exchange the HT and TTC amounts.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _DateDebut = .ReadOptimizedDateTime
                _MontantHT = .ReadOptimizedDecimal
                _MontantTTC = .ReadOptimizedDecimal
                _DateFin = .ReadOptimizedDateTime
            End With

        End Sub

#End Region

#Region " METHODES DE REPLICATION "

        ''' <summary>
        ''' The base CopyCore produces the copy; this method only casts it back to the concrete
        ''' type.
        ''' </summary>
        Public Function Copy() As TarifProduitMuse Implements ICopyable(Of TarifProduitMuse).Copy
            Return CType(Me.CopyCore, TarifProduitMuse)
        End Function

#End Region

#Region " MODIFICATION EN MEMOIRE DES PROPRIETES "

        ''' <summary>
        ''' ToShortDateString follows the current culture, while the amount goes through
        ''' ToFormatInvariant. The date part of this label therefore varies with the thread culture.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return "{0} - {1} HT".ToFormatInvariant(_DateDebut.ToShortDateString, _MontantHT)
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Tarif Produit Muse"
            End Get
        End Property

        Public ReadOnly Property DateDebut() As Date
            Get
                Return _DateDebut
            End Get
        End Property

        Public ReadOnly Property MontantHT() As Decimal
            Get
                Return _MontantHT
            End Get
        End Property

        Public ReadOnly Property MontantTtc() As Decimal
            Get
                Return _MontantTTC
            End Get
        End Property

        Public ReadOnly Property DateFin() As Date
            Get
                Return _DateFin
            End Get
        End Property

#End Region

#Region " VARIABLES MEMBRES "

        Private _DateDebut As Date
        Private _MontantHT As Decimal
        Private _MontantTTC As Decimal
        Private _DateFin As Date

#End Region

    End Class

End Namespace
