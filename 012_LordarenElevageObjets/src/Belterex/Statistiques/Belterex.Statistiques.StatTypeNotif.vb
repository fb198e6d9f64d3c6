' Provides per-herd, per-year counts of declarations by mode (paper, electronic, ignored), read
' from stats stored procedures. One StatTypeNotif is loaded for a herd and a year through ReadData
' and stats.sp_get_V_TypeNotifMvt. StatTypeNotifCollection loads all rows of a herd at once
' through InternalLoad and stats.sp_getcol_V_TypeNotifMvt, optionally wiring a
' DataProcessingEventArgs handler to the data worker. The entity keeps no lazy state: its total
' and rates are computed on each read from the counters, and only the herd, the year and the three
' counters pass through the fast serializer. GetStatistiqueAnnee then picks one year out of a
' loaded collection.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References

Imports Lordaren.Belterex.Data
Imports Lordaren.Elevage.Objets.Belterex

Imports Microsoft.Data.SqlClient

Namespace Belterex.Statistiques

#Region " StatTypeNotif (entity) "

    ''' <summary>
    ''' Entité "Statistiques <mode de déclaration> d'un cheptel"
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class StatTypeNotif
        Inherits DataEntity
        Implements ICopyable(Of StatTypeNotif)

#Region " Champs "

        ''' <summary>
        ''' Herd and year together form the entity's key; both feed IdentiteEntiteMetier and
        ''' ReloadDataRow.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel
        Private _AnneeSaisie As Annee
        ''' <summary>
        ''' Counters by declaration mode; only paper and electronic take part in NombreTotal and the
        ''' two rates.
        ''' </summary>
        Private _NbPapier As Integer
        Private _NbElectronique As Integer
        Private _NbIgnore As Integer

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' Constructeur de chargement à partir d'un DataRow
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            'délégation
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

            'Sérialisation manuelle de toutes les propriétés
            'Membres "obligatoires"
            writer.WriteObject(Me._NumeroCheptel)
            ' The key members are written as objects and the counters in optimized form, and
            ' InternalDeserializeOwnedData must read them back in this exact order.
            writer.WriteObject(Me._AnneeSaisie)
            'Membres "non-obligatoires"
            writer.WriteOptimized(Me._NbPapier)
            writer.WriteOptimized(Me._NbElectronique)
            writer.WriteOptimized(Me._NbIgnore)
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

            'Désérialise manuelle de toutes les propriétés
            With reader
                'Membres "obligatoires"
                Me._NumeroCheptel = CType(.ReadObject(), IdentifiantCheptel)
                ' The casts and optimized reads mirror the written types; any mismatch or
                ' reordering with the writer shifts every later value.
                Me._AnneeSaisie = CType(.ReadObject(), Annee)
                'Membres "non-obligatoires"
                Me._NbPapier = .ReadOptimizedInt32()
                Me._NbElectronique = .ReadOptimizedInt32()
                Me._NbIgnore = .ReadOptimizedInt32()
            End With

        End Sub

        ''' <summary>
        ''' Clone l'instance en cours pour créer une copie conforme
        ''' </summary>
        ''' <returns>Une instance clone de l'instance en cours</returns>
        Public Shadows Function Copy() As StatTypeNotif Implements ICopyable(Of StatTypeNotif).Copy
            Return CType(MyBase.CopyCore(), StatTypeNotif)
        End Function

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The result is the herd text followed by the four-digit year in parentheses, so
                ' entities of the same herd stay distinguishable across years.
                Return Me._NumeroCheptel.ToString() + " (" + Me._AnneeSaisie.Notation4Chiffres + ")"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Statistiques <mode de déclaration> d'un cheptel"
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' All five columns are converted without null checks, so the row must carry a value in
            ' each, because CInt on DBNull throws InvalidCastException. The herd identifier is
            ' built with the "FR" prefix argument, as in EtatStockN98.
            Me._NumeroCheptel = New IdentifiantCheptel("FR", dRow("Cheptel").ToString())
            Me._AnneeSaisie = New Annee(CInt(dRow("AnneeSaisie")))

            Me._NbPapier = CInt(dRow("Papier"))
            Me._NbElectronique = CInt(dRow("Electronique"))
            Me._NbIgnore = CInt(dRow("Ignore"))

        End Sub

        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Re-reads the single row for the stored herd and year through the same procedure
                ' Load uses.
                Return Me.ReadData(Me._NumeroCheptel, Me._AnneeSaisie)
            End Get
        End Property

#End Region

#Region " Propriétés "

        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return Me._NumeroCheptel
            End Get
        End Property

        Public ReadOnly Property AnneeSaisie() As Annee
            Get
                Return Me._AnneeSaisie
            End Get
        End Property

        Public ReadOnly Property NombrePapier() As Integer
            Get
                Return Me._NbPapier
            End Get
        End Property

        Public ReadOnly Property NombreElectronique() As Integer
            Get
                Return Me._NbElectronique
            End Get
        End Property

        Public ReadOnly Property NombreIgnore() As Integer
            Get
                Return Me._NbIgnore
            End Get
        End Property

        ''' <summary>
        ''' Ignored declarations are left out: 30 paper, 70 electronic and 5 ignored give 100.
        ''' </summary>
        Public ReadOnly Property NombreTotal() As Integer
            Get
                Return Me._NbElectronique + Me._NbPapier
            End Get
        End Property

        Public ReadOnly Property TauxPapier() As Double
            Get
                ' VB's / divides two Integers as Double, so nothing is truncated: 30 paper out of
                ' 100 gives 30.0. When paper and electronic are both 0, the result is NaN (0/0)
                ' instead of an exception.
                Return Me._NbPapier / (Me._NbElectronique + Me._NbPapier) * 100
            End Get
        End Property

        Public ReadOnly Property TauxElectronique() As Double
            Get
                ' Uses the same denominator as TauxPapier, without NbIgnore, so the two rates sum
                ' to 100 whenever that total is non-zero; 70 electronic out of 100 gives 70.0.
                Return Me._NbElectronique / (Me._NbElectronique + Me._NbPapier) * 100
            End Get
        End Property

        Public ReadOnly Property Cheptel() As Cheptel
            Get
                ' Not cached: each access calls Cheptel.Load again, unlike the lazily cached herd
                ' in EtatStockN98.
                Return Belterex.Cheptel.Load(Me._NumeroCheptel)
            End Get
        End Property

