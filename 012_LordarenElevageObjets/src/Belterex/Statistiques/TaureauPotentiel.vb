' Models one animal record labelled "Taureau potentiel", keyed by an animal number and a presence
' herd number. Load reads a single record through stats.sp_get_TAUREAUX_POTENTIELS.
' TaureauPotentielCollection reads a whole herd through stats.sp_getcol_TAUREAUX_POTENTIELS.
' Fields are set from a data row, copied through the base class, and written or read by the fast
' serializer in a fixed order. The same two-part key drives reloading and the identity string.
' Categorie turns the genetic reference and the descendant counts into a three-way classification.
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient
Imports Lordaren.Elevage.Objets.Belterex.Statistiques


Namespace Belterex.Statistiques

    ''' <summary>
    ''' Read-only entity: every field is private and is set only in FillEntityFromDataRow or
    ''' InternalDeserializeOwnedData, so no public property has a setter.
    ''' </summary>
    <Serializable()> _
Public NotInheritable Class TaureauPotentiel
        Inherits GallaTor.Objets.Core.DataEntity
        Implements ICopyable(Of TaureauPotentiel)


#Region " Private data members "

        ''' <summary>
        ''' _NumBovin and _NumeroCheptelPresence together form the key that ReadData receives on
        ''' reload. Each is built from a country-code column and a number column.
        ''' </summary>
        Private _NumBovin As IdentifiantBovin

        Private _NumeroCheptelPresence As IdentifiantCheptel

        Private _Nom As String

        Private _DtNaissance As Date

        Private _TypeRacialPere As String

        Private _TypeRacialMere As String

        Private _TypeRacialSujet As String

        Private _TypeGenealogie As String

        Private _IndicateurGenCertifiee As String

        ''' <summary>
        ''' _NbDescendantsCpb and _NbDescendantsIpg are summed by HasDescendants, which in turn
        ''' drives Categorie.
        ''' </summary>
        Private _NbDescendantsCpb As Integer

        Private _NbDescendantsIpg As Integer

        ''' <summary>
        ''' _DernRefGenetique is String.Empty when its column is null, and HasReferenceGenetique
        ''' treats that as "no reference". A null date column leaves _DtDernRefGenetique at
        ''' Date.MinValue.
        ''' </summary>
        Private _DernRefGenetique As String

        Private _DtDernRefGenetique As Date

#End Region 'Private data members

#Region " Constructors "

        ''' <summary>
        ''' Private constructor; Load in this class uses it for a fetched row, always passing 1 as
        ''' the row position.
        ''' </summary>
        Private Sub New(ByVal dRow As System.Data.DataRow, _
                        ByVal rowPosition As Integer)
            MyBase.new(dRow, rowPosition)

        End Sub 'New

#End Region 'Constructors

#Region " NonClonable entities "

        ''' <summary>
        ''' The serialization constructor and GetObjectData only defer to the base class; this class
        ''' handles its own fields in the FastSerializer overrides below.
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
        ''' Writes the base data first, then each field in a fixed sequence that
        ''' InternalDeserializeOwnedData must repeat exactly. Adding, removing or reordering a field
        ''' on one side only shifts every later value read from the stream.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, _
                                                           ByVal context As Object)

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            MyBase.InternalSerializeOwnedData(writer, context)

            With writer
                ' The two identifier objects go through WriteObject rather than WriteOptimized, so
                ' they are read back with ReadObject and a cast.
                .WriteObject(_NumBovin)
                .WriteObject(_NumeroCheptelPresence)
                .WriteOptimized(_Nom)
                .WriteOptimized(_DtNaissance)
                .WriteOptimized(_TypeRacialPere)
                .WriteOptimized(_TypeRacialMere)
                .WriteOptimized(_TypeRacialSujet)
                .WriteOptimized(_TypeGenealogie)
                .WriteOptimized(_IndicateurGenCertifiee)
                ' The counts are written with WriteOptimized and must be read back with
                ' ReadOptimizedInt32 at the same position.
                .WriteOptimized(_NbDescendantsCpb)
                .WriteOptimized(_NbDescendantsIpg)
                .WriteOptimized(_DernRefGenetique)
                .WriteOptimized(_DtDernRefGenetique)

            End With
        End Sub 'InternalSerializeOwnedData

        ''' <summary>
        ''' Mirror of InternalSerializeOwnedData: base data first, then the fields in the same
        ''' sequence with the matching read method for each type.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, _
                                                             ByVal context As Object)

            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' If the write and read orders ever drift apart, the CType casts here fail on
                ' whatever object sits at this position in the stream.
                _NumBovin = CType(.ReadObject(), IdentifiantBovin)
                _NumeroCheptelPresence = CType(.ReadObject(), IdentifiantCheptel)
                _Nom = .ReadOptimizedString()
                _DtNaissance = .ReadOptimizedDateTime()
                _TypeRacialPere = .ReadOptimizedString()
                _TypeRacialMere = .ReadOptimizedString()
                _TypeRacialSujet = .ReadOptimizedString()
                _TypeGenealogie = .ReadOptimizedString()
                _IndicateurGenCertifiee = .ReadOptimizedString()
                _NbDescendantsCpb = .ReadOptimizedInt32()
                _NbDescendantsIpg = .ReadOptimizedInt32()
                _DernRefGenetique = .ReadOptimizedString()
                _DtDernRefGenetique = .ReadOptimizedDateTime()


            End With

        End Sub 'InternalDeserializeOwnedData

