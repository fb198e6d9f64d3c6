' Loads, for one herd, a statistics row describing its stock of N98 birth tags from the stored
' procedure stats.sp_get_V_ETAT_STOCK_N98 and turns it into an EtatStockN98 entity. Load fetches
' the row through ReadData and builds the entity from it. FillEntityFromDataRow maps the columns
' to fields and ends by calling CalculePropositions, so the allowed maximum and the proposed order
' are fixed when the row is loaded, not on each read. The herd and its detailed tag stock are
' fetched lazily on first access and cached behind load flags, which travel with every other field
' through the fast serializer in a fixed order. EtatStockN98Collection only wraps a set of such
' entities and is built through NewInstance.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References

Imports Lordaren.Belterex.Data
Imports Lordaren.Elevage.Objets.Belterex

Imports Microsoft.Data.SqlClient

Namespace Belterex.Statistiques

    ''' <summary>
    ''' Objet contenant la situation du stock de boucles de naissance N98 (valable seulement pour les cheptels Bovins) : statistique
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class EtatStockN98
        Inherits DataEntity
        Implements ICopyable(Of EtatStockN98)

#Region " Champs "

        ''' <summary>
        ''' Herd key: it identifies the entity and is the only key used by ReloadDataRow and by both
        ''' lazy loads.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel
        Private _NbTotalBovins As Integer
        Private _NbNaissance12mois As Integer
        Private _NbFemellesPlus1An As Integer
        Private _StockActuel As Integer
        Private _StockEncoursCommande As Integer
        Private _StockTotal As Integer
        Private _StockPlus2Ans As Integer
        Private _TauxStockRestant As Decimal
        Private _DtDerniereEditionBonCommande As Date
        Private _DtMajSkb As Date
        Private _DtMajMvt As Date

        ''' <summary>
        ''' Lazy-load flag and cache for DetailStockDisponible; the flag, not a Nothing check,
        ''' decides whether the detail is queried again.
        ''' </summary>
        Private _Loaded_StockDisponible As Boolean
        Private _StockDisponible As BoucleNaissBovinCollection

        ''' <summary>
        ''' Same flag-and-cache pattern for Cheptel, except that a Nothing result from the load is
        ''' kept as is.
        ''' </summary>
        Private _Loaded_Cheptel As Boolean
        Private _Cheptel As Cheptel

        ''' <summary>
        ''' Both values are derived by CalculePropositions rather than read from the row, and they
        ''' are serialized so a deserialized copy keeps them without recomputing.
        ''' </summary>
        Private _NbMaxAutorise As Integer
        Private _NbPropose As Integer

#End Region

#Region " Constructeurs "

        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Constructeur de désérialisation
        ''' </summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                        ByVal context As System.Runtime.Serialization.StreamingContext)
            'délégation
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Sérialisation de l'objet
        ''' </summary>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                           ByVal context As System.Runtime.Serialization.StreamingContext)
            'délégation
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Serialisation rapide de l'objet
        ''' </summary>
        ''' <param name="writer">Writer utilisé pour la sérialisation</param>
        ''' <param name="context">Contexte pouvant être défini lors de la sérialisation des données internes</param>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            'Appel InternalSerialize de la classe de base
            MyBase.InternalSerializeOwnedData(writer, context)

            'Sérialisation de toutes les propriétés
            'informations générales
            writer.WriteObject(_NumeroCheptel)
            ' Each field from here on is written in exactly the order, and with the matching type,
            ' that InternalDeserializeOwnedData reads it back; adding, removing or reordering a
            ' field on one side only corrupts every value that follows.
            writer.WriteOptimized(_NbTotalBovins)
            writer.WriteOptimized(_NbNaissance12mois)
            writer.WriteOptimized(_NbFemellesPlus1An)
            writer.WriteOptimized(_StockActuel)
            writer.WriteOptimized(_StockEncoursCommande)
            writer.WriteOptimized(_StockTotal)
            writer.WriteOptimized(_StockPlus2Ans)
            writer.WriteOptimized(_TauxStockRestant)
            writer.WriteOptimized(_DtDerniereEditionBonCommande)
            writer.WriteOptimized(_DtMajSkb)
            writer.WriteOptimized(_DtMajMvt)

            'variables privées de contrôle de chargement
            writer.Write(_Loaded_StockDisponible)
            ' The cached collection is written even when it was never loaded (it is then Nothing),
            ' so the flag and its cache are restored as a pair.
            writer.WriteObject(_StockDisponible)

            writer.Write(_Loaded_Cheptel)
            writer.WriteObject(_Cheptel)

            'autres propriétés
            writer.WriteOptimized(_NbMaxAutorise)
            writer.WriteOptimized(_NbPropose)

        End Sub

        ''' <summary>
        ''' Désérialisation rapide de l'objet
        ''' </summary>
        ''' <param name="reader">Reader utilisé pour la désérialisation</param>
        ''' <param name="context">Contexte pouvant être défini lors de la désérialisation des données internes</param>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            'Appel InternalDeserialize de la classe de base
            MyBase.InternalDeserializeOwnedData(reader, context)

            'Désérialisation de toutes les propriétés
            With reader
                'informations générales
                _NumeroCheptel = CType(.ReadObject(), IdentifiantCheptel)
                ' Reads mirror the writes one for one: each optimized Integer comes back through
                ' ReadOptimizedInt32, the Decimal through ReadOptimizedDecimal and the three Dates
                ' through ReadOptimizedDateTime.
                _NbTotalBovins = .ReadOptimizedInt32()
                _NbNaissance12mois = .ReadOptimizedInt32()
                _NbFemellesPlus1An = .ReadOptimizedInt32()
                _StockActuel = .ReadOptimizedInt32()
                _StockEncoursCommande = .ReadOptimizedInt32()
                _StockTotal = .ReadOptimizedInt32()
                _StockPlus2Ans = .ReadOptimizedInt32()
                _TauxStockRestant = .ReadOptimizedDecimal()
                _DtDerniereEditionBonCommande = .ReadOptimizedDateTime()
                _DtMajSkb = .ReadOptimizedDateTime()
                _DtMajMvt = .ReadOptimizedDateTime()

                'variables privées de contrôle de chargement
                _Loaded_StockDisponible = .ReadBoolean()
                ' Restoring each flag with its cache means a deserialized object does not re-query
                ' a detail that was already loaded before serialization, and still loads one that
                ' was not.
                _StockDisponible = CType(.ReadObject(), BoucleNaissBovinCollection)

                _Loaded_Cheptel = .ReadBoolean()
                _Cheptel = CType(.ReadObject(), Cheptel)

                'autres propriétés
                _NbMaxAutorise = .ReadOptimizedInt32()
                ' The proposal figures are restored rather than recomputed, because
                ' CalculePropositions only runs from FillEntityFromDataRow.
                _NbPropose = .ReadOptimizedInt32()
            End With

        End Sub

        ''' <summary>
        ''' Clone l'instance en cours pour créer une copie conforme
        ''' </summary>
        ''' <returns>Une instance clone de l'instance en cours</returns>
        Public Shadows Function Copy() As EtatStockN98 Implements ICopyable(Of EtatStockN98).Copy
            ' The base copy is cast back to this type so callers get a typed clone through
            ' ICopyable.
            Return CType(MyBase.CopyCore(), EtatStockN98)
        End Function

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The herd number alone identifies this statistic, matching the single key passed
                ' to ReadData.
                Return Me._NumeroCheptel.ToString()
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Etat du stock de boucles de naissance N98 (bovins)"
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            'chargement des informations générales
            _NumeroCheptel = New IdentifiantCheptel("FR", dRow("Cheptel").ToString())
            ' NbTotalBovins, DtMajMVT and DtMajSKB are converted without a null check, so the row
            ' must carry values there, because CInt or CDate on DBNull throws
            ' InvalidCastException. The other counters fall back to 0, and the last order-form
            ' date falls back to Date.MinValue.
            _NbTotalBovins = CInt(dRow("NbTotalBovins"))
            If dRow.IsNull("NbNaissances12mois") Then _NbNaissance12mois = 0 Else _NbNaissance12mois = CInt(dRow("NbNaissances12mois"))
            If dRow.IsNull("NbFemellesPlus1an") Then _NbFemellesPlus1An = 0 Else _NbFemellesPlus1An = CInt(dRow("NbFemellesPlus1an"))
            If dRow.IsNull("StockActuel") Then _StockActuel = 0 Else _StockActuel = CInt(dRow("StockActuel"))
            If dRow.IsNull("StockEnCommande") Then _StockEncoursCommande = 0 Else _StockEncoursCommande = CInt(dRow("StockEnCommande"))
            If dRow.IsNull("StockTotal") Then _StockTotal = 0 Else _StockTotal = CInt(dRow("StockTotal"))
            If dRow.IsNull("StockPlus2ans") Then _StockPlus2Ans = 0 Else _StockPlus2Ans = CInt(dRow("StockPlus2ans"))
            If dRow.IsNull("TauxStockRestant") Then _TauxStockRestant = 0 Else _TauxStockRestant = CDec(dRow("TauxStockRestant"))
            If dRow.IsNull("DtDernierEnvoiBonCommande") Then _DtDerniereEditionBonCommande = Date.MinValue Else _DtDerniereEditionBonCommande = CDate(dRow("DtDernierEnvoiBonCommande"))
            _DtMajMvt = CDate(dRow("DtMajMVT"))
            _DtMajSkb = CDate(dRow("DtMajSKB"))

            'réinitialise les collections
            _Loaded_StockDisponible = False
            ' Clearing both lazy caches after each fill makes the next access to
            ' DetailStockDisponible or Cheptel query again for the current row instead of
            ' returning data cached from an earlier one.
            _StockDisponible = Nothing

            'réinitialise les propriétés/objets chargés
            _Loaded_Cheptel = False
            ' The proposals computed next read the female, birth and total-stock counters set
            ' above, so that call has to stay after them.
            _Cheptel = Nothing

            'calcule les valeurs proposées
            Me.CalculePropositions()

        End Sub

        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Re-fetches the row with the same stored procedure, keyed on the stored herd
                ' number.
                Return Me.ReadData(Me._NumeroCheptel)
            End Get
        End Property

#End Region

#Region " Propriétés "

        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return Me._NumeroCheptel
            End Get
        End Property

        Public ReadOnly Property Cheptel() As Cheptel
            Get

                ' The first access loads the herd and sets the flag even if Load returned Nothing,
                ' so a missing herd is not queried again and Nothing is returned from then on.
                If Not Me._Loaded_Cheptel Then
                    Me._Cheptel = Belterex.Cheptel.Load(Me._NumeroCheptel)
                    Me._Loaded_Cheptel = True
                End If

                Return Me._Cheptel

            End Get
        End Property

        Public ReadOnly Property NombreTotalBovins() As Integer
            Get
                Return Me._NbTotalBovins
            End Get
        End Property

        Public ReadOnly Property NombreNaissances12Mois() As Integer
            Get
                Return Me._NbNaissance12mois
            End Get
        End Property

        Public ReadOnly Property NombreFemellesPlus1An() As Integer
            Get
                Return Me._NbFemellesPlus1An
            End Get
        End Property

        Public ReadOnly Property StockActuel() As Integer
            Get
                Return Me._StockActuel
            End Get
        End Property

        Public ReadOnly Property StockEncoursCommande() As Integer
            Get
                Return Me._StockEncoursCommande
            End Get
        End Property

        Public ReadOnly Property StockTotal() As Integer
            Get
                Return Me._StockTotal
            End Get
        End Property

        Public ReadOnly Property StockPlus2Ans() As Integer
            Get
                Return Me._StockPlus2Ans
            End Get
        End Property

        Public ReadOnly Property TauxStockRestant() As Decimal
            Get
                Return Me._TauxStockRestant
            End Get
        End Property

        ''' <summary>
        ''' Compares against _NbMaxAutorise from CalculePropositions, which is never below 10; for
        ''' example, a total stock of 85 against a maximum of 80 gives True.
        ''' </summary>
        Public ReadOnly Property DepasseMaxAutorise() As Boolean
            Get
                Return (Me._StockTotal > Me._NbMaxAutorise)
            End Get
        End Property

        Public ReadOnly Property DateDerniereEditionBonCommande() As Date
            Get
                Return Me._DtDerniereEditionBonCommande
            End Get
        End Property

        Public ReadOnly Property DateMajSkb() As Date
            Get
                Return Me._DtMajSkb
            End Get
        End Property

        Public ReadOnly Property DateMajMvt() As Date
            Get
                Return Me._DtMajMvt
            End Get
        End Property

        Public ReadOnly Property DetailStockDisponible() As BoucleNaissBovinCollection
            Get

                If Not Me._Loaded_StockDisponible Then
                    ' The detail is loaded once per fill. A Nothing result is replaced by an empty
                    ' collection, so a freshly loaded detail is never Nothing.
                    Me._StockDisponible = Belterex.BoucleNaissBovinCollection.Load(Me._NumeroCheptel, True, False)

                    If Me._StockDisponible Is Nothing Then Me._StockDisponible = Belterex.BoucleNaissBovinCollection.NewInstance()

                    Me._Loaded_StockDisponible = True
                End If

                Return Me._StockDisponible

            End Get
        End Property

        Public ReadOnly Property PropositionCommandeNombre() As Integer
            Get
                Return Me._NbPropose
            End Get
        End Property

        Public ReadOnly Property NombreMaximumAutorise() As Integer
            Get
                Return Me._NbMaxAutorise
            End Get
        End Property

        ''' <summary>
        ''' Derives two figures from the loaded counters. The ceiling is females over one year old
        ''' minus total stock. The proposal is births over twelve months minus total stock, plus a
        ''' 20% margin. Each figure is snapped to a step that grows with its size, and the proposal
        ''' is then capped by the ceiling.
        ''' </summary>
        Private Sub CalculePropositions()

            'calcul du maximum autorisé
            Dim nbTmp As Integer = Me._NbFemellesPlus1An - Me._StockTotal

            'contrôles
            If nbTmp < 10 Then nbTmp = 10

            ' nbTmp was clamped to at least 10 just above, so this first branch only runs for
            ' exactly 10 and the ceiling is never below 10. From 11 to 50 the value is floored to
            ' a multiple of 5, and above 50 to a multiple of 10. For example, 120 females and a
            ' stock of 40 give 80, which stays 80; 37 floors to 35; 57 floors to 50; and a
            ' negative difference gives 10.
            If nbTmp <= 10 Then
                'commande par unité
                Me._NbMaxAutorise = nbTmp
            ElseIf nbTmp > 10 And nbTmp <= 50 Then
                'commande par multiple de 5
                Me._NbMaxAutorise = CInt(Math.Floor(nbTmp / (5 * 1)) * (5 * 1))
            ElseIf nbTmp > 50 Then
                'commande par multiple de 10
                Me._NbMaxAutorise = CInt(Math.Floor(nbTmp / (5 * 2)) * (5 * 2))
            End If

            'calcul de la proposition de commande
            Dim prop As Double = Me._NbNaissance12mois - Me._StockTotal

            'on ajoute 20 % de marge au cas où...
            prop *= 1.2

            'contrôles
            If prop < 0 Then prop = 0

            ' Up to 10 the value goes through CInt, which rounds to the nearest integer with ties
            ' to even. Above that, Math.Round (also ties to even by default) snaps it to multiples
            ' of 5 up to 50, 10 up to 100, and 20 beyond. Example: 60 births and a stock of 20
            ' give 40 × 1.2 = 48; 48 / 5 = 9.6 rounds to 10, so the proposal is 50. Snapping can
            ' move a value across a band edge: 52 gives 50 and 103 gives 100.
            If prop <= 10 Then
                'propose par unité
                Me._NbPropose = CInt(prop)
            ElseIf prop > 10 And prop <= 50 Then
                'propose par multiple de 5
                Me._NbPropose = CInt(Math.Round(prop / (5 * 1)) * (5 * 1))
            ElseIf prop > 50 And prop <= 100 Then
                'propose par multiple de 10
                Me._NbPropose = CInt(Math.Round(prop / (5 * 2)) * (5 * 2))
            ElseIf prop > 100 Then
                'propose par multiple de 20
                Me._NbPropose = CInt(Math.Round(prop / (5 * 4)) * (5 * 4))
            End If

            ' The cap keeps the proposal at or below the ceiling; the proposal of 50 above with a
            ' ceiling of 35 becomes 35. Since the ceiling is at least 10, proposals of 10 or less
            ' are never reduced.
            If Me._NbPropose > Me._NbMaxAutorise Then Me._NbPropose = Me._NbMaxAutorise

        End Sub

#End Region

#Region " Méthodes Statiques "

        Private Shared Function ReadData(ByVal numeroCheptel As IdentifiantCheptel) As DataRow

            Return (BelterexDataWorker.NewInstance()).GetDataRow(CommandType.StoredProcedure, _
                                                              "stats.sp_get_V_ETAT_STOCK_N98", _
                                                              New SqlParameter("@cheptel", numeroCheptel.Numero))

        End Function

        ''' <summary>
        ''' This overload only validates the herd and defers to the identifier overload.
        ''' </summary>
        Public Shared Shadows Function Load(ByVal chept As Cheptel) As EtatStockN98

            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            Return EtatStockN98.Load(chept.NumeroCheptel)

        End Function

        Public Shared Shadows Function Load(ByVal numeroCheptel As IdentifiantCheptel) As EtatStockN98

            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            Dim dRow As DataRow = EtatStockN98.ReadData(numeroCheptel)
            ' A single row is read, so its position is passed as 1. When there is no row the
            ' method returns Nothing rather than an empty entity.
            If dRow IsNot Nothing Then Return New EtatStockN98(dRow, 1)

            Return Nothing

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Collection d'état de stock de boucles N98 
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class EtatStockN98Collection
        Inherits BaseDataEntityCollection(Of EtatStockN98)

