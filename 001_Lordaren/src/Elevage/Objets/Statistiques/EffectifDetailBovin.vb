' Holds one bovine line of a computed head count: the count it belongs to, the animal's
' identifier, its entry cause and its category. A row is mapped by FillEntityFromDataRow, either
' through Load, which reads it by detail id with stats.sp_get_EFF_PAR_CATEGORIE_DETAIL, or through
' a collection fill. ReloadDataRow reuses the same read for the current primary key. The category
' reference is resolved from its code whenever the code is set. The full Bovin record is fetched
' lazily on the first read of a Bovin* property and cached behind _Loaded_Bovin. When a value
' actually changes, setters announce the property and the properties derived from it.
Imports System.Runtime.Serialization
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.Statistiques
<Serializable()> _
Public NotInheritable Class EffectifDetailBovin
    Inherits EdeUpdatableDataEntity
    Implements ICopyable(Of EffectifDetailBovin)


    Dim _CdEffectif As Integer
    Dim _NumBovin As Belterex.IdentifiantBovin
    Dim _CauseEntree As String
    Dim _CdCategorie As Integer
    Dim _Categorie As References.CategorieEffectif
    ''' <summary>
    ''' True once LoadBovin has run for the current _NumBovin, even if no animal was found. It is
    ''' reset to False when the identifier changes or a row is mapped.
    ''' </summary>
    Dim _Loaded_Bovin As Boolean
    Dim _Bovin As Belterex.Bovin


    Public Sub New()
        MyBase.New()
    End Sub

    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub


#Region " Code de la sérialisation "

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        MyBase.InternalSerializeOwnedData(writer, context)

        ' Fields are written in a fixed order that InternalDeserializeOwnedData reads back one for
        ' one. A new field must be added at the same place in both methods.
        writer.WriteOptimized(_CdEffectif)
        writer.WriteObject(_NumBovin)
        writer.WriteOptimized(_CauseEntree)
        writer.WriteOptimized(_CdCategorie)
        writer.WriteObject(_Categorie)
        ' The lazy-load flag and the cached Bovin are stored too, so a deserialized object keeps
        ' its loaded animal without a new query.
        writer.Write(_Loaded_Bovin)
        writer.WriteObject(_Bovin)

    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)

        If reader Is Nothing Then
            Throw New ArgumentNullException("reader")
        End If

        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader
            _CdEffectif = .ReadOptimizedInt32()
            _NumBovin = CType(.ReadObject(), Belterex.IdentifiantBovin)
            _CauseEntree = .ReadOptimizedString()
            _CdCategorie = .ReadOptimizedInt32()
            _Categorie = CType(.ReadObject(), References.CategorieEffectif)
            _Loaded_Bovin = .ReadBoolean()
            _Bovin = CType(.ReadObject(), Belterex.Bovin)
        End With

    End Sub

