' Extends FacturePaiementMuse with an editable copy of the title date, number and year, kept apart
' from the base values loaded with the invoice. FillEntityFromDataRow seeds the copy from the base
' when a TitreMuse is linked. The shadowing properties then change only the copy and raise change
' notifications for each dependent label. SaveAction compares the copy with the base to decide
' whether the title is detached, modified, replaced or attached. Date.MinValue, 0 and Nothing mark
' an absent date, number and year. The fast-serializer overrides append the three copied fields
' after the base data, and the reader takes them back in the same order.
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Objets
Imports GallaTor.Data
Imports GallaTor.ErrorManaging
Imports GallaTor.Extensions
Imports System.Runtime.Serialization
Imports System.Security
Namespace Objets
    <Serializable>
    Public NotInheritable Class FactureMajTitre
        Inherits FacturePaiementMuse

        ''' <summary>
        ''' Date.MinValue is the 'no date' marker here; HasTitre, the labels and SaveAction all test
        ''' against it.
        ''' </summary>
        Private _DtTitre As Date
        Private _NumTitre As Integer
        Private _AnneeTitre As Annee

        Private Sub New(dRow As DataRow, rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <SecurityCritical>
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            MyBase.InternalSerializeOwnedData(writer, context)
            ' Written after the base data in the order date, number, year;
            ' InternalDeserializeOwnedData reads them back in exactly this order, so both must
            ' change together.
            writer.WriteOptimized(_DtTitre)
            writer.WriteOptimized(_NumTitre)
            writer.WriteObject(_AnneeTitre)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                _DtTitre = .ReadOptimizedDateTime()
                _NumTitre = .ReadOptimizedInt32()
                _AnneeTitre = DirectCast(.ReadObject(), Annee)
            End With
        End Sub

        Public Function Copy() As FactureMajTitre
            ' Relies on the base CopyCore returning a FactureMajTitre; DirectCast throws
            ' otherwise.
            Return DirectCast(MyBase.CopyCore(), FactureMajTitre)
        End Function

        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            MyBase.FillEntityFromDataRow(dRow, rowPosition)
            ' With no linked TitreMuse the copy starts fully cleared, which SaveAction treats as
            ' nothing to do unless the base reports a title.
            If Me.TitreMuse Is Nothing Then
                _DtTitre = Date.MinValue
                _NumTitre = 0
                _AnneeTitre = Nothing
            Else
                ' Seeding from the base means an unedited entry matches the base values, so
                ' SaveAction returns RienFaire for it.
                _DtTitre = MyBase.DateTitre
                _NumTitre = MyBase.NumeroTitre
                _AnneeTitre = MyBase.AnneeTitre
            End If
        End Sub

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Facture pour maj d'un titre"
            End Get
        End Property

        ''' <summary>
        ''' Single entries are not saved on their own; FactureMajTitreCollection.SaveToDatabase
        ''' groups the changes by title and persists them.
        ''' </summary>
        Public Function SaveToDatabase() As Boolean
            MyBase.ThrowNoSaveToDatabaseSupportException()
            Return False
        End Function

        <SortTypeAttribute(SortType.Date)>
        Public Property DateTitreNullable As Date?
            Get
                ' Exposes the MinValue marker as Nothing for binding.
                If _DtTitre <> Date.MinValue Then
                    Return _DtTitre
                End If
                Return Nothing
            End Get
            Set(value As Date?)
                ' Goes through DateTitre so time truncation, year syncing and change notifications
                ' still apply.
                DateTitre = If(value.HasValue, value.Value, Date.MinValue)
            End Set
        End Property

        Public Shadows Property DateTitre As Date
            Get
                Return _DtTitre
            End Get
            Set(value As Date)
                If Not Object.Equals(_DtTitre, value) Then
                    MyBase.OnPropertyChanging(New String() {"DateTitre", "DateTitreNullable", "LibelleDateTitre", "HasTitre"})
                    _DtTitre = value
                    ' Keeps only the date part, e.g. 15/03/2023 14:30 is stored as 15/03/2023
                    ' 00:00.
                    If _DtTitre <> Date.MinValue Then
                        _DtTitre = _DtTitre.Date
                    End If
                    ' The year follows the date only at the edges: an empty year is derived from
                    ' the first date set, and clearing the date clears the year; moving a date
                    ' from 2023 to 2024 leaves the year at 2023.
                    If _AnneeTitre Is Nothing Then
                        If value <> Date.MinValue Then
                            AnneeTitre = New Annee(value)
                        End If
                    ElseIf value = Date.MinValue Then
                        AnneeTitre = Nothing
                    End If
                    MyBase.OnPropertyChanged(New String() {"DateTitre", "DateTitreNullable", "LibelleDateTitre", "HasTitre"})
                End If
            End Set
        End Property

        <SortTypeAttribute(SortType.Date)>
        Public ReadOnly Property LibelleDateTitre As String
            Get
                If _DtTitre <> Date.MinValue Then
                    Return _DtTitre.ToShortDateString()
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Only the date decides; a number or year without a date still counts as no title.
        ''' </summary>
        Public Shadows ReadOnly Property HasTitre As Boolean
            Get
                Return _DtTitre <> Date.MinValue
            End Get
        End Property

        Public Shadows Property NumeroTitre As Integer
            Get
                Return _NumTitre
            End Get
            Set(value As Integer)
                If Not Object.Equals(_NumTitre, value) Then
                    MyBase.OnPropertyChanging(New String() {"NumeroTitre", "LibelleNumeroTitre", "LibelleNumeroTitreComplet"})
                    _NumTitre = value
                    MyBase.OnPropertyChanged(New String() {"NumeroTitre", "LibelleNumeroTitre", "LibelleNumeroTitreComplet"})
                End If
            End Set
        End Property

        Public Property LibelleNumeroTitre As String
            Get
                ' Zero means no number and shows as empty text; other values go through
                ' ToNumberFixedString with width 7.
                If _NumTitre <> 0 Then
                    Return _NumTitre.ToNumberFixedString(7)
                End If
                Return String.Empty
            End Get
            Set(value As String)
                Dim num As Integer
                ' Empty or unparsable text sets the number to 0, e.g. 'abc' gives 0 and '42' gives
                ' 42; TryParse alone already yields 0 on failure.
                If String.IsNullOrEmpty(value) Then
                    num = 0
                End If
                If Not Integer.TryParse(value, num) Then
                    num = 0
                End If
                If Not Object.Equals(_NumTitre, num) Then
                    MyBase.OnPropertyChanging(New String() {"NumeroTitre", "LibelleNumeroTitre", "LibelleNumeroTitreComplet"})
                    _NumTitre = num
                    MyBase.OnPropertyChanged(New String() {"NumeroTitre", "LibelleNumeroTitre", "LibelleNumeroTitreComplet"})
                End If
            End Set
        End Property

        Public Shadows ReadOnly Property LibelleNumeroTitreComplet As String
            Get
                Dim libelle As String = LibelleNumeroTitre
                ' Example: number 42 and year 2023 give the number label, ' - ' and the four-digit
                ' year; with number 0 and a year the result starts with ' - '. NewIdTitre uses
                ' this string as the collection's title key.
                If _AnneeTitre IsNot Nothing Then
                    Return libelle & " - " & _AnneeTitre.Notation4Chiffres
                End If
                Return libelle
            End Get
        End Property

        Public Shadows Property AnneeTitre As Annee
            Get
                Return _AnneeTitre
            End Get
            Set(value As Annee)
                If Not Object.Equals(_AnneeTitre, value) Then
                    MyBase.OnPropertyChanging(New String() {"AnneeTitre", "CodeAnneeTitre", "LibelleAnneeTitre"})
                    _AnneeTitre = value
                    MyBase.OnPropertyChanged(New String() {"AnneeTitre", "CodeAnneeTitre", "LibelleAnneeTitre"})
                End If
            End Set
        End Property

        Public ReadOnly Property LibelleAnneeTitre As String
            Get
                If _AnneeTitre IsNot Nothing Then
                    Return _AnneeTitre.Notation4Chiffres
                End If
                Return String.Empty
            End Get
        End Property

        Public Property CodeAnneeTitre As String
            Get
                If _AnneeTitre IsNot Nothing Then
                    Return _AnneeTitre.Notation2Chiffres
                End If
                Return String.Empty
            End Get
            Set(value As String)
                ' Compares with the current two-digit code, so setting the same code keeps the
                ' existing Annee instance and raises no notifications.
                If Not Object.Equals(CodeAnneeTitre, value) Then
                    AnneeTitre = New Annee(value)
                End If
            End Set
        End Property

        Public ReadOnly Property SaveAction As ActionFactureTitreMuse
            Get
                Dim action As ActionFactureTitreMuse
                ' Three cases: all three fields cleared means detach if the base had a title; all
                ' three filled means attach, modify or replace against the base; any partial state
                ' does nothing.
                If _DtTitre = Date.MinValue And _AnneeTitre Is Nothing And _NumTitre = 0 Then
                    If MyBase.HasTitre Then
                        action = ActionFactureTitreMuse.DetacherTitreMuse
                    Else
                        action = ActionFactureTitreMuse.RienFaire
                    End If
                ElseIf _DtTitre <> Date.MinValue And _AnneeTitre IsNot Nothing And _NumTitre > 0 Then
                    If MyBase.HasTitre Then
                        ' Example: base title 42/2023 dated 01/02: changing only the date to 05/02
                        ' gives ModifierTitreMuse, changing the number to 43 or the year gives
                        ' RemplacerTitreMuse.
                        If _DtTitre <> MyBase.DateTitre Or _AnneeTitre <> MyBase.AnneeTitre Or Not _NumTitre = MyBase.NumeroTitre Then
                            If _AnneeTitre = MyBase.AnneeTitre And _NumTitre = MyBase.NumeroTitre Then
                                action = ActionFactureTitreMuse.ModifierTitreMuse
                            Else
                                action = ActionFactureTitreMuse.RemplacerTitreMuse
                            End If
                        Else
                            action = ActionFactureTitreMuse.RienFaire
                        End If
                    Else
                        action = ActionFactureTitreMuse.RattacherTitreMuse
                    End If
                Else
                    action = ActionFactureTitreMuse.RienFaire
                End If
                Return action
            End Get
        End Property

        ''' <summary>
        ''' Label of the title as loaded in the base, used by the collection as the key of the title
        ''' the invoice leaves.
        ''' </summary>
        Public ReadOnly Property PreviousIdTitre As String
            Get
                Return MyBase.LibelleNumeroTitreComplet
            End Get
        End Property

        ''' <summary>
        ''' Label of the edited title, the key under which the collection attaches the invoice.
        ''' </summary>
        Public ReadOnly Property NewIdTitre As String
            Get
                Return LibelleNumeroTitreComplet
            End Get
        End Property

        Public Function FillTitre() As Boolean
            Throw New NotImplementedException("Le remplissage des titres n'est pas encore fonctionnel depuis la mise en place de QUALIAC.")
        End Function
    End Class
End Namespace
