' Represents one bovine's movement record within a herd, built from a database row.
' FillEntityFromDataRow passes the animal, herd, entry and exit data to base-class setters and
' keeps the remaining columns in private fields, replacing nulls with 0, an empty string or the
' default Date. The same fields are written and read back in one fixed order by the
' fast-serializer overrides, always after the base class's own data. Race, Bovin and Cheptel are
' looked up again on every property read rather than stored. A shared date is cached for all
' instances, and reloading the entity is refused.
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data

Namespace Belterex

    ''' <summary>
    ''' Classe représentant un mouvement d'entrée d'un bovin dans un cheptel.
    ''' </summary>
    <Serializable>
    Public NotInheritable Class Mvt
        Inherits BaseMouvement
        Implements ICopyable(Of Mvt)

#Region "Attributes"

        ' --- Data-specific variables (loaded from database)
        Private _Race As String
        ''' <summary>
        ''' Held as the enum but serialized as an Int32 and cast back, so the enum's numeric values
        ''' must stay stable for stored data to read back correctly.
        ''' </summary>
        Private _Sexe As Sexe
        Private _DtNaissance As Date
        ''' <summary>
        ''' When the source column is null this becomes the enum value whose number is 0, so a
        ''' missing supplier and a real 0 cannot be told apart.
        ''' </summary>
        Private _FournisseurIntro As FournisseurMvt
        Private _FournisseurSortie As FournisseurMvt
        ''' <summary>
        ''' The date fields hold the default Date (Nothing) when their column is null, and callers
        ''' test for that value to mean "no date".
        ''' </summary>
        Private _DtMvtIntro As Date
        Private _DtMvtSortie As Date
        Private _NumTrav As String
        Private _DtNotifEntree As Date
        Private _DtNotifSortie As Date
        ''' <summary>
        ''' Zero when the column is null, so a recorded delay of 0 and a missing delay look the
        ''' same.
        ''' </summary>
        Private _DelaiEntree As Integer
        Private _DelaiSortie As Integer
        ''' <summary>
        ''' The week and month fields are kept as text exactly as read, with an empty string
        ''' standing for a null column.
        ''' </summary>
        Private _SemaineSaisieIntro As String
        Private _SemaineSaisieSortie As String
        Private _MoisSaisieIntro As String
        Private _MoisSaisieSortie As String
        Private _MoisReelIntro As String
        Private _MoisReelSortie As String
        Private _DtPremierVelage As Date

        ' --- Static variables
        Private Shared _DtFicMvt As Date

#End Region

#Region "Constructors / destructor"

        ''' <summary>
        ''' Constructeur privé utilisé pour le chargement à partir de la base de données.
        ''' </summary>
        ''' <param name="dRow">La ligne de données à charger.</param>
        ''' <param name="rowPosition">La position de la ligne.</param>
        Private Sub New(dRow As DataRow, rowPosition As Integer)
            ' The row and its position go straight to the base constructor. This class adds no
            ' setup of its own there; its fields are filled by FillEntityFromDataRow.
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Constructeur utilisé pour la sérialisation.
        ''' </summary>
        ''' <param name="info">Informations de sérialisation.</param>
        ''' <param name="context">Contexte de sérialisation.</param>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' GetObjectData adds nothing beyond the base, so this constructor restores only what
            ' the base class wrote into the SerializationInfo.
            MyBase.New(info, context)
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Remplit les informations de sérialisation de ce mouvement.
        ''' </summary>
        ''' <param name="info">Informations de sérialisation</param>
        ''' <param name="context">Contexte de sérialisation</param>
        <SecurityCritical>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' On appelle la méthode de sérialisation du parent
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Sérialize ce mouvement.
        ''' </summary>
        ''' <param name="writer">Writer de sérialisation à utiliser.</param>
        ''' <param name="context">Objet de contexte à utiliser.</param>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            ' The null check comes before the base call, so a missing writer fails before anything
            ' is written.
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            ' Base data goes first. InternalDeserializeOwnedData reads the base data first too,
            ' and the two orders must match exactly.
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_Race)
            ' Enums are written as Int32 and cast back when read. Reordering these writes or
            ' changing a field's type makes previously serialized data read into the wrong fields.
            writer.WriteOptimized(CInt(_Sexe))
            writer.WriteOptimized(_DtNaissance)
            writer.WriteOptimized(CInt(_FournisseurIntro))
            writer.WriteOptimized(CInt(_FournisseurSortie))
            writer.WriteOptimized(_DtMvtIntro)
            writer.WriteOptimized(_DtMvtSortie)
            writer.WriteOptimized(_NumTrav)
            writer.WriteOptimized(_DtNotifEntree)
            writer.WriteOptimized(_DtNotifSortie)
            writer.WriteOptimized(_DelaiEntree)
            writer.WriteOptimized(_DelaiSortie)
            writer.WriteOptimized(_SemaineSaisieIntro)
            writer.WriteOptimized(_SemaineSaisieSortie)
            writer.WriteOptimized(_MoisSaisieIntro)
            writer.WriteOptimized(_MoisSaisieSortie)
            writer.WriteOptimized(_MoisReelIntro)
            writer.WriteOptimized(_MoisReelSortie)
            writer.WriteOptimized(_DtPremierVelage)
        End Sub

        ''' <summary>
        ''' Désérialise ce mouvement.
        ''' </summary>
        ''' <param name="reader">Reader de désérialisation à utiliser.</param>
        ''' <param name="context">Objet de contexte à utiliser.</param>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            ' Checked before the base call, mirroring the writer check in
            ' InternalSerializeOwnedData.
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            ' The base data must be consumed first so the stream sits at the first field this
            ' class wrote.
            MyBase.InternalDeserializeOwnedData(reader, context)
            ' Each read below matches the write at the same position in
            ' InternalSerializeOwnedData, in type and in order. The string, Int32 and DateTime
            ' readers must be used for the string, integer/enum and Date fields in turn.
            With reader
                _Race = .ReadOptimizedString()
                _Sexe = CType(.ReadOptimizedInt32(), Sexe)
                _DtNaissance = .ReadOptimizedDateTime()
                _FournisseurIntro = CType(.ReadOptimizedInt32(), FournisseurMvt)
                _FournisseurSortie = CType(.ReadOptimizedInt32(), FournisseurMvt)
                _DtMvtIntro = .ReadOptimizedDateTime()
                _DtMvtSortie = .ReadOptimizedDateTime()
                _NumTrav = .ReadOptimizedString()
                _DtNotifEntree = .ReadOptimizedDateTime()
                _DtNotifSortie = .ReadOptimizedDateTime()
                _DelaiEntree = .ReadOptimizedInt32()
                _DelaiSortie = .ReadOptimizedInt32()
                _SemaineSaisieIntro = .ReadOptimizedString()
                _SemaineSaisieSortie = .ReadOptimizedString()
                _MoisSaisieIntro = .ReadOptimizedString()
                _MoisSaisieSortie = .ReadOptimizedString()
                _MoisReelIntro = .ReadOptimizedString()
                _MoisReelSortie = .ReadOptimizedString()
                _DtPremierVelage = .ReadOptimizedDateTime()
            End With
        End Sub

        ''' <summary>
        ''' Crée une copie de cet objet.
        ''' </summary>
        ''' <returns>Copie de l'objet.</returns>
        ''' <remarks>Soulève l'exception CopyNotSupportedException pour les objets qui ne supportent pas la copie.</remarks>
        Public Shadows Function Copy() As Mvt Implements ICopyable(Of Mvt).Copy
            ' CopyCore comes from the base and returns the base type, so the result is cast to
            ' Mvt. Shadows hides the base Copy so that callers holding an Mvt get the typed copy.
            Return CType(CopyCore(), Mvt)
        End Function

#End Region

#Region "Properties"

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                ' A fixed label for this kind of business entity, the same for every instance.
                Return "Mouvement d'un bovin"
            End Get
        End Property

        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                ' Reload is not supported for this entity. The Return after the call only gives
                ' the getter a return path.
                ThrowNoReloadSupportException()
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Maps one movement row onto the base state and this class's fields. Columns read without
        ''' an IsNull check must be present and non-null.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            'Initialisation des valeurs stockées dans la classe de base
            SetNumAnimal(dRow("CpBovin").ToString(), dRow("Bovin").ToString())
            ' Each identifier is passed as a pair of a code column and a number column.
            SetCheptel(dRow("CpCheptel").ToString(), dRow("Cheptel").ToString())
            ' TDentree, Sexe and TDNais are converted without a null check, so a DBNull in any of
            ' them makes CDate or CInt throw an InvalidCastException. A DBNull in Race gives an
            ' empty string through ToString.
            SetDateEntree(CDate(dRow("TDentree")))
            SetCauseEntree(dRow("CauseE").ToString())
            ' An open movement with no exit date stores the default Date as its exit date.
            If Not (dRow.IsNull("TDSortie")) Then
                SetDateSortie(CDate(dRow("TDSortie")))
            Else
                SetDateSortie(Nothing)
            End If
            If Not (dRow.IsNull("CauseS")) Then
                SetCauseSortie(dRow("CauseS").ToString())
            Else
                SetCauseSortie(String.Empty)
            End If
            If Not (dRow.IsNull("CoordVend")) Then
                SetNomVendeur(dRow("CoordVend").ToString())
            Else
                SetNomVendeur(String.Empty)
            End If
            ' The seller herd is set only when both columns are non-null. For example, CpVend
            ' present with NumVend null gives two empty strings, not a half-filled identifier.
            If Not (dRow.IsNull("CpVend")) And Not (dRow.IsNull("NumVend")) Then
                SetCheptVendeur(dRow("CpVend").ToString(), dRow("NumVend").ToString())
            Else
                SetCheptVendeur(String.Empty, String.Empty)
            End If
            If Not (dRow.IsNull("CoordAch")) Then
                SetNomAcheteur(dRow("CoordAch").ToString())
            Else
                SetNomAcheteur(String.Empty)
            End If
            ' Same rule as the seller: both buyer columns must be present, or else both parts are
            ' left empty.
            If Not (dRow.IsNull("CpAch")) And Not (dRow.IsNull("NumAch")) Then
                SetCheptAcheteur(dRow("CpAch").ToString(), dRow("NumAch").ToString())
            Else
                SetCheptAcheteur(String.Empty, String.Empty)
            End If

            ' --- Initialisation des autres champs ---
            _Race = dRow("Race").ToString()
            ' The integer is cast straight to Sexe with no range check, so an unexpected number is
            ' kept as an undefined enum value.
            _Sexe = CType(CInt(dRow("Sexe")), Sexe)
            _DtNaissance = CDate(dRow("TDNais"))
            ' A null supplier column becomes 0 before the cast. The If takes Integer on both
            ' branches, so the cast always applies to an integer.
            _FournisseurIntro = CType(If(dRow.IsNull("FouMvtInt"), 0, CInt(dRow("FouMvtInt"))), FournisseurMvt)
            _FournisseurSortie = CType(If(dRow.IsNull("FouMvtSor"), 0, CInt(dRow("FouMvtSor"))), FournisseurMvt)
            ' The If result is typed Date, so the Nothing branch yields the default Date, not a
            ' null reference.
            _DtMvtIntro = If(dRow.IsNull("TDatMvtInt"), Nothing, CDate(dRow("TDatMvtInt")))
            _DtMvtSortie = If(dRow.IsNull("TDatMvtSor"), Nothing, CDate(dRow("TDatMvtSor")))
            _NumTrav = If(dRow.IsNull("NumTrav"), String.Empty, dRow("NumTrav").ToString())
            _DtNotifEntree = If(dRow.IsNull("TDNotEnt"), Nothing, CDate(dRow("TDNotEnt")))
            _DtNotifSortie = If(dRow.IsNull("TDNotSor"), Nothing, CDate(dRow("TDNotSor")))
            ' Null delay columns become 0; any other value must convert through CInt.
            _DelaiEntree = If(dRow.IsNull("Delai_Entr"), 0, CInt(dRow("Delai_Entr")))
            _DelaiSortie = If(dRow.IsNull("Delai_Sort"), 0, CInt(dRow("Delai_Sort")))
            ' Null text columns become an empty string; other values are kept as their ToString
            ' text, with no parsing.
            _SemaineSaisieIntro = If(dRow.IsNull("Semaine_SaisiEntr"), String.Empty, dRow("Semaine_SaisiEntr").ToString())
            _SemaineSaisieSortie = If(dRow.IsNull("Semaine_SaisiSort"), String.Empty, dRow("Semaine_SaisiSort").ToString())
            _MoisSaisieIntro = If(dRow.IsNull("Mois_SaisiEntr"), String.Empty, dRow("Mois_SaisiEntr").ToString())
            _MoisSaisieSortie = If(dRow.IsNull("Mois_SaisiSort"), String.Empty, dRow("Mois_SaisiSort").ToString())
            _MoisReelIntro = If(dRow.IsNull("Mois_ReelEntr"), String.Empty, dRow("Mois_ReelEntr").ToString())
            _MoisReelSortie = If(dRow.IsNull("Mois_ReelSort"), String.Empty, dRow("Mois_ReelSort").ToString())
            _DtPremierVelage = If(dRow.IsNull("DtPremVelage"), Nothing, CDate(dRow("DtPremVelage")))
        End Sub

        ''' <summary>
        ''' A missing herd identifier gives Nothing without querying. Otherwise the Cheptel that is
        ''' loaded is returned through its IAdresse interface.
        ''' </summary>
        Protected Overrides Function LoadCoordonneesCheptel(chep As IdentifiantCheptel) As IAdresse
            If chep Is Nothing Then
                Return Nothing
            Else
                Return Belterex.Cheptel.Load(chep)
            End If
        End Function

        ''' <summary>
        ''' The stored code is resolved on every read. A code that RaceExists rejects gives Nothing
        ''' rather than an exception.
        ''' </summary>
        Public ReadOnly Property Race As Race
            Get
                If Belterex.Race.RaceExists(_Race) Then
                    Return Belterex.Race.GetRace(_Race)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property Sexe As Sexe
            Get
                Return _Sexe
            End Get
        End Property

        Public ReadOnly Property DateNaissance As Date
            Get
                Return _DtNaissance
            End Get
        End Property

        Public ReadOnly Property FournisseurIntroduction As FournisseurMvt
            Get
                Return _FournisseurIntro
            End Get
        End Property

        Public ReadOnly Property FournisseurSortie As FournisseurMvt
            Get
                Return _FournisseurSortie
            End Get
        End Property

        ''' <summary>
        ''' Returns the default Date when TDatMvtInt was null, which the next five date properties
        ''' share for their own columns.
        ''' </summary>
        Public ReadOnly Property DateMouvementIntroduction As Date
            Get
                Return _DtMvtIntro
            End Get
        End Property

        Public ReadOnly Property DateMouvementSortie As Date
            Get
                Return _DtMvtSortie
            End Get
        End Property

        Public ReadOnly Property NumTravail As String
            Get
                Return _NumTrav
            End Get
        End Property

        Public ReadOnly Property DateNotificationEntree As Date
            Get
                Return _DtNotifEntree
            End Get
        End Property

        Public ReadOnly Property DateNotificationSortie As Date
            Get
                Return _DtNotifSortie
            End Get
        End Property

        ''' <summary>
        ''' Zero here may mean either a null column or a stored 0.
        ''' </summary>
        Public ReadOnly Property DelaiEntree As Integer
            Get
                Return _DelaiEntree
            End Get
        End Property

        Public ReadOnly Property DelaiSortie As Integer
            Get
                Return _DelaiSortie
            End Get
        End Property

        ''' <summary>
        ''' Raw text from the row; no date or week parsing is done here.
        ''' </summary>
        Public ReadOnly Property SemaineSaisieIntroduction As String
            Get
                Return _SemaineSaisieIntro
            End Get
        End Property

        Public ReadOnly Property SemaineSaisieSortie As String
            Get
                Return _SemaineSaisieSortie
            End Get
        End Property

        Public ReadOnly Property MoisSaisieIntroduction As String
            Get
                Return _MoisSaisieIntro
            End Get
        End Property

        Public ReadOnly Property MoisSaisieSortie As String
            Get
                Return _MoisSaisieSortie
            End Get
        End Property

        Public ReadOnly Property MoisReelIntroduction As String
            Get
                Return _MoisReelIntro
            End Get
        End Property

        Public ReadOnly Property MoisReelSortie As String
            Get
                Return _MoisReelSortie
            End Get
        End Property

        ''' <summary>
        ''' The default Date means the DtPremVelage column was null.
        ''' </summary>
        Public ReadOnly Property DatePremierVelage As Date
            Get
                Return _DtPremierVelage
            End Get
        End Property

        ''' <summary>
        ''' Retourne le bovin concerné.
        ''' </summary>
        ''' <returns>Bovin concerné par ce mouvement.</returns>
        ''' <remarks>Utilise le numéro de bovin inclus dans ce mouvement</remarks>
        Public ReadOnly Property Bovin As Bovin
            Get
                ' A new load runs on every access, with no caching. The number used is the one the
                ' base received through SetNumAnimal.
                Return Belterex.Bovin.Load(NumeroBovin)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le cheptel concerné.
        ''' </summary>
        ''' <returns>Cheptel concerné par ce mouvement.</returns>
        ''' <remarks>Utilise le numéro de cheptel inclus dans ce mouvement</remarks>
        Public ReadOnly Property Cheptel As Cheptel
            Get
                ' Also reloaded on each read, using the herd number set through SetCheptel.
                ' LoadCoordonneesCheptel, by contrast, loads whatever identifier it is given.
                Return Belterex.Cheptel.Load(NumeroCheptel)
            End Get
        End Property

        ''' <summary>
        ''' Retourne la date de chargement du fichier.
        ''' </summary>
        ''' <value>Date de chargement du fichier.</value>
        ''' <returns>Date de chargement du fichier.</returns>
        Public Shared ReadOnly Property DateChargementFichier As Date
            Get
                ' On regarde si on a déjà lu cette donnée
                If _DtFicMvt = Nothing Then
                    ' On lit cette donnée
                    Dim resultat As Object = BelterexDataWorker.NewInstance().ExecuteScalar(CommandType.Text, "SELECT MAX(TDNais) FROM belterex.MVT;")
                    ' The cached value is the latest TDNais (birth date) in the MVT table, which
                    ' this property reports as the file's load date.
                    If Not IsDBNull(resultat) Then
                        ' DirectCast needs the scalar to be a boxed DateTime; any other column
                        ' type throws an InvalidCastException here.
                        _DtFicMvt = DirectCast(resultat, DateTime)
                    End If
                End If
                ' The value is shared by all instances and is queried only while it still equals
                ' the default Date. After the first read it stays fixed for the life of the
                ' process. A result of DBNull, as on an empty table, leaves the default Date. Two
                ' threads reading at the same moment may both run the query.
                Return _DtFicMvt
            End Get
        End Property

#End Region

    End Class

End Namespace
