' Holds a read-only snapshot of one herd: its identifier, its present cattle count and its
' department, read from one row of a stored procedure. A sealed collection type is provided for
' lists of these snapshots. An instance is created only through Load, which fetches the row with
' ReadData and passes it to the DataEntity base; FillEntityFromDataRow then copies the columns
' into the fields. ReloadDataRow gives the base a fresh row read by the stored identifier. The
' movement inventory is loaded lazily on first access and cached behind a flag. The flag and the
' cache are serialized together, while Cheptel is fetched again on every read.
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
    ''' Collection of herd snapshots. Its private constructors leave NewInstance as the only way to
    ''' create one.
    ''' </summary>
    <Serializable()> Public NotInheritable Class EffectifBovinPresentCollection : Inherits BaseDataEntityCollection(Of EffectifBovinPresent)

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

        Public Shared Function NewInstance() As EffectifBovinPresentCollection
            Return New EffectifBovinPresentCollection()
        End Function

        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of EffectifBovinPresent)) As EffectifBovinPresentCollection
            Dim objCollection As EffectifBovinPresentCollection = NewInstance()
            objCollection.InitializeCollection(queryResult)
            Return objCollection
        End Function

#End Region

    End Class

    ''' <summary>
    ''' 'EffectifBovinPresent' est constituée uniquement de données "lecture seule". Pas d'accesseurs de modification (ajout, modif, ...) ni de mise à jour !<br/>
    ''' Possède une collection interne des "mouvements" pour constituer l'inventaire des bovins présents.
    ''' </summary>
    <Serializable()> Public Class EffectifBovinPresent : Inherits DataEntity : Implements ICopyable(Of EffectifBovinPresent)

#Region " Attributs privés "

        ''' <summary>
        ''' Herd identifier. It serves as the entity key and is the input for ReloadDataRow, Cheptel
        ''' and the inventory load.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel
        Private _NbBovins As Integer
        Private _Departement As String

        ''' <summary>
        ''' Lazy-load flag for _Inventaire. True means _Inventaire holds the result of the last
        ''' load, even when that result is Nothing.
        ''' </summary>
        Private _Loaded_Inventaire As Boolean
        Private _Inventaire As MvtCollection

#End Region

