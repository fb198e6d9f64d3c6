' Holds one activity record of a CL agent, read from the Belterex database. There are two ways to
' build an instance. Load calls ReadData, which runs a stored procedure by id, and hands the
' resulting row to the private row constructor. FillEntityFromDataRow maps the columns onto
' private fields, replacing nullable columns with empty or zero defaults. The same fields are
' written and read back in one fixed order by the fast-serialization overrides. The public
' properties are read-only: most return a field, while Secteur, UniteLaitiere and Cheptel run a
' lookup or load on every access.
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.SqlServer
Imports Lordaren.Belterex.Data
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Belterex

    ''' <summary>
    ''' Activité d'un agent CL
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class ActiviteCL
        Inherits DataEntity
        Implements ICopyable(Of ActiviteCL)

        ''' <summary>
        ''' Private, so outside code gets instances through Load or Copy. The row and its position
        ''' go straight to the DataEntity base constructor.
        ''' </summary>
        Private Sub New(dRow As DataRow,
                        rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Standard serialization constructor. The base class restores the state.
        ''' </summary>
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo,
                        context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#Region " FastSerialization "

        ''' <summary>
        ''' Adds nothing to the base; the fields of this class travel through the fast-serialization
        ''' methods below.
        ''' </summary>
        <System.Security.SecurityCritical>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' The write order here is the wire format. InternalDeserializeOwnedData must read the same
        ''' fields, in the same order, with matching reader calls. Adding, removing or reordering a
        ''' field on one side only shifts every later value and corrupts the object or throws.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)

            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_CalculTemps)
            writer.WriteOptimized(_Controleur)
            writer.WriteOptimized(_TypeActivite)
            writer.WriteOptimized(_Libelle)
            writer.WriteOptimized(_DateActivite)
            writer.WriteOptimized(_NbJour)
            ' Booleans and the byte month go through plain Write, so the reader uses ReadBoolean
            ' and ReadByte rather than an optimized variant.
            writer.Write(_OrdreMission)
            writer.WriteOptimized(_Preparation)
            writer.WriteOptimized(_Lieu)
            writer.WriteOptimized(_Note1)
            writer.WriteOptimized(_Note2)
            writer.WriteOptimized(_Validation)
            writer.WriteOptimized(_Km)
            writer.WriteOptimized(_HeureDebut)
            writer.WriteOptimized(_HeureFin)
            writer.WriteOptimized(_Vehicule)
            writer.WriteOptimized(_NumeroUL)
            writer.WriteOptimized(_Nombre)
            writer.WriteOptimized(_HeureRef)
            ' Reference-typed members such as the cheptel identifier, the year and the UL object
            ' go through WriteObject, which lets Nothing round-trip.
            writer.WriteObject(_NumeroCheptel)
            writer.WriteOptimized(_FraisForfait)
            writer.WriteOptimized(_FraisNombre)
            writer.WriteOptimized(_FraisReel)
            writer.WriteOptimized(_LP_Nb_Agent)
            writer.WriteOptimized(_LP_Effectif)
            writer.WriteOptimized(_LP_ResponsableMesure)
            writer.WriteOptimized(_LP_TraiteObservee)
            writer.WriteObject(_Annee)
            writer.Write(_Mois)
            writer.WriteOptimized(_AnneeMois)
            writer.WriteOptimized(_NbMinutes)
            writer.Write(_DonneeCorrigee)
            writer.WriteObject(_UL)

        End Sub

        ''' <summary>
        ''' Mirrors InternalSerializeOwnedData field for field. Each Read call must match the type
        ''' and position of the corresponding Write call.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _CalculTemps = .ReadOptimizedTimeSpan()
                _Controleur = .ReadOptimizedString()
                _TypeActivite = .ReadOptimizedString()
                _Libelle = .ReadOptimizedString()
                _DateActivite = .ReadOptimizedDateTime()
                _NbJour = .ReadOptimizedDecimal()
                _OrdreMission = .ReadBoolean()
                _Preparation = .ReadOptimizedString()
                _Lieu = .ReadOptimizedString()
                _Note1 = .ReadOptimizedString()
                _Note2 = .ReadOptimizedString()
                _Validation = .ReadOptimizedString()
                _Km = .ReadOptimizedInt16()
                _HeureDebut = .ReadOptimizedTimeSpan()
                _HeureFin = .ReadOptimizedTimeSpan()
                _Vehicule = .ReadOptimizedString()
                _NumeroUL = .ReadOptimizedString()
                _Nombre = .ReadOptimizedInt16()
                _HeureRef = .ReadOptimizedTimeSpan()
                ' DirectCast of Nothing yields Nothing, so an activity without a cheptel number
                ' deserializes with a Nothing identifier.
                _NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
                _FraisForfait = .ReadOptimizedDecimal()
                _FraisNombre = .ReadOptimizedDecimal()
                _FraisReel = .ReadOptimizedDecimal()
                _LP_Nb_Agent = .ReadOptimizedString()
                _LP_Effectif = .ReadOptimizedInt16()
                _LP_ResponsableMesure = .ReadOptimizedString()
                _LP_TraiteObservee = .ReadOptimizedString()
                _Annee = DirectCast(.ReadObject(), Annee)
                _Mois = .ReadByte()
                _AnneeMois = .ReadOptimizedString()
                _NbMinutes = .ReadOptimizedInt32()
                _DonneeCorrigee = .ReadBoolean()
                _UL = DirectCast(.ReadObject(), UniteLaitiere)
            End With
        End Sub

#End Region

#Region " Génération du code - Propriétés "

        ''' <summary>
        ''' Backing fields for the read-only properties, filled either from a DataRow or by
        ''' deserialization.
        ''' </summary>
        Private _CalculTemps As TimeSpan
        Private _Controleur As String
        Private _TypeActivite As String
        Private _Libelle As String
        Private _DateActivite As Date
        Private _NbJour As Decimal
        Private _OrdreMission As Boolean
        Private _Preparation As String
        Private _Lieu As String
        Private _Note1 As String
        Private _Note2 As String
        Private _Validation As String
        Private _Km As Int16
        Private _HeureDebut As TimeSpan
        Private _HeureFin As TimeSpan
        Private _Vehicule As String
        Private _NumeroUL As String
        Private _Nombre As Int16
        Private _HeureRef As TimeSpan
        ''' <summary>
        ''' Nothing when the Cheptel column is null; the Cheptel property relies on that to skip
        ''' loading.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel
        Private _FraisForfait As Decimal
        Private _FraisNombre As Decimal
        Private _FraisReel As Decimal
        Private _LP_Nb_Agent As String
        Private _LP_Effectif As Int16
        Private _LP_ResponsableMesure As String
        Private _LP_TraiteObservee As String
        Private _Annee As Annee
        Private _Mois As Byte
        Private _AnneeMois As String
        Private _NbMinutes As Integer
        Private _DonneeCorrigee As Boolean
        Private _UL As UniteLaitiere

        ''' <summary>
        ''' Joins the short date, the controller number and the activity type, for example
        ''' "&lt;short date&gt;-123:X" for controller "123" and type "X". ToShortDateString follows
        ''' the current culture, so the date part differs between machines with different regional
        ''' settings.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return "{0}-{1}:{2}".ToFormatInvariant(_DateActivite.ToShortDateString(), _Controleur, _TypeActivite)
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Activité d'un agent CL"
            End Get
        End Property

        ''' <summary>
        ''' Every nullable column is replaced by a default: String.Empty, 0, 0S or TimeSpan.Zero.
        ''' Controleur, Type, Date, OrdreDeMission, Annee, Mois, AnneeMois, IdActivite and
        ''' DonneeCorrigee have no null check. A DBNull in Date, OrdreDeMission, Annee, Mois,
        ''' IdActivite or DonneeCorrigee makes the CDate/CBool/CShort/CByte/CInt conversion throw. A
        ''' DBNull in the three string columns yields an empty string, because DBNull.ToString
        ''' returns String.Empty.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow,
                                                      rowPosition As Integer)

            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' Time columns arrive as date-time values and only the time of day is kept. For
            ' example, a stored 01/01/1900 08:30 becomes 08:30:00, and a null becomes 00:00:00.
            _CalculTemps = If(dRow.IsNull("CalculTemps"), TimeSpan.Zero, CDate(dRow("CalculTemps")).TimeOfDay)
            _Controleur = dRow("Controleur").ToString()
            _TypeActivite = dRow("Type").ToString()
            _Libelle = If(dRow.IsNull("Libelle"), String.Empty, dRow("Libelle").ToString())
            _DateActivite = CDate(dRow("Date"))
            _NbJour = If(dRow.IsNull("NbJour"), 0D, CDec(dRow("NbJour")))
            _OrdreMission = CBool(dRow("OrdreDeMission"))
            _Preparation = If(dRow.IsNull("Preparation"), String.Empty, dRow("Preparation").ToString())
            _Lieu = If(dRow.IsNull("Lieu"), String.Empty, dRow("Lieu").ToString())
            _Note1 = If(dRow.IsNull("Note1"), String.Empty, dRow("Note1").ToString())
            _Note2 = If(dRow.IsNull("Note2"), String.Empty, dRow("Note2").ToString())
            _Validation = If(dRow.IsNull("Validation"), String.Empty, dRow("Validation").ToString())
            ' CShort throws OverflowException for values outside -32768..32767. The same applies
            ' to Nb and LP_Effectif.
            _Km = If(dRow.IsNull("Km"), 0S, CShort(dRow("Km")))
            _HeureDebut = If(dRow.IsNull("HeureDebut"), TimeSpan.Zero, CDate(dRow("HeureDebut")).TimeOfDay)
            _HeureFin = If(dRow.IsNull("HeureFin"), TimeSpan.Zero, CDate(dRow("HeureFin")).TimeOfDay)
            _Vehicule = If(dRow.IsNull("Vehicule"), String.Empty, dRow("Vehicule").ToString())
            _NumeroUL = If(dRow.IsNull("UL"), String.Empty, dRow("UL").ToString())
            _Nombre = If(dRow.IsNull("Nb"), 0S, CShort(dRow("Nb")))
            _HeureRef = If(dRow.IsNull("HeureRef"), TimeSpan.Zero, CDate(dRow("HeureRef")).TimeOfDay)
            ' The cheptel number is always wrapped with the country code "FR"; a null column
            ' leaves the identifier as Nothing.
            _NumeroCheptel = If(dRow.IsNull("Cheptel"), Nothing, New IdentifiantCheptel("FR", dRow("Cheptel").ToString()))
            _FraisForfait = If(dRow.IsNull("FraisForfait"), 0D, CDec(dRow("FraisForfait")))
            _FraisNombre = If(dRow.IsNull("FraisNombre"), 0D, CDec(dRow("FraisNombre")))
            _FraisReel = If(dRow.IsNull("FraisReel"), 0D, CDec(dRow("FraisReel")))
            _LP_Nb_Agent = If(dRow.IsNull("LP_Nb_Agent"), String.Empty, dRow("LP_Nb_Agent").ToString())
            _LP_Effectif = If(dRow.IsNull("LP_Effectif"), 0S, CShort(dRow("LP_Effectif")))
            _LP_ResponsableMesure = If(dRow.IsNull("LP_ResponsableMesure"), String.Empty, dRow("LP_ResponsableMesure").ToString())
            _LP_TraiteObservee = If(dRow.IsNull("LP_TraiteObservee"), String.Empty, dRow("LP_TraiteObservee").ToString())
            _Annee = New Annee(CShort(dRow("Annee")))
            ' CByte accepts only 0..255; other values throw OverflowException.
            _Mois = CByte(dRow("Mois"))
            _AnneeMois = dRow("AnneeMois").ToString()
            _NbMinutes = If(dRow.IsNull("NbMinutes"), 0, CInt(dRow("NbMinutes")))

            ' The IdActivite column becomes the entity key, which the IdActivite property reads
            ' back and ReloadDataRow uses.
            SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdActivite")))

            _DonneeCorrigee = CBool(dRow("DonneeCorrigee"))

        End Sub

        ''' <summary>
        ''' En cas de besoin de rechargement de l'objet en mémoire
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                ' Re-queries the same stored procedure as Load, using the key stored in
                ' FillEntityFromDataRow.
                Return ActiviteCL.ReadData(IdActivite)
            End Get
        End Property

#End Region

#Region " Propriétés "

        Public ReadOnly Property IdActivite() As Int32
            Get
                ' The key is stored untyped, so it is cast back to Integer; it was set from
                ' CInt(dRow("IdActivite")).
                Return CInt(DatabasePrimaryKeyValue)
            End Get
        End Property

        Public ReadOnly Property CalculTemps() As TimeSpan
            Get
                Return _CalculTemps
            End Get
        End Property

        Public ReadOnly Property NumeroControleur() As String
            Get
                Return _Controleur
            End Get
        End Property

        ''' <summary>
        ''' Derives the sector number from the controller number by its length. A 3-character value
        ''' is returned as is; for a 5-character value the last three characters are kept, so
        ''' "12345" gives "345". Any other length, and an empty or Nothing value, gives
        ''' String.Empty.
        ''' </summary>
        Public ReadOnly Property NumeroSecteur() As String
            Get
                If String.IsNullOrEmpty(_Controleur) Then Return String.Empty
                Select Case _Controleur.Length
                    Case 3 : Return _Controleur
                    Case 5 : Return _Controleur.Substring(2, 3)
                    Case Else : Return String.Empty
                End Select
            End Get
        End Property

        ''' <summary>
        ''' No caching: each access calls Secteur.GetSecteur with NumeroSecteur, even when that
        ''' number is empty.
        ''' </summary>
        Public ReadOnly Property Secteur() As Secteur
            Get
                Return Secteur.GetSecteur(NumeroSecteur)
            End Get
        End Property

        Public ReadOnly Property NomControleur() As String
            Get
                ' The lookup result is held in a local so that one access to the name runs the
                ' sector lookup once, and a Nothing result gives String.Empty rather than an
                ' exception.
                Dim sect = Secteur
                Return If(sect Is Nothing, String.Empty, sect.NomControleur)
            End Get
        End Property

        Public ReadOnly Property NomControleurComplet() As String
            Get
                Dim sect = Secteur
                Return If(sect Is Nothing, String.Empty, sect.NomControleurComplet)
            End Get
        End Property

        Public ReadOnly Property TypeActivite() As String
            Get
                Return _TypeActivite
            End Get
        End Property

        Public ReadOnly Property Libelle() As String
            Get
                Return _Libelle
            End Get
        End Property

        Public ReadOnly Property DateActivite() As Date
            Get
                Return _DateActivite
            End Get
        End Property

        Public ReadOnly Property NombreJours() As Decimal
            Get
                Return _NbJour
            End Get
        End Property

        Public ReadOnly Property OrdreMission() As Boolean
            Get
                Return _OrdreMission
            End Get
        End Property

        Public ReadOnly Property Preparation() As String
            Get
                Return _Preparation
            End Get
        End Property

        Public ReadOnly Property Lieu() As String
            Get
                Return _Lieu
            End Get
        End Property

        Public ReadOnly Property Note1() As String
            Get
                Return _Note1
            End Get
        End Property

        Public ReadOnly Property Note2() As String
            Get
                Return _Note2
            End Get
        End Property

        Public ReadOnly Property Validation() As String
            Get
                Return _Validation
            End Get
        End Property

        Public ReadOnly Property KM() As Short
            Get
                Return _Km
            End Get
        End Property

        Public ReadOnly Property HeureDebut() As TimeSpan
            Get
                Return _HeureDebut
            End Get
        End Property

        Public ReadOnly Property HeureFin() As TimeSpan
            Get
                Return _HeureFin
            End Get
        End Property

        Public ReadOnly Property Vehicule() As String
            Get
                Return _Vehicule
            End Get
        End Property

        Public ReadOnly Property NumeroUL() As String
            Get
                Return _NumeroUL
            End Get
        End Property

        ''' <summary>
        ''' Loads the milk unit on every access and does not use the _UL field.
        ''' </summary>
        Public ReadOnly Property UniteLaitiere() As UniteLaitiere
            Get
                If (String.IsNullOrEmpty(_NumeroUL)) Then Return Nothing
                ' Only the first 8 characters of the UL column are used, prefixed with "FR":
                ' "123456789" becomes "12345678". A non-empty value shorter than 8 characters
                ' makes Substring throw ArgumentOutOfRangeException.
                Return UniteLaitiere.Load(New IdentifiantCheptel("FR", _NumeroUL.Substring(0, 8)))
            End Get
        End Property

        Public ReadOnly Property Nombre() As Short
            Get
                Return _Nombre
            End Get
        End Property

        Public ReadOnly Property HeureRef() As TimeSpan
            Get
                Return _HeureRef
            End Get
        End Property

        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return _NumeroCheptel
            End Get
        End Property

        Public ReadOnly Property Cheptel() As Cheptel
            Get
                ' Loads the cheptel on every access. When the column was null, Nothing is returned
                ' without calling Cheptel.Load.
                Return If(_NumeroCheptel Is Nothing, Nothing,
                          Cheptel.Load(_NumeroCheptel))
            End Get
        End Property

        Public ReadOnly Property FraisForfait() As Decimal
            Get
                Return _FraisForfait
            End Get
        End Property

        Public ReadOnly Property FraisNombre() As Decimal
            Get
                Return _FraisNombre
            End Get
        End Property

        Public ReadOnly Property FraisReel() As Decimal
            Get
                Return _FraisReel
            End Get
        End Property

        Public ReadOnly Property LPNombreAgent() As String
            Get
                Return _LP_Nb_Agent
            End Get
        End Property

        Public ReadOnly Property LPEffectif() As Short
            Get
                Return _LP_Effectif
            End Get
        End Property

        Public ReadOnly Property LPResponsableMesure() As String
            Get
                Return _LP_ResponsableMesure
            End Get
        End Property

        Public ReadOnly Property LPTraiteObservee() As String
            Get
                Return _LP_TraiteObservee
            End Get
        End Property

        Public ReadOnly Property Annee() As Annee
            Get
                Return _Annee
            End Get
        End Property

        ''' <summary>
        ''' Exposes the Byte field as Short; the widening conversion is implicit, so the value stays
        ''' in 0..255.
        ''' </summary>
        Public ReadOnly Property Mois() As Short
            Get
                Return _Mois
            End Get
        End Property

        Public ReadOnly Property AnneeMois() As String
            Get
                Return _AnneeMois
            End Get
        End Property

        Public ReadOnly Property NombreMinutes() As Int32
            Get
                Return _NbMinutes
            End Get
        End Property

        Public ReadOnly Property DonneeCorrigee() As Boolean
            Get
                Return _DonneeCorrigee
            End Get
        End Property

#End Region

#Region " Méthodes partagées de lecture "

        Private Shared Function ReadData(ByVal id As Int32) As DataRow
            Return BelterexDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure,
                                                             "ref.sp_get_CL_ACTIVITE",
                                                             New SqlClient.SqlParameter("@IdActivite", id))
        End Function

        Public Shared Function Load(id As Int32) As ActiviteCL
            ' Builds the entity from the row with position 1. What happens when no activity
            ' matches depends on GetDataRow and the base constructor.
            Return New ActiviteCL(ReadData(id), 1)
        End Function

#End Region

        Public Function Copy() As ActiviteCL Implements ICopyable(Of ActiviteCL).Copy
            ' The base CopyCore does the copying; this only narrows the result to ActiviteCL for
            ' ICopyable.
            Return DirectCast(MyBase.CopyCore(), ActiviteCL)
        End Function

    End Class

End Namespace
