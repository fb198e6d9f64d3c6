' Builds per-herd counts of electronic bovine boucles for one billing period and wraps each herd's
' totals in a serializable entity. InnerLoad reads the bilan rows that fall between the period's
' first and last day. It groups them by herd number into DecompteBoucles, putting each row into an
' N10 or R2 bucket by TypeBoucle and an HDX or FDX bucket by TypeElectronique. It then adds one
' BilanBoucBovinElec per herd to a new collection. An optional handler receives begin, per-item
' and end events that share one Guid.
Imports System.Runtime.Serialization

Imports Lordaren.Belterex.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Process.Extractions

Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References

Namespace Elevage.Objets.Statistiques

    ''' <summary>
    ''' Classe représentant le bilan des boucles pour un cheptel.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class BilanBoucBovinElec
        Inherits Cheptel
        Implements ICopyable(Of BilanBoucBovinElec)

#Region "Champs privés"

        ''' <summary>
        ''' Supplies DateDebutPeriode and DateFinPeriode; set by the public constructor or restored
        ''' by InternalDeserializeOwnedData.
        ''' </summary>
        Private _Periode As Periode
        ''' <summary>
        ''' Holds the four counts read by the Nombre* properties; the totals are summed from them on
        ''' each read.
        ''' </summary>
        Private _Bilan As DecompteBoucles

#End Region

#Region "Constructeur"

        ''' <summary>
        ''' Both arguments are rejected when Nothing, so the getters below can dereference the
        ''' fields on a constructed instance without checks.
        ''' </summary>
        Public Sub New(ByVal chept As IdentifiantCheptel, ByVal per As Periode, ByVal bil As DecompteBoucles)
            MyBase.New(chept)

            If per Is Nothing Then
                Throw New ArgumentNullException("per")
            End If
            If bil Is Nothing Then
                Throw New ArgumentNullException("bil")
            End If

            _Periode = per
            _Bilan = bil
        End Sub

        ''' <summary>
        ''' Pairs with GetObjectData; both only delegate to Cheptel, and the two fields here travel
        ''' through the fast serializer overrides.
        ''' </summary>
        Private Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' The base data is written first, then the period, then the counts;
        ''' InternalDeserializeOwnedData must read in exactly this order.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteObject(_Periode)
            writer.WriteObject(_Bilan)
        End Sub

        ''' <summary>
        ''' Mirrors InternalSerializeOwnedData: base data first, then period, then counts, each cast
        ''' back to its type.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _Periode = DirectCast(.ReadObject(), Periode)
                _Bilan = DirectCast(.ReadObject(), DecompteBoucles)
            End With
        End Sub

#Region "Interface IClonable"

        ''' <summary>
        ''' Shadows the inherited Copy so callers get a typed copy; the cast relies on CopyCore
        ''' returning an instance of this class.
        ''' </summary>
        Public Shadows Function Copy() As BilanBoucBovinElec Implements ICopyable(Of BilanBoucBovinElec).Copy
            Return DirectCast(CopyCore(), BilanBoucBovinElec)
        End Function

#End Region

#Region "Propriétés publiques"

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Cheptel à facturer en boucles élec. bovine"
            End Get
        End Property

        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' Inherited from Cheptel; identifies the entity by its formatted tiers number.
                Return FormattedNumeroTiers
            End Get
        End Property

        Public ReadOnly Property DateDebutPeriode As DateTime
            Get
                Return _Periode.PremierJour
            End Get
        End Property

        Public ReadOnly Property DateFinPeriode As DateTime
            Get
                Return _Periode.DernierJour
            End Get
        End Property

        Public ReadOnly Property NombreN10Hdx As Integer
            Get
                Return _Bilan.NombreN10Hdx
            End Get
        End Property

        Public ReadOnly Property NombreN10Fdx As Integer
            Get
                Return _Bilan.NombreN10Fdx
            End Get
        End Property

        Public ReadOnly Property NombreR2Hdx As Integer
            Get
                Return _Bilan.NombreR2Hdx
            End Get
        End Property

        Public ReadOnly Property NombreR2Fdx As Integer
            Get
                Return _Bilan.NombreR2Fdx
            End Get
        End Property

        Public ReadOnly Property NombreTotalN10 As Integer
            Get
                ' Sums both electronic kinds for N10, e.g. 3 HDX plus 5 FDX gives 8.
                Return Me.NombreN10Fdx + Me.NombreN10Hdx
            End Get
        End Property

        Public ReadOnly Property NombreTotalR2 As Integer
            Get
                Return Me.NombreR2Fdx + Me.NombreR2Hdx
            End Get
        End Property

#End Region

    End Class