#End Region

#Region " Méthodes Statiques "

        Private Shared Function ReadData(ByVal numeroCheptel As IdentifiantCheptel, _
                                         ByVal an As Annee) As DataRow

            ' @Annee receives the four-digit notation, whereas GetStatistiqueAnnee matches years
            ' on the two-digit notation.
            Return (BelterexDataWorker.NewInstance()).GetDataRow(CommandType.StoredProcedure, _
                                                              "stats.sp_get_V_TypeNotifMvt", _
                                                              New SqlParameter("@Cheptel", numeroCheptel.Numero), _
                                                              New SqlParameter("@Annee", an.Notation4Chiffres))

        End Function

        Public Shared Shadows Function Load(ByVal chept As Cheptel, _
                                            ByVal an As Annee) As StatTypeNotif

            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            ' Both arguments are required, since the single-row query is keyed on herd and year
            ' together.
            If an Is Nothing Then Throw New ArgumentNullException("an")

            Return StatTypeNotif.Load(chept.NumeroCheptel, an)

        End Function

        Public Shared Shadows Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                            ByVal an As Annee) As StatTypeNotif

            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")
            If an Is Nothing Then Throw New ArgumentNullException("an")

            Dim dRow As DataRow = StatTypeNotif.ReadData(numeroCheptel, an)
            ' The row position is fixed at 1; when no row comes back, the method returns Nothing.
            If dRow IsNot Nothing Then Return New StatTypeNotif(dRow, 1)

            Return Nothing

        End Function

#End Region

    End Class

#End Region


