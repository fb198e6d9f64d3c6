Imports System.Globalization

Namespace GallaTor.Objets.References

    ''' <summary>
    ''' An ISO 8601 week (Monday to Sunday; week 1 holds the 4th of January), written "2015-W07".
    ''' Immutable; weeks sort by year, then number.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class Semaine
        Implements IComparable(Of Semaine), IComparable

        Private ReadOnly _Annee As Integer
        Private ReadOnly _Semaine As Integer

        ''' <summary>A week in ISO notation, "2015-W07".</summary>
        Public Sub New(ByVal notationIso As String)
            If notationIso Is Nothing Then Throw New ArgumentNullException("notationIso")
            Dim parts() As String = notationIso.Trim().ToUpperInvariant().Split(New String() {"-W"}, StringSplitOptions.None)
            If parts.Length <> 2 OrElse Not Integer.TryParse(parts(0), NumberStyles.None, CultureInfo.InvariantCulture, _Annee) _
               OrElse Not Integer.TryParse(parts(1), NumberStyles.None, CultureInfo.InvariantCulture, _Semaine) _
               OrElse _Annee < 1 OrElse _Semaine < 1 OrElse _Semaine > 53 Then
                Throw New FormatException(String.Format(CultureInfo.InvariantCulture, "'{0}' n'est pas une semaine ISO valide (AAAA-Wnn).", notationIso))
            End If
        End Sub

        Public ReadOnly Property NumeroAnnee() As Integer
            Get
                Return _Annee
            End Get
        End Property

        Public ReadOnly Property NumeroSemaine() As Integer
            Get
                Return _Semaine
            End Get
        End Property

        ''' <summary>"2015-W07".</summary>
        Public ReadOnly Property NotationISO() As String
            Get
                Return String.Format(CultureInfo.InvariantCulture, "{0:0000}-W{1:00}", _Annee, _Semaine)
            End Get
        End Property

        ''' <summary>Monday of the week.</summary>
        Public ReadOnly Property PremierJour() As Date
            Get
                Dim quatreJanvier As New Date(_Annee, 1, 4)
                Dim lundiSemaine1 As Date = quatreJanvier.AddDays(-((CInt(quatreJanvier.DayOfWeek) + 6) Mod 7))
                Return lundiSemaine1.AddDays(7 * (_Semaine - 1))
            End Get
        End Property

        ''' <summary>
        ''' Whether one of the seven days of the week, shifted by <paramref name="decalage"/> days,
        ''' falls on the day of the month <paramref name="jour"/>.
        ''' </summary>
        Public Function ContainsDay(ByVal jour As Integer, ByVal decalage As Integer) As Boolean
            Return FindDay(jour, decalage).HasValue
        End Function

        ''' <summary>
        ''' The day of the week, shifted by <paramref name="decalage"/> days, that falls on the day
        ''' of the month <paramref name="jour"/>. For example in 2015-W07 (9 to 15 February) with no
        ''' shift, day 12 is 12/02/2015; with a shift of -2 days (7 to 13 February), day 7 is
        ''' 07/02/2015.
        ''' </summary>
        Public Function GetDay(ByVal jour As Integer, ByVal decalage As Integer) As Date
            Dim dt As Date? = FindDay(jour, decalage)
            If Not dt.HasValue Then Throw New ArgumentOutOfRangeException("jour", jour, String.Format(CultureInfo.InvariantCulture, "Le jour {0} n'est pas dans la semaine {1}.", jour, NotationISO))
            Return dt.Value
        End Function

        Private Function FindDay(ByVal jour As Integer, ByVal decalage As Integer) As Date?
            Dim debut As Date = PremierJour.AddDays(decalage)
            For i As Integer = 0 To 6
                If debut.AddDays(i).Day = jour Then Return debut.AddDays(i)
            Next
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Return NotationISO
        End Function

        Public Function CompareTo(ByVal other As Semaine) As Integer Implements IComparable(Of Semaine).CompareTo
            If other Is Nothing Then Return 1
            If _Annee <> other._Annee Then Return _Annee.CompareTo(other._Annee)
            Return _Semaine.CompareTo(other._Semaine)
        End Function

        Private Function CompareToObject(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            If obj IsNot Nothing AndAlso Not TypeOf obj Is Semaine Then Throw New ArgumentException("L'objet n'est pas une Semaine.", "obj")
            Return CompareTo(DirectCast(obj, Semaine))
        End Function

    End Class

End Namespace