#End Region 'FastSerializable support

#Region " Cloning support "

        ''' <summary>
        ''' Shadows the base Copy to expose the concrete type; CopyCore in the base does the copying
        ''' and DirectCast only narrows its result.
        ''' </summary>
        Public Shadows Function Copy() As TaureauPotentiel Implements ICopyable(Of TaureauPotentiel).Copy

            Return DirectCast(MyBase.CopyCore(), TaureauPotentiel)

        End Function 'Copy

#End Region 'Cloning support

#Region " Business methods "

        ''' <summary>
        ''' Joins the two key parts with " - ", so animal "A" in herd "H" gives "A - H". With no
        ''' animal number set, it returns an empty string.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                If _NumBovin IsNot Nothing Then
                    Return _NumBovin.ToString() & " - " & _NumeroCheptelPresence.ToString()
                End If
                Return String.Empty
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Taureau potentiel"
            End Get
        End Property

        ''' <summary>
        ''' Maps one stored-procedure row to the fields. Nullable text columns become String.Empty
        ''' and a null DernDateRefGen becomes Date.MinValue, so callers test for those values rather
        ''' than for Nothing.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, _
                                                      ByVal rowPosition As Integer)

            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If


            ' Champs principaux

            _NumBovin = New IdentifiantBovin(dRow.Item("CpBovin").ToString(), dRow.Item("NumBovin").ToString())
            ' Both identifiers are built from a country-code column plus a number column, each
            ' converted with ToString.
            _NumeroCheptelPresence = New IdentifiantCheptel(dRow.Item("CpCheptelPresence").ToString(), dRow.Item("NumCheptelPresence").ToString())
            _Nom = If(Not dRow.IsNull("Nom"), dRow.Item("Nom").ToString(), String.Empty)
            _DtNaissance = dRow.Item("DtNaissance")
            _TypeRacialPere = If(Not dRow.IsNull("TyRaPere"), dRow.Item("TyRaPere").ToString(), String.Empty)
            _TypeRacialMere = If(Not dRow.IsNull("TyRaMere"), dRow.Item("TyRaMere").ToString(), String.Empty)
            ' This column has no IsNull test, yet a null still ends as an empty string because
            ' DBNull.ToString returns String.Empty.
            _TypeRacialSujet = dRow.Item("TyRaSujet").ToString
            _TypeGenealogie = If(Not dRow.IsNull("TypeGenealogie"), dRow.Item("TypeGenealogie").ToString(), String.Empty)
            _IndicateurGenCertifiee = If(Not dRow.IsNull("IndicateurGenCertifie"), dRow.Item("IndicateurGenCertifie").ToString(), String.Empty)
            ' CType requires the two count columns to hold values convertible to Integer.
            _NbDescendantsCpb = CType(dRow.Item("NbDescendantsCPB"), Integer)
            _NbDescendantsIpg = CType(dRow.Item("NbDescendantsIPG"), Integer)
            _DernRefGenetique = If(Not dRow.IsNull("DernRefGen"), dRow.Item("DernRefGen").ToString(), String.Empty)
            _DtDernRefGenetique = If(Not dRow.IsNull("DernDateRefGen"), CType(dRow.Item("DernDateRefGen"), Date), Date.MinValue)

        End Sub 'FillEntityFromDataRow

        ''' <summary>
        ''' Reloading re-reads the row for the current animal and herd through ReadData, the same
        ''' path Load uses.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                Return ReadData(_NumBovin, _NumeroCheptelPresence)
            End Get
        End Property