#Region "Collection "

    ''' <summary>
    ''' Collection de <see cref="BilanBoucBovinElec"></see> à facturer en boucles bovin électroniques.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class BilanBoucBovinElecCollection
        Inherits BaseDataEntityCollection(Of BilanBoucBovinElec)

#Region "Constructeur"

        ''' <summary>
        ''' Private so instances are made only through NewInstance.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        Private Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Public Shared Function NewInstance() As BilanBoucBovinElecCollection
            Return New BilanBoucBovinElecCollection()
        End Function

        ''' <summary>
        ''' Fills a fresh collection from an existing sequence through the base
        ''' InitializeCollection, without querying anything.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of BilanBoucBovinElec)) As BilanBoucBovinElecCollection
            Dim instance As BilanBoucBovinElecCollection = NewInstance()

            instance.InitializeCollection(queryResult)

            Return instance
        End Function

        Public Shared Function Load(ByVal per As Periode) As BilanBoucBovinElecCollection
            Return InnerLoad(per, Nothing)
        End Function

        Public Shared Function Load(per As Periode, handler As EventHandler(Of DataProcessingEventArgs)) As BilanBoucBovinElecCollection
            Return InnerLoad(per, handler)
        End Function

        ''' <summary>
        ''' Both public Load overloads funnel here; the handler may be Nothing, in which case no
        ''' events are raised.
        ''' </summary>
        Private Shared Function InnerLoad(ByVal per As Periode, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanBoucBovinElecCollection
            If per Is Nothing Then Throw New ArgumentNullException("per")

            Dim resultat As BilanBoucBovinElecCollection = NewInstance()
            ' Keyed by herd number only; rows from the source with the same Numero are merged into
            ' one DecompteBoucles.
            Dim cheptels As New Dictionary(Of String, DecompteBoucles)

            For Each bilan As BilanBoucleBovin In BilanBoucleBovinCollection.LoadBilanElec(per.PremierJour, per.DernierJour, Nothing)
                Dim codeTiers As String = bilan.NumeroCheptel.Numero

                ' The first row seen for a herd creates its zeroed counts, so a herd whose rows
                ' match neither HDX nor FDX still yields an entity with all counts at 0.
                If Not cheptels.ContainsKey(codeTiers) Then
                    cheptels.Add(codeTiers, New DecompteBoucles())
                End If

                ' TypeBoucle "4" goes to N10, every other value to R2. For example, rows ("4",
                ' HDX, 10), ("4", FDX, 2) and ("1", HDX, 1) for one herd give N10Hdx 10, N10Fdx 2,
                ' R2Hdx 1 and R2Fdx 0.
                If bilan.TypeBoucle = "4" Then
                    If bilan.TypeElectronique = "HDX" Then
                        cheptels(codeTiers).NombreN10Hdx += bilan.NombreBoucles
                    End If
                    If bilan.TypeElectronique = "FDX" Then
                        cheptels(codeTiers).NombreN10Fdx += bilan.NombreBoucles
                    End If
                Else
                    If bilan.TypeElectronique = "HDX" Then
                        cheptels(codeTiers).NombreR2Hdx += bilan.NombreBoucles
                    End If
                    If bilan.TypeElectronique = "FDX" Then
                        cheptels(codeTiers).NombreR2Fdx += bilan.NombreBoucles
                    End If
                End If
            Next

            Dim loaded As Integer = 0
            ' One Guid per load ties the begin, progress and end events together.
            Dim idTraitement As Guid = Guid.NewGuid()

            ' Announces the number of herds to be added; with no source rows this count is 0, and
            ' the begin and end events still fire.
            If handler IsNot Nothing Then handler(resultat, New DataProcessingEventArgs(DataProcessingEventType.BeginLoadData, New BeginLoadDataEventArgs(cheptels.Count, idTraitement)))

            ' Remplit la collection avec les décomptes par cheptel
            For Each kvp As KeyValuePair(Of String, DecompteBoucles) In cheptels
                ' The herd identifier is rebuilt with the country code "FR" and the dictionary
                ' key, and every entity shares the same period object.
                resultat.Add(New BilanBoucBovinElec(New IdentifiantCheptel("FR", kvp.Key), per, kvp.Value))
                loaded += 1

                ' Reports progress as herds added so far out of the total, e.g. 2 of 5 after the
                ' second herd.
                If handler IsNot Nothing Then handler(resultat, New DataProcessingEventArgs(DataProcessingEventType.LoadingData, New DataLoadingEventArgs(loaded, cheptels.Count, idTraitement)))
            Next

            If handler IsNot Nothing Then handler(resultat, New DataProcessingEventArgs(DataProcessingEventType.EndLoadData, New EndLoadDataEventArgs(idTraitement)))

            Return resultat
        End Function

    End Class

#End Region

End Namespace
