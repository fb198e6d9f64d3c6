' Groups the EffectifDetailBovin lines that share one head-count code and one category, for use as
' a category of a computed count. It is not loaded from the database; callers add bovines one by
' one with AddBovin. The first bovine sets the count code, category code and category, and every
' later bovine must match them. The inner collection stays read-only outside AddBovin, so Bovins
' can be exposed without letting callers bypass those checks. Category names and the identity
' string are derived from the fields set by that first bovine.
Imports System.Runtime.Serialization
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core

Namespace Elevage.Objets.Statistiques
<Serializable()> _
Public NotInheritable Class EffectifDetailCategorie
    Inherits BaseEntity
    Implements ICopyable(Of EffectifDetailCategorie)


    ''' <summary>
    ''' Stays 0 until the first bovine is added; IdentiteEntiteMetier relies on that to show an
    ''' empty group.
    ''' </summary>
    Dim _CdEffectif As Integer
    Dim _Bovins As EffectifDetailBovinCollection
    Dim _CdCategorie As Integer
    Dim _Categorie As References.CategorieEffectif


    Public Sub New()
        MyBase.New()

        ' The collection is created locked; AddBovin unlocks it only for its own Add.
        _Bovins = EffectifDetailBovinCollection.NewInstance()
        _Bovins.LectureSeule = True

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

        writer.WriteOptimized(_CdEffectif)
        ' The inner collection is serialized whole, bovines included, and read back in the same
        ' position below.
        writer.WriteObject(_Bovins)
        writer.WriteOptimized(_CdCategorie)
        writer.WriteObject(_Categorie)

    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)

        If reader Is Nothing Then
            Throw New ArgumentNullException("reader")
        End If

        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader
            _CdEffectif = .ReadOptimizedInt32()
            _Bovins = CType(.ReadObject(), EffectifDetailBovinCollection)
            _CdCategorie = .ReadOptimizedInt32()
            _Categorie = CType(.ReadObject(), References.CategorieEffectif)
        End With

    End Sub

#End Region


    Public Shadows Function Copy() As EffectifDetailCategorie Implements ICopyable(Of EffectifDetailCategorie).Copy

        ' Casts the base copy back to this type for ICopyable.
        Return CType(MyBase.CopyCore(), EffectifDetailCategorie)

    End Function

    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            ' For example, count 12 with category 3 gives "12-3", while a group with no bovine yet
            ' gives "[Vide]".
            Return If(_CdEffectif <> 0, _CdEffectif.ToNumberInvariantString & "-" & _CdCategorie.ToNumberInvariantString, "[Vide]")
        End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Catégories d'effectif calculées"
        End Get
    End Property

    Public ReadOnly Property CodeEffectif() As Integer
        Get
            Return _CdEffectif
        End Get
    End Property

    Public ReadOnly Property NombreBovins() As Integer
        Get
            ' Counts the lines added so far; it is 0 until AddBovin has run.
            Return _Bovins.Count
        End Get
    End Property

    Public ReadOnly Property Bovins() As EffectifDetailBovinCollection
        Get
            Return _Bovins
        End Get
    End Property

    Public ReadOnly Property CodeCategorie() As Integer
        Get
            Return _CdCategorie
        End Get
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

    Public Sub AddBovin(ByVal bov As EffectifDetailBovin)

        If bov Is Nothing Then
            Throw New ArgumentNullException("bov")
        End If

        ' The first bovine fixes the group's keys, and later ones are checked against them. A
        ' mismatch throws InvalidOperationException, for example a bovine of category 4 added to a
        ' group of category 3.
        If _Bovins.Count > 0 Then
            If _CdEffectif <> bov.CodeEffectif Then
                Throw New InvalidOperationException("Le bovin '{0}' ne peut être ajouté à cette catégorie car il ne fait pas partie du même calcul d'effectif.".ToFormatInvariant(bov.NumeroBovin.ToString()))
            End If
            If _CdCategorie <> bov.CodeCategorie Then
                Throw New InvalidOperationException("Le bovin '{0}' ne peut être ajouté à cette catégorie car il ne fait pas partie de la même catégorie.".ToFormatInvariant(bov.NumeroBovin.ToString()))
            End If
        Else
            ' IdentiteEntiteMetier is announced too, because it switches from "[Vide]" to the
            ' count-category string.
            OnPropertyChanging("CodeCategorie", "CodeEffectif", "Categorie", "CategorieNomCourt", "CategorieNomLong", "IdentiteEntiteMetier")
            _CdEffectif = bov.CodeEffectif
            _CdCategorie = bov.CodeCategorie
            _Categorie = bov.Categorie
            OnPropertyChanged("CodeCategorie", "CodeEffectif", "Categorie", "CategorieNomCourt", "CategorieNomLong", "IdentiteEntiteMetier")
        End If

        OnPropertyChanging("NombreBovins", "Bovins")
        ' The lock is lifted only for this Add and restored at once, so outside code still sees a
        ' read-only list.
        _Bovins.LectureSeule = False
        _Bovins.Add(bov)
        _Bovins.LectureSeule = True
        OnPropertyChanged("NombreBovins", "Bovins")

    End Sub

    Public Sub ForceLoadBovinsFromDatabase()

        ' Refreshes each bovine's animal record from the database, ignoring each one's cache flag.
        For Each bov As EffectifDetailBovin In _Bovins

            bov.ForceLoadBovinFromDatabase()

        Next

    End Sub

End Class
End Namespace
