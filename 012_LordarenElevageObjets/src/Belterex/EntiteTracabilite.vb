' Represents a read-only traceability unit identified by a country code and a unit number,
' together with its address, capacity, species and list of periods. A sealed collection type is
' provided for lists of such units. Load reads one row via ReadData and hands it to the DataEntity
' base. FillEntityFromDataRow then copies the columns, looks up the species label in a species
' dictionary, builds a new SimpleAdresse from the address columns, and loads the periods at once
' rather than lazily. The ISimpleAdresse members forward to that SimpleAdresse; several of them
' strip asterisks from what they return. The fast-serializer methods write and read the address,
' scalar fields and periods in one fixed order, so a deserialized unit carries its address and
' periods with it.
Option Explicit On
Option Infer Off
Option Strict On

Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Data.SqlServer
Imports Lordaren.Belterex.Data

Namespace Belterex


    ''' <summary>
    ''' Collection of traceability units. Its private constructors leave NewInstance as the only way
    ''' to create one.
    ''' </summary>
    <Serializable()> Public NotInheritable Class EntiteTracabiliteCollection : Inherits BaseDataEntityCollection(Of EntiteTracabilite)

#Region " Méthodes & constructeurs de la classe "

        Private Sub New()
            MyBase.New()
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Public Shared Function NewInstance() As EntiteTracabiliteCollection
            Return New EntiteTracabiliteCollection()
        End Function

        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of EntiteTracabilite)) As EntiteTracabiliteCollection
            Dim objCollection As EntiteTracabiliteCollection = NewInstance()
            objCollection.InitializeCollection(queryResult)
            Return objCollection
        End Function

#End Region

    End Class

    ''' <summary>
    ''' 'EntiteTracabilite' est constituée uniquement de données "lecture seule". Pas d'accesseurs de modification (ajout, modif, ...) ni de mise à jour !<br/>
    ''' Possède une collection interne des "périodes".
    ''' </summary>
    <Serializable()> Public Class EntiteTracabilite : Inherits DataEntity
        Implements ICopyable(Of EntiteTracabilite), ISimpleAdresse

#Region " Attributs privés "

        ''' <summary>
        ''' Address holder, replaced by a new SimpleAdresse at every fill. Every ISimpleAdresse
        ''' member below reads from it.
        ''' </summary>
        Private _MyAdresse As SimpleAdresse

        Private _CpEntite As String
        Private _NumEntite As String
        Private _Espece As String
        Private _LibEspece As String
        ''' <summary>
        ''' Capacity of the unit. A DBNull Capacite column is stored as 0.
        ''' </summary>
        Private _Capacite As Long
        ''' <summary>
        ''' INSEE commune code, kept apart from the address, whose Commune holds the commune name
        ''' instead. It is Nothing when the column is DBNull.
        ''' </summary>
        Private _CommuneINSEE As String

        ''' <summary>
        ''' Period list, loaded eagerly at the end of each fill rather than on first access.
        ''' </summary>
        Private _Periodes As EntiteTracabilitePeriodeCollection

#End Region