#Region " Public properties "

        Public ReadOnly Property NumeroBovin() As IdentifiantBovin

            Get
                Return _NumBovin
            End Get
        End Property

        Public ReadOnly Property NumBovinFormatted() As String

            Get
                If _NumBovin IsNot Nothing Then
                    Return _NumBovin.IdentifiantBovinFormatted
                End If
                Return String.Empty
            End Get
        End Property


        Public ReadOnly Property NumeroCheptelPresence() As IdentifiantCheptel

            Get
                Return _NumeroCheptelPresence
            End Get
        End Property

        ''' <summary>
        ''' Calls Cheptel.Load with the stored herd number on every read; this object keeps no copy
        ''' of the result.
        ''' </summary>
        Public ReadOnly Property CheptelPresence() As Cheptel

            Get
                Return Cheptel.Load(_NumeroCheptelPresence)
            End Get
        End Property

        Public ReadOnly Property Nom() As String

            Get
                Return _Nom
            End Get
        End Property

        Public ReadOnly Property DateNaissance() As Date

            Get
                Return _DtNaissance
            End Get
        End Property

        Public ReadOnly Property TypeRacialPere() As String

            Get
                Return _TypeRacialPere
            End Get
        End Property

        Public ReadOnly Property TypeRacialMere() As String

            Get
                Return _TypeRacialMere
            End Get
        End Property

        Public ReadOnly Property TypeRacialSujet() As String

            Get
                Return _TypeRacialSujet
            End Get
        End Property

        Public ReadOnly Property TypeGenealogie() As String

            Get
                Return _TypeGenealogie
            End Get
        End Property

        Public ReadOnly Property IndicateurGenealogieCertifiee() As String

            Get
                Return _IndicateurGenCertifiee
            End Get
        End Property

        Public ReadOnly Property NombreDescendantsCpb() As Integer

            Get
                Return _NbDescendantsCpb
            End Get
        End Property

        Public ReadOnly Property NombreDescendantsIpg() As Integer

            Get
                Return _NbDescendantsIpg
            End Get
        End Property


        Public ReadOnly Property DateDerniereReferenceGenetique() As Date

            Get
                Return _DtDernRefGenetique
            End Get
        End Property


        Public ReadOnly Property DerniereReferenceGenetique() As String

            Get
                Return _DernRefGenetique
            End Get
        End Property

        ''' <summary>
        ''' True only when a non-empty last genetic reference was read; a null column gave
        ''' String.Empty, so it yields False.
        ''' </summary>
        Public ReadOnly Property HasReferenceGenetique() As Boolean
            Get
                Return Not String.IsNullOrEmpty(_DernRefGenetique)
            End Get
        End Property

        ''' <summary>
        ''' Sums both counts: 0 and 3 give 3, so True; 0 and 0 give False.
        ''' </summary>
        Public ReadOnly Property HasDescendants() As Boolean
            Get
                Return _NbDescendantsCpb + _NbDescendantsIpg > 0
            End Get
        End Property

        ''' <summary>
        ''' The order of tests sets priority. A genetic reference wins over descendants, so an
        ''' animal with both is AdnConnu. Example: no reference with counts 2 and 0 gives Taureau.
        ''' Male is returned only when neither test holds.
        ''' </summary>
        Public ReadOnly Property Categorie() As TypeTaureauPotentiel
            Get
                If HasReferenceGenetique Then Return TypeTaureauPotentiel.AdnConnu
                If HasDescendants Then Return TypeTaureauPotentiel.Taureau
                Return TypeTaureauPotentiel.Male
            End Get
        End Property

#End Region 'Public properties

#End Region 'Business methods

#Region " Data access "

        ''' <summary>
        ''' Fetches the row for one animal and herd pair, splitting each identifier into a
        ''' country-code parameter and a number parameter. It creates a new worker for each call.
        ''' </summary>
        Private Shared Function ReadData(ByVal bovin As IdentifiantBovin, _
                                         ByVal numeroCheptel As IdentifiantCheptel) As System.Data.DataRow

            If bovin Is Nothing Then
                Throw New ArgumentNullException("bovin")
            End If
            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            Dim d As SqlServerWorker = BelterexDataWorker.NewInstance()

            Return d.GetDataRow(System.Data.CommandType.StoredProcedure, _
                                           "stats.sp_get_TAUREAUX_POTENTIELS", _
                                           New Microsoft.Data.SqlClient.SqlParameter("@CpBovin", bovin.CodePays), _
                                           New Microsoft.Data.SqlClient.SqlParameter("@NumBovin", bovin.NumeroNational), _
                                           New Microsoft.Data.SqlClient.SqlParameter("@CpCheptelDet", numeroCheptel.CodePays), _
                                           New Microsoft.Data.SqlClient.SqlParameter("@NumCheptelDet", numeroCheptel.Numero) _
                                          )

        End Function 'ReadData