#Region " StatTypeNotifCollection (collection) "

    ''' <summary>
    ''' Holds the StatTypeNotif entities of one herd; both constructors are private, so instances
    ''' come only from NewInstance or the Load overloads.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class StatTypeNotifCollection
        Inherits BaseDataEntityCollection(Of StatTypeNotif)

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

#Region " Recherches "

        ''' <summary>
        ''' Years are compared on their two-digit notation, so only the last two digits must agree.
        ''' When several entries match, the first in collection order is returned; when none
        ''' matches, the result is Nothing.
        ''' </summary>
        Public Function GetStatistiqueAnnee(ByVal annee As Annee) As StatTypeNotif

            Dim results = From st As StatTypeNotif In Me.Items() _
                            Where st.AnneeSaisie.Notation2Chiffres = annee.Notation2Chiffres

            If results.Any Then

                ' The query is deferred, so Any and the index each evaluate it again over Items.
                Return results(0)

            Else

                Return Nothing

            End If

        End Function

#End Region

#Region " Shared NewInstance Methods "

        ''' <summary>
        ''' Créer une nouvelle instance de collection vide
        ''' </summary>
        ''' <returns>Une nouvelle collection vide</returns>
        Public Shared Shadows Function NewInstance() As StatTypeNotifCollection

            Return New StatTypeNotifCollection

        End Function

        ''' <summary>
        ''' Créée une nouvelle instance de collection remplie à partir d'un résultat de requête
        ''' </summary>
        ''' <param name="queryResult">résultat de requête à utiliser pour la nouvelle collection</param>
        ''' <returns>Une nouvelle collection initialisée (remplie) </returns>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of StatTypeNotif)) As StatTypeNotifCollection

            'déclare la nouvelle entité
            Dim result As StatTypeNotifCollection = NewInstance()
            result.InitializeCollection(queryResult)

            Return result

        End Function

#End Region

#Region " Shared Load Methods "

        ''' <summary>
        ''' The four Load overloads only validate their argument and pass a herd number and a
        ''' handler to InternalLoad; those without a handler pass Nothing.
        ''' </summary>
        Public Shared Shadows Function Load(ByVal chept As Cheptel) As StatTypeNotifCollection

            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            Return InternalLoad(chept.NumeroCheptel, Nothing)

        End Function

        Public Shared Shadows Function Load(ByVal chept As Cheptel, _
                                            ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                                            ) As StatTypeNotifCollection

            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            Return InternalLoad(chept.NumeroCheptel, handler)

        End Function

        Public Shared Shadows Function Load(ByVal numeroCheptel As IdentifiantCheptel) As StatTypeNotifCollection

            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            Return InternalLoad(numeroCheptel, Nothing)

        End Function

        Public Shared Shadows Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                            ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                                            ) As StatTypeNotifCollection

            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            Return InternalLoad(numeroCheptel, handler)

        End Function

        ''' <summary>
        ''' Remplissage de la collection de statistiques à partir de la source de données
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant (numéro) du cheptel concerné </param>
        Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, _
                                             ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                                             ) As StatTypeNotifCollection

            ' A fresh data worker is used per call. The handler is connected to the worker and the
            ' new collection before the query runs, and disconnected after the table has been
            ' handled.
            Dim dao As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim result As StatTypeNotifCollection = StatTypeNotifCollection.NewInstance()

            'connexion des gestionnaires d'événements
            ConnectDataProcessingEvents(result, dao, handler)

            'récupération des données
            Dim dt As DataTable = dao.GetDataTable( _
                                                    handler, _
                                                    CommandType.StoredProcedure, _
                                                    "stats.sp_getcol_V_TypeNotifMvt", _
                                                    New SqlParameter("@Cheptel", numeroCheptel.Numero) _
                                                    )

            ' A Nothing table makes the method return Nothing instead of an empty collection, so
            ' callers must check for it; otherwise Fill loads the whole table into the collection.
            If dt Is Nothing Then
                'Pas de données correspondantes
                result = Nothing
            Else
                'Remplissage à partir du DataTable
                result.Fill(True, dt)
            End If

            'déconnexion des gestionnaires d'événements
            DisconnectDataProcessingEvents(result, dao, handler)

            ' The collection returned holds one StatTypeNotif per row of the table, ready for
            ' GetStatistiqueAnnee.
            Return result

        End Function

#End Region

    End Class

#End Region

End Namespace