#Region " Méthodes & constructeurs de la classe (codés en dur, non propagés au niveau des autres couches applicatives) "

        ''' <summary>
        ''' Row constructor used by Load, which always passes 1 as the row position.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ' Constructeur de désérialisation
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' 2010-03-09 : Internal Serialize/Deserialize
        ''' </summary>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' 2010-03-09 : Internal Serialize/Deserialize
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            ' Order is address, scalar fields, then periods, and InternalDeserializeOwnedData
            ' reads in exactly this order. Capacite is a Long, so it pairs with ReadOptimizedInt64
            ' on the read side.
            writer.WriteObject(_MyAdresse)

            writer.WriteOptimized(_CpEntite)
            writer.WriteOptimized(_NumEntite)
            writer.WriteOptimized(_Espece)
            writer.WriteOptimized(_LibEspece)
            writer.WriteOptimized(_Capacite)
            writer.WriteOptimized(_CommuneINSEE)

            writer.WriteObject(_Periodes)
        End Sub

        ''' <summary>
        ''' 2010-03-09 : Internal Serialize/Deserialize
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Each read mirrors one write by position and type. A mismatch shifts every field
                ' read after it.
                _MyAdresse = DirectCast(.ReadObject(), SimpleAdresse)

                _CpEntite = .ReadOptimizedString()
                _NumEntite = .ReadOptimizedString()
                _Espece = .ReadOptimizedString()
                _LibEspece = .ReadOptimizedString()
                _Capacite = .ReadOptimizedInt64()
                _CommuneINSEE = .ReadOptimizedString()

                _Periodes = DirectCast(.ReadObject(), EntiteTracabilitePeriodeCollection)
            End With
        End Sub

#End Region

#Region " Constructeur de copie "

        Public Function Copy() As EntiteTracabilite Implements ICopyable(Of EntiteTracabilite).Copy
            Return DirectCast(MyBase.CopyCore(), EntiteTracabilite)
        End Function

#End Region

#Region " DataEntity - Propriétés & méthodes changeant suivant le type d'entité métier "

        ''' <remarks>Doit retourner une chaine NON nulle et différente de String.Empty (pour les collections indexées)</remarks>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The key is the country code, a space and the trimmed number. For example,
                ' CpEntite "FR" and Entite "123  " give "FR 123"; the padding is dropped but the
                ' country code is used as stored.
                Return (Me._CpEntite & " " & Me._NumEntite.Trim())
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Entité de gestion élémentaire de tracabilité"
            End Get
        End Property

        ''' <summary>
        ''' Chargement des propriétés membres à partir d'un DataRow (les propriétés de types objets comme collection 
        ''' de sous-objets ou référence vers objet parent peuvent rester non chargés)
        ''' </summary>
        ''' <param name="dRow">Objet DataRow contenant toutes les données de l'objet métier</param>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' A new holder at each fill means a reload never keeps address parts from the previous
            ' row.
            _MyAdresse = New SimpleAdresse()

            ' ToString turns a DBNull in these key and species columns into an empty string rather
            ' than throwing.
            Me._CpEntite = dRow.Item("CpEntite").ToString()
            Me._NumEntite = dRow.Item("Entite").ToString()
            Me._Espece = dRow.Item("Espece").ToString()
            ' The species label is the LibParam of the dictionary entry found under the raw
            ' species code, looked up again at every fill.
            Dim l_EspeceDict As DictionarySpecialized.EspeceDictionary = DictionarySpecialized.EspeceDictionary.NewInstance()
            Me._LibEspece = l_EspeceDict.Item(Me._Espece).LibParam
            ' Nom and Adresse2 are set to empty on null, Commune is reset to Nothing, while
            ' Adresse1, CPostal and NomCommune are simply skipped. This leaves what a new
            ' SimpleAdresse holds by default.
            If (Not dRow.IsNull("NomEntite")) Then
                Me._MyAdresse.SetNom(dRow.Item("NomEntite").ToString())
            Else
                Me._MyAdresse.SetNom(String.Empty)
            End If
            ' A DBNull capacity becomes 0, so a stored 0 and a missing value read the same
            ' afterwards.
            Me._Capacite = If(Not dRow.IsNull("Capacite"), CLng(dRow.Item("Capacite")), 0L)

            If (Not dRow.IsNull("Adresse1")) Then Me._MyAdresse.SetAdresse1(dRow.Item("Adresse1").ToString())
            If (Not dRow.IsNull("Adresse2")) Then
                Me._MyAdresse.SetAdresse2(dRow.Item("Adresse2").ToString())
            Else
                Me._MyAdresse.SetAdresse2(String.Empty)
            End If
            If (Not dRow.IsNull("CPostal")) Then Me._MyAdresse.SetCPostal(dRow.Item("CPostal").ToString())
            ' The INSEE code goes into its own field, while the commune name read just below goes
            ' into the address.
            Me._CommuneINSEE = If(Not dRow.IsNull("Commune"), dRow.Item("Commune").ToString(), Nothing)
            If (Not dRow.IsNull("NomCommune")) Then Me._MyAdresse.SetCommune(dRow.Item("NomCommune").ToString())

            ' Periods are loaded last, so every field of Me is already set when the loader
            ' receives it. Each fill, including a reload, replaces the whole period list.
            _Periodes = EntiteTracabilitePeriodeCollection.Load(Me)
        End Sub

        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' A reload uses the stored, untrimmed number, which is the value that came from
                ' the row.
                Return ReadData(Me._CpEntite, Me._NumEntite)
            End Get
        End Property

#End Region

#Region " ISimpleAdresse "

        ''' <summary>
        ''' The fill never sets civility, phones, fax or mail. These members therefore return
        ''' whatever a new SimpleAdresse holds for them.
        ''' </summary>
        Public ReadOnly Property Civilite() As String Implements ISimpleAdresse.Civilite
            Get
                Return _MyAdresse.Civilite
            End Get
        End Property

        Public ReadOnly Property Nom() As String Implements ISimpleAdresse.Nom
            Get
                ' Asterisks are removed from Nom, NomComplet, NomContact and both full formatted
                ' addresses, but not from Adresse1, Adresse2, CodePostal or Commune. For example,
                ' a stored name "*SITE A" reads as "SITE A".
                Return _MyAdresse.Nom.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property NomComplet() As String Implements ISimpleAdresse.NomComplet
            Get
                Return _MyAdresse.NomComplet.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property Adresse1() As String Implements ISimpleAdresse.Adresse1
            Get
                Return _MyAdresse.Adresse1
            End Get
        End Property

        Public ReadOnly Property Adresse2() As String Implements ISimpleAdresse.Adresse2
            Get
                Return _MyAdresse.Adresse2
            End Get
        End Property

        Public ReadOnly Property CodePostal() As String Implements ISimpleAdresse.CodePostal
            Get
                Return _MyAdresse.CodePostal
            End Get
        End Property

        Public ReadOnly Property Commune() As String Implements ISimpleAdresse.Commune
            Get
                Return _MyAdresse.Commune
            End Get
        End Property

        Public ReadOnly Property CodePostalCommuneComplet() As String Implements ISimpleAdresse.CodePostalCommuneComplet
            Get
                Return _MyAdresse.CodePostalCommuneComplet
            End Get
        End Property

        Public ReadOnly Property Telephone1() As String Implements ISimpleAdresse.Telephone1
            Get
                Return _MyAdresse.Telephone1
            End Get
        End Property

        Public ReadOnly Property Telephone1Formatted() As String Implements ISimpleAdresse.Telephone1Formatted
            Get
                Return _MyAdresse.Telephone1Formatted
            End Get
        End Property

        Public ReadOnly Property Telephone2() As String Implements ISimpleAdresse.Telephone2
            Get
                Return _MyAdresse.Telephone2
            End Get
        End Property

        Public ReadOnly Property Telephone2Formatted() As String Implements ISimpleAdresse.Telephone2Formatted
            Get
                Return _MyAdresse.Telephone2Formatted
            End Get
        End Property

        Public ReadOnly Property Fax() As String Implements ISimpleAdresse.Fax
            Get
                Return _MyAdresse.Fax
            End Get
        End Property

        Public ReadOnly Property FaxFormatted() As String Implements ISimpleAdresse.FaxFormatted
            Get
                Return _MyAdresse.FaxFormatted
            End Get
        End Property

        Public ReadOnly Property Mail() As String Implements ISimpleAdresse.Mail
            Get
                Return _MyAdresse.Mail
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteFormatted() As String Implements ISimpleAdresse.AdresseCompleteFormatted
            Get
                Return _MyAdresse.AdresseCompleteFormatted.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteTelFaxFormatted() As String Implements ISimpleAdresse.AdresseCompleteTelFaxFormatted
            Get
                Return _MyAdresse.AdresseCompleteTelFaxFormatted.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property NomContact() As String Implements ISimpleAdresse.NomContact
            Get
                Return _MyAdresse.NomContact.Replace("*", "")
            End Get
        End Property

        Public Function CompareAdresse(ByVal otherAdresse As ISimpleAdresse) As Boolean Implements ISimpleAdresse.CompareAdresse
            ' The comparison is made by the inner SimpleAdresse, so the asterisk stripping in the
            ' properties above does not apply to it.
            Return _MyAdresse.CompareAdresse(otherAdresse)
        End Function

        Public Function ToAdresse() As Adresse Implements ISimpleAdresse.ToAdresse
            ' Conversions come straight from the inner address and do not go through the asterisk
            ' stripping done by the properties.
            Return _MyAdresse.ToAdresse
        End Function

        Public Function ToAdresse(ByVal pays As String) As Adresse Implements ISimpleAdresse.ToAdresse
            Return _MyAdresse.ToAdresse(pays)
        End Function

#End Region

#Region " Propriétés publiques "

        Public ReadOnly Property PaysEntite() As String
            Get
                Return _CpEntite
            End Get
        End Property

        ''' <summary>Expression du numéro de l'entité dans le pays</summary>
        Public ReadOnly Property NumEntite() As String
            Get
                ' Trimmed only on output; the field keeps its padding so that ReloadDataRow sends
                ' the number exactly as it was read.
                Return Me._NumEntite.Trim()
            End Get
        End Property

        Public ReadOnly Property Espece() As String
            Get
                Return _Espece
            End Get
        End Property

        Public ReadOnly Property LibelleEspece() As String
            Get
                Return _LibEspece
            End Get
        End Property

        Public ReadOnly Property Capacite() As Long
            Get
                Return _Capacite
            End Get
        End Property

        Public ReadOnly Property CommuneInsee() As String
            Get
                Return _CommuneINSEE
            End Get
        End Property

        Public ReadOnly Property Periodes() As EntiteTracabilitePeriodeCollection
            Get
                ' Never returns Nothing. When no periods are held, an empty collection is created
                ' and kept for later reads.
                If (_Periodes Is Nothing) Then
                    _Periodes = EntiteTracabilitePeriodeCollection.NewInstance()
                End If
                Return _Periodes
            End Get
        End Property

        ''' <summary>
        ''' Retourne la dernière période enregistrée dans la DB (ie l'actuellement valide...)
        ''' </summary>
        Public ReadOnly Property DernierePeriode() As EntiteTracabilitePeriode
            Get
                ' The last element is taken as the current period, so this depends on the order in
                ' which the period loader fills the collection. An empty list gives Nothing.
                If (_Periodes.Count = 0) Then
                    Return Nothing
                Else
                    Return _Periodes(_Periodes.Count - 1)
                End If
            End Get
        End Property

#End Region

#Region " Méthodes d'accès aux données "

        ''' <remarks>Lecture seule : Aucun paramètre de type objet permettant la mise à jour des données</remarks>
        Private Shared Function ReadData(ByVal cpEntite As String, ByVal numEntite As String) As DataRow
            ' Reads one unit row by country code and number through the unit procedure, with a
            ' fresh worker per call.
            Dim dtw As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Return dtw.GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_ENT", _
                                    New SqlParameter("@CpEntite", cpEntite), _
                                    New SqlParameter("@Entite", numEntite))
        End Function

        ''' <summary>
        ''' No argument is checked here, unlike the herd loaders. A missing row returns Nothing
        ''' instead of a unit.
        ''' </summary>
        Public Shared Function Load(ByVal cpEntite As String, ByVal numEntite As String) As EntiteTracabilite
            Dim dRow As DataRow = ReadData(cpEntite, numEntite)
            If (dRow IsNot Nothing) Then
                Return New EntiteTracabilite(dRow, 1)
            End If
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