#End Region


    Public Shadows Function Copy() As EffectifDetailBovin Implements ICopyable(Of EffectifDetailBovin).Copy

        ' CopyCore returns the base type, so the result is cast back; Shadows exposes the strongly
        ' typed Copy that ICopyable requires.
        Return CType(MyBase.CopyCore(), EffectifDetailBovin)

    End Function

    ''' <summary />
    Protected overrides ReadOnly Property ReloadDataRow() As DataRow
        Get
            Return ReadData(IdEffectifDetail)
        End Get
    End Property

    Protected overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)

        If dRow Is Nothing Then
            Throw New ArgumentNullException("dRow")
        End If

        ' Attention, l'ordre des affectations est important !
        MyBase.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IDEffectifDetail")))
        _CdEffectif = CInt(dRow("CdEffectif"))
        ' The identifier is built from the CpBovin and NumBovin columns. Clearing _Loaded_Bovin
        ' next makes the first Bovin* read fetch the animal for this identifier, instead of
        ' keeping one cached before a reload.
        _NumBovin = New Belterex.IdentifiantBovin(dRow("CpBovin").ToString(), dRow("NumBovin").ToString())
        _Loaded_Bovin = False
        _CauseEntree = dRow("CauseEntree").ToString()
        _CdCategorie = CInt(dRow("CdCategorie"))
        ' Depends on _CdCategorie having been assigned on the line above.
        _Categorie = References.CategorieEffectif.GetCategorieEffectif(_CdCategorie)

    End Sub

    ''' <summary />
    Protected overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)

        If e Is Nothing Then
            Throw New ArgumentNullException("e")
        End If

        MyBase.OnValidating(e)

        ' Checks run in order and stop at the first failure, so the user sees one warning at a
        ' time. An identifier must both exist and report IsValid.
        If _NumBovin Is Nothing OrElse Not _NumBovin.IsValid Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'identification du bovin est obligatoire et doit être valide !")
            e.Validated = false
            Return
        End If

        If String.IsNullOrEmpty(_CauseEntree) Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La cause d'entrée du bovin est obligatoire !")
            e.Validated = false
            Return
        End If

        ' Zero is treated as "no category", so a category code of 0 can never pass validation.
        If _CdCategorie = 0 Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code de la catégorie est obligatoire !")
            e.Validated = false
            Return
        End If

    End Sub

    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            ' Identifies the entity to the base layer by its detail primary key.
            Return IdEffectifDetail.ToNumberInvariantString()
        End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Effectif calculé (détail)"
        End Get
    End Property

    Public ReadOnly Property IdEffectifDetail() As Integer
        Get
            ' The primary key is held by the base class as set in FillEntityFromDataRow and is
            ' converted with CInt on each read.
            Return CInt(DatabasePrimaryKeyValue)
        End Get
    End Property

    Public Property CodeEffectif() As Integer
        Get
            Return _CdEffectif
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(_CdEffectif, value) Then
                OnPropertyChanging("CodeEffectif")
                _CdEffectif = value
                OnPropertyChanged("CodeEffectif")
            End If
        End Set
    End Property

    Public Property NumeroBovin() As Belterex.IdentifiantBovin
        Get
            Return _NumBovin
        End Get
        Set(ByVal value As Belterex.IdentifiantBovin)
            If Not (Object.Equals(_NumBovin, value)) Then
                ' Every Bovin* property and the formatted number depend on the identifier, so all
                ' are announced. The cache flag is cleared so the next read loads the new animal.
                OnPropertyChanging("NumeroBovin", "NumBovinFormatted", "BovinSexe", "BovinDateNaissance", "BovinTypeRacialPere", "BovinTypeRacialMere", "BovinTypeRacialSujet")
                _NumBovin = value
                _Loaded_Bovin = false
                OnPropertyChanged("NumeroBovin", "NumBovinFormatted", "BovinSexe", "BovinDateNaissance", "BovinTypeRacialPere", "BovinTypeRacialMere", "BovinTypeRacialSujet")
            End If
        End Set
    End Property

    Public ReadOnly Property NumBovinFormatted() As String
        Get
            If _NumBovin IsNot Nothing Then
                Return _NumBovin.IdentifiantBovinFormatted()
            End If
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property BovinSexe() As String
        Get
            If Not _Loaded_Bovin Then LoadBovin()
            If _Bovin IsNot Nothing Then
                ' Only the first character of the Sexe value's name is returned.
                Return _Bovin.Sexe.ToString().Substring(0, 1)
            End If
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property BovinDateNaissance() As String
        Get
            If Not _Loaded_Bovin Then LoadBovin()
            ' Unlike the other Bovin* properties, this returns Nothing rather than an empty string
            ' when no animal was found.
            Return _Bovin?.DateNaissance.ToShortDateString()
        End Get
    End Property

    Public ReadOnly Property BovinTypeRacialPere() As String
        Get
            If Not _Loaded_Bovin Then LoadBovin()
            ' Each racial type may be missing on its own, so both the animal and the IPG type are
            ' checked before reading CodeRace.
            If _Bovin IsNot Nothing AndAlso _Bovin.TypeRacialPereIpg IsNot Nothing Then Return _Bovin.TypeRacialPereIpg.CodeRace
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property BovinTypeRacialMere() As String
        Get
            If Not _Loaded_Bovin Then LoadBovin()
            If _Bovin IsNot Nothing AndAlso _Bovin.TypeRacialMereIpg IsNot Nothing Then Return _Bovin.TypeRacialMereIpg.CodeRace
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property BovinTypeRacialSujet() As String
        Get
            If Not _Loaded_Bovin Then LoadBovin()
            If _Bovin IsNot Nothing AndAlso _Bovin.TypeRacialSujet IsNot Nothing Then Return _Bovin.TypeRacialSujet.CodeRace
            Return String.Empty
        End Get
    End Property

    Public Property CauseEntree() As String
        Get
            Return _CauseEntree
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_CauseEntree, value) Then
                OnPropertyChanging("CauseEntree")
                _CauseEntree = value
                OnPropertyChanged("CauseEntree")
            End If
        End Set
    End Property

    Public Property CodeCategorie() As Integer
        Get
            Return _CdCategorie
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(_CdCategorie, value) Then
                OnPropertyChanging("CodeCategorie", "Categorie", "CategorieNomCourt", "CategorieNomLong")
                _CdCategorie = value
                ' Categorie is recomputed from the new code here, so the code and the reference
                ' agree after every set.
                _Categorie = References.CategorieEffectif.GetCategorieEffectif(_CdCategorie)
                OnPropertyChanged("CodeCategorie", "Categorie", "CategorieNomCourt", "CategorieNomLong")
            End If
        End Set
    End Property

    Public ReadOnly Property Categorie() As References.CategorieEffectif
        Get
            Return _Categorie
        End Get
    End Property

    Public ReadOnly Property CategorieNomCourt() As String
        Get
            If _Categorie IsNot Nothing Then
                Return _Categorie.NomCourt
            End If
            ' A missing category shows the literal "## ERROR ##" in place of a name instead of
            ' failing.
            Return "## ERROR ##"
        End Get
    End Property

    Public ReadOnly Property CategorieNomLong() As String
        Get
            If _Categorie IsNot Nothing Then
                Return _Categorie.NomLong
            End If
            Return "## ERROR ##"
        End Get
    End Property

    Private Sub LoadBovin()
        ' The flag is set even when Load returns Nothing, so an unknown animal is queried once. It
        ' then reads as empty until the identifier changes or a forced load runs.
        _Bovin = Belterex.Bovin.Load(_NumBovin)
        _Loaded_Bovin = True
    End Sub

    ''' <summary>
    ''' Reloads the animal whatever the cache flag says; EffectifDetailCategorie uses this to
    ''' refresh every bovine in a category.
    ''' </summary>
    Public Sub ForceLoadBovinFromDatabase()
        LoadBovin()
    End Sub

    Private Shared Function ReadData(ByVal idEffectifDetail As Integer) As DataRow

        Dim dal As Data.EdeDataWorker = Data.EdeDataWorker.NewInstance()
        Dim query As New SqlParameter("@IDEffectifDetail", idEffectifDetail)

        Return dal.GetDataRow(CommandType.StoredProcedure, "stats.sp_get_EFF_PAR_CATEGORIE_DETAIL", query)

    End Function

    Public Shared Function Load(ByVal idEffectifDetail As Integer) As EffectifDetailBovin

        Dim dRow As DataRow = ReadData(idEffectifDetail)

        If dRow IsNot Nothing Then
            ' Row position 1 is passed because a single row is read; a missing row gives Nothing.
            Return New EffectifDetailBovin(dRow, 1)
        End If

        Return Nothing

    End Function

End Class
End Namespace