#Region " Load methods "


        ''' <summary>
        ''' Overload for full Bovin and Cheptel objects; it rejects Nothing, extracts their
        ''' identifiers and delegates to the identifier overload.
        ''' </summary>
        Public Shared Function Load(ByVal bov As Bovin, ByVal cheptPresence As Cheptel) As TaureauPotentiel

            If bov Is Nothing Then
                Throw New ArgumentNullException("bov")
            End If
            If cheptPresence Is Nothing Then
                Throw New ArgumentNullException("cheptPresence")
            End If

            Return Load(bov.Numero, cheptPresence.NumeroCheptel)

        End Function 'Load


        Public Shared Function Load(ByVal bovin As IdentifiantBovin, ByVal numeroCheptel As IdentifiantCheptel) As TaureauPotentiel

            If bovin Is Nothing Then
                Throw New ArgumentNullException("bovin")
            End If
            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            ' Returns Nothing rather than throwing when the procedure returns no row, so callers
            ' must test the result.
            Dim record As System.Data.DataRow = ReadData(bovin, numeroCheptel)

            If record IsNot Nothing Then
                Return New TaureauPotentiel(record, 1)
            Else
                Return Nothing
            End If

        End Function 'Load

#End Region 'Load methods

#End Region 'Data access

    End Class 'TaureauPotentiel

    ''' <summary>
    ''' Typed collection of TaureauPotentiel for one herd; all four Load overloads funnel into
    ''' InternalLoad.
    ''' </summary>
    <Serializable()> _
Public NotInheritable Class TaureauPotentielCollection
        Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of TaureauPotentiel)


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

        Public Shared Function NewInstance() As TaureauPotentielCollection

            Return New TaureauPotentielCollection()

        End Function 'NewInstance


        ''' <summary>
        ''' Builds a collection from an existing sequence through InitializeCollection, with no
        ''' database call.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As System.Collections.Generic.IEnumerable(Of TaureauPotentiel)) _
                                    As TaureauPotentielCollection

            Dim col As TaureauPotentielCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col

        End Function 'NewInstance

#End Region 'Creation methods

#Region " Data access "

#Region " Load methods "

        ''' <summary>
        ''' The Load overloads differ only in taking a Cheptel or its identifier and in an optional
        ''' progress handler. Those without a handler pass Nothing.
        ''' </summary>
        Public Overloads Shared Function Load(ByVal chept As Cheptel) As TaureauPotentielCollection

            If chept Is Nothing Then
                Throw New ArgumentNullException("chept")
            End If

            Return InternalLoad(chept.NumeroCheptel, Nothing)

        End Function 'Load


        Public Overloads Shared Function Load(ByVal chept As Cheptel, _
                                                  ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TaureauPotentielCollection

            If chept Is Nothing Then
                Throw New ArgumentNullException("chept")
            End If

            Return InternalLoad(chept.NumeroCheptel, handler)

        End Function 'Load

        Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As TaureauPotentielCollection

            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            Return InternalLoad(numeroCheptel, Nothing)

        End Function 'Load

        Public Overloads Shared Function Load( _
                                ByVal numeroCheptel As IdentifiantCheptel, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                                ) As TaureauPotentielCollection

            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            Return InternalLoad(numeroCheptel, handler)

        End Function 'Load


        ''' <summary>
        ''' Event wiring brackets the query. It is connected before GetDataTable and disconnected
        ''' after the fill, on both branches of the null test.
        ''' </summary>
        Private Shared Function InternalLoad(
                                ByVal numeroCheptel As IdentifiantCheptel, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                               ) As TaureauPotentielCollection

            ' Création dans la méthode du data worker utilisé
            ' pour respecter l'isolation des transactions
            ' entre appels concurrents
            Dim d As BelterexDataWorker = BelterexDataWorker.NewInstance()

            ' Création de la collection
            Dim col As TaureauPotentielCollection = NewInstance()

            ' Connexion des événements de la collection
            ' à ceux du data worker
            BaseDataEntityCollection(Of TaureauPotentiel).ConnectDataProcessingEvents(col, d, handler)

            ' Récupération des données dans un DataTable
            Dim dt As System.Data.DataTable = _
                d.GetDataTable(handler, System.Data.CommandType.StoredProcedure, _
                               "stats.sp_getcol_TAUREAUX_POTENTIELS", _
                               New Microsoft.Data.SqlClient.SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                               New Microsoft.Data.SqlClient.SqlParameter("@NumCheptel", numeroCheptel.Numero) _
                              )

            ' When no table comes back the method returns Nothing, not an empty collection. Any
            ' table returned, even one with no rows, goes to Fill.
            If dt Is Nothing Then
                col = Nothing
            Else
                ' Remplissage de la collection
                ' à partir du DataTable
                col.Fill(True, dt)
            End If

            ' Déconnexion des événements pour libérer les ressources
            BaseDataEntityCollection(Of TaureauPotentiel).DisconnectDataProcessingEvents(col, d, handler)

            ' Retour de la collection
            Return col

        End Function 'InternalLoad

#End Region 'Load methods

#End Region 'Data access

#End Region 'Shared methods

    End Class 'TaureauPotentielCollection

End Namespace
