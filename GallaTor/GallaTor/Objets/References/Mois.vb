Imports System.Globalization

Namespace GallaTor.Objets.References

    ''' <summary>
    ''' A calendar month of a given year. Immutable; written "03/2015".
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class Mois

        Private ReadOnly _Annee As Integer
        Private ReadOnly _Mois As Integer

#Region " Constructeurs "

        ''' <summary>The month <paramref name="mois"/> (1 to 12) of the year <paramref name="annee"/>.</summary>
        Public Sub New(ByVal annee As Integer, ByVal mois As Integer)
            If mois < 1 OrElse mois > 12 Then Throw New ArgumentOutOfRangeException("mois", mois, "Le mois doit être compris entre 1 et 12.")
            _Annee = New Annee(annee).AnneeNumber
            _Mois = mois
        End Sub

        ''' <summary>The month of the given date.</summary>
        Public Sub New(ByVal dt As Date)
            Me.New(dt.Year, dt.Month)
        End Sub

#End Region

#Region " Propriétés "

        Public ReadOnly Property Annee() As Annee
            Get
                Return New Annee(_Annee)
            End Get
        End Property

        Public ReadOnly Property NumeroMois() As NomMois
            Get
                Return CType(_Mois, NomMois)
            End Get
        End Property

        Public ReadOnly Property PremierJour() As Date
            Get
                Return New Date(_Annee, _Mois, 1)
            End Get
        End Property

        ''' <summary>Last day of the month (date only).</summary>
        Public ReadOnly Property DernierJour() As Date
            Get
                Return New Date(_Annee, _Mois, Date.DaysInMonth(_Annee, _Mois))
            End Get
        End Property

        ''' <summary>
        ''' Working days: Monday to Friday, French public holidays excluded. For example, May 2015
        ''' has 21 weekdays of which 1, 8 and 14 May (Ascension) and 25 May (Whit Monday) are
        ''' holidays: 17.
        ''' </summary>
        Public ReadOnly Property NombreJoursOuvres() As Integer
            Get
                Dim nb As Integer = 0
                For jour As Integer = 1 To Date.DaysInMonth(_Annee, _Mois)
                    Dim dt As New Date(_Annee, _Mois, jour)
                    If dt.DayOfWeek <> DayOfWeek.Saturday AndAlso dt.DayOfWeek <> DayOfWeek.Sunday AndAlso Not EstJourFerie(dt) Then nb += 1
                Next
                Return nb
            End Get
        End Property

        ''' <summary>Whether the month is over, is the current month, or is still to come.</summary>
        Public ReadOnly Property Situation() As SituationTemporelle
            Get
                Dim courant As Date = New Date(Date.Today.Year, Date.Today.Month, 1)
                If PremierJour < courant Then Return SituationTemporelle.Passee
                If PremierJour > courant Then Return SituationTemporelle.Future
                Return SituationTemporelle.Courant
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>"03/2015".</summary>
        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "{0:00}/{1:0000}", _Mois, _Annee)
        End Function

        ''' <summary>French public holidays: the fixed ones, Easter Monday, Ascension and Whit Monday.</summary>
        Private Shared Function EstJourFerie(ByVal dt As Date) As Boolean
            Select Case dt.Month * 100 + dt.Day
                Case 101, 501, 508, 714, 815, 1101, 1111, 1225
                    Return True
            End Select
            Dim paques As Date = DimanchePaques(dt.Year)
            Return dt = paques.AddDays(1) OrElse dt = paques.AddDays(39) OrElse dt = paques.AddDays(50)
        End Function

        ''' <summary>Easter Sunday of the Gregorian calendar (Meeus/Jones/Butcher).</summary>
        Private Shared Function DimanchePaques(ByVal annee As Integer) As Date
            Dim a As Integer = annee Mod 19
            Dim b As Integer = annee \ 100
            Dim c As Integer = annee Mod 100
            Dim d As Integer = b \ 4
            Dim e As Integer = b Mod 4
            Dim f As Integer = (b + 8) \ 25
            Dim g As Integer = (b - f + 1) \ 3
            Dim h As Integer = (19 * a + b - d - g + 15) Mod 30
            Dim i As Integer = c \ 4
            Dim k As Integer = c Mod 4
            Dim l As Integer = (32 + 2 * e + 2 * i - h - k) Mod 7
            Dim m As Integer = (a + 11 * h + 22 * l) \ 451
            Dim mois As Integer = (h + l - 7 * m + 114) \ 31
            Dim jour As Integer = ((h + l - 7 * m + 114) Mod 31) + 1
            Return New Date(annee, mois, jour)
        End Function

#End Region

    End Class

End Namespace