#Region " Constructeurs "

        ''' <summary>
        ''' Constructeur par défaut
        ''' </summary>
        Private Sub New()
            'délégation
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur de désérialisation
        ''' </summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                        ByVal context As System.Runtime.Serialization.StreamingContext)
            'délégation
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Sérialisation de l'objet
        ''' </summary>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                           ByVal context As System.Runtime.Serialization.StreamingContext)
            'délégation
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Shared NewInstance Methods "

        ''' <summary>
        ''' Créer une nouvelle instance de collection vide
        ''' </summary>
        ''' <returns>Une nouvelle collection vide</returns>
        Public Shared Shadows Function NewInstance() As EtatStockN98Collection

            ' Both constructors are private, so NewInstance is how callers obtain a collection.
            Return New EtatStockN98Collection

        End Function

        ''' <summary>
        ''' Créée une nouvelle instance de collection remplie à partir d'un résultat de requête
        ''' </summary>
        ''' <param name="queryResult">résultat de requête à utiliser pour la nouvelle collection</param>
        ''' <returns>Une nouvelle collection initialisée (remplie) </returns>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of EtatStockN98)) As EtatStockN98Collection

            'déclare la nouvelle entité
            Dim result As EtatStockN98Collection = NewInstance()
            ' InitializeCollection fills the fresh empty collection from any IEnumerable of
            ' entities, such as a LINQ filter over another collection.
            result.InitializeCollection(queryResult)

            Return result

        End Function

#End Region

    End Class

End Namespace