#Region " Méthodes & constructeurs de la classe (codés en dur, non propagés au niveau des autres couches applicatives) "

        ''' <summary>
        ''' Protected parameterless constructor that sets no fields, left for derived types.
        ''' </summary>
        Protected Sub New()
            ' Volontairement vide
        End Sub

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

            ' The write order must match the reads in InternalDeserializeOwnedData exactly. A new
            ' field has to be added at the same position in both methods.
            writer.WriteObject(_NumeroCheptel)
            writer.WriteOptimized(_NbBovins)
            writer.WriteOptimized(_Departement)

            ' The flag is written next to the cached inventory, so a deserialized instance keeps
            ' its loaded state instead of querying again on first access.
            writer.Write(_Loaded_Inventaire)
            writer.WriteObject(_Inventaire)
        End Sub

        ''' <summary>
        ''' 2010-03-09 : Internal Serialize/Deserialize
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Reads mirror the write order: identifier, count, department, flag, inventory.
                ' DirectCast throws if the stream holds another type at that position.
                _NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
                _NbBovins = .ReadOptimizedInt32()
                _Departement = .ReadOptimizedString()

                _Loaded_Inventaire = .ReadBoolean()
                _Inventaire = DirectCast(.ReadObject(), MvtCollection)
            End With
        End Sub

#End Region

#Region " Constructeur de copie "

        ''' <summary>
        ''' Typed wrapper over the base CopyCore, so callers get an EffectifBovinPresent without
        ''' casting it themselves.
        ''' </summary>
        Public Function Copy() As EffectifBovinPresent Implements ICopyable(Of EffectifBovinPresent).Copy
            Return DirectCast(MyBase.CopyCore(), EffectifBovinPresent)
        End Function

#End Region

#Region " DataEntity - Propriétés & méthodes changeant suivant le type d'entité métier "

        ''' <remarks>Doit retourner une chaine NON nulle et différente de String.Empty (pour les collections indexées)</remarks>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                If (_NumeroCheptel IsNot Nothing) Then
                    Return _NumeroCheptel.ToString
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Effectif bovins présent"
            End Get
        End Property

        ''' <summary>
        ''' Chargement des propriétés membres à partir d'un DataRow (les propriétés de types objets comme collection 
        ''' de sous-objets ou référence vers objet parent peuvent rester non chargés)
        ''' </summary>
        ''' <param name="dRow">Objet DataRow contenant toutes les données de l'objet métier</param>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' The identifier is rebuilt from the CpCheptel and Cheptel columns through ToString,
            ' so a DBNull in either column gives an empty string instead of an exception.
            _NumeroCheptel = New IdentifiantCheptel(dRow.Item("CpCheptel").ToString(), dRow.Item("Cheptel").ToString())
            ' CType requires a non-null numeric NbBovin column. A DBNull value here makes the fill
            ' throw.
            _NbBovins = CType(dRow.Item("NbBovin"), Integer)
            _Departement = dRow.Item("Departement").ToString()

            ' Chargement des objets à chargement différé (ou leur réinitialisation STRICTE !!!)
            _Loaded_Inventaire = False
            ' Clearing the flag and the cache at every fill makes a reload drop the old inventory,
            ' so the next read of InventaireBovinsPresents queries again.
            _Inventaire = Nothing
        End Sub

        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' A reload reads the same procedure as Load, using the stored identifier. With no
                ' identifier, ReadData returns Nothing.
                Return ReadData(_NumeroCheptel)
            End Get
        End Property

#End Region

#Region " Propriétés publiques "

        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return _NumeroCheptel
            End Get
        End Property

        Public ReadOnly Property NombreBovins() As Integer
            Get
                Return _NbBovins
            End Get
        End Property

        Public ReadOnly Property Departement() As String
            Get
                Return _Departement
            End Get
        End Property

        Public ReadOnly Property Cheptel() As Cheptel
            Get
                ' No result is cached here: every read with an identifier runs Cheptel.Load again.
                If (_NumeroCheptel Is Nothing) Then
                    Return Nothing
                Else
                    Return Global.Lordaren.Elevage.Objets.Belterex.Cheptel.Load(_NumeroCheptel)
                End If
            End Get
        End Property

        Public ReadOnly Property InventaireBovinsPresents() As MvtCollection
            Get
                If (Not _Loaded_Inventaire) Then
                    ' The inventory is computed as of Date.Now at first access and then kept.
                    ' Later reads return the same collection as time passes, until a refill clears
                    ' the flag.
                    _Inventaire = MvtCollection.LoadFromCheptel(_NumeroCheptel, Date.Now)
                    _Loaded_Inventaire = True
                End If
                Return _Inventaire
            End Get
        End Property

#End Region

#Region " Méthodes d'accès aux données "

        ''' <remarks>Lecture seule : Aucun paramètre de type objet permettant la mise à jour des données</remarks>
        Private Shared Function ReadData(ByVal numeroCheptel As IdentifiantCheptel) As DataRow
            ' A Nothing identifier returns Nothing instead of throwing, which lets ReloadDataRow
            ' call this without a check of its own.
            If (numeroCheptel Is Nothing) Then Return Nothing

            Dim dtw As BelterexDataWorker = BelterexDataWorker.NewInstance()
            ' Fetches the herd's row by country code and number. Load treats a Nothing result as
            ' "herd not found".
            Return dtw.GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_V_MVT_ELEVEUR_BOVIN_ACTIF", _
                                    New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                                    New SqlParameter("@Cheptel", numeroCheptel.Numero))
        End Function

        Public Shared Function Load(ByVal chept As Cheptel) As EffectifBovinPresent
            If (chept Is Nothing) Then Throw New ArgumentNullException("chept")

            Return Load(chept.NumeroCheptel)
        End Function

        ''' <summary>
        ''' Returns Nothing when the procedure yields no row. A row found is wrapped at position 1.
        ''' </summary>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As EffectifBovinPresent
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            Dim dRow As DataRow = ReadData(numeroCheptel)

            If (dRow IsNot Nothing) Then
                Return New EffectifBovinPresent(dRow, 1)
            End If
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
