Imports System.Globalization

Namespace GallaTor.Objets.References

    ''' <summary>
    ''' A calendar year (campaign or accounting year). Immutable and compared by value; a
    ''' two-digit code such as "09" stands for 2009 ("50" to "99" for 1950 to 1999).
    ''' <see cref="SpecialAllAnnee"/> is the single "all years" value.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class Annee
        Implements IComparable(Of Annee), IComparable, IEquatable(Of Annee)

#Region " Champs "

        ''' <summary>Two-digit codes below this value are in the 2000s, the others in the 1900s.</summary>
        Private Const PivotDeuxChiffres As Integer = 50

        Private ReadOnly _Annee As Integer

        Private Shared ReadOnly _SpecialAllAnnee As New Annee()

#End Region

#Region " Constructeurs "

        ''' <summary>The "all years" value (year 0).</summary>
        Private Sub New()
            _Annee = 0
        End Sub

        ''' <summary>A year given in full (1 to 9999).</summary>
        Public Sub New(ByVal annee As Integer)
            If annee < 1 OrElse annee > 9999 Then Throw New ArgumentOutOfRangeException("annee", annee, "L'année doit être comprise entre 1 et 9999.")
            _Annee = annee
        End Sub

        ''' <summary>The year of the given date.</summary>
        Public Sub New(ByVal dt As Date)
            Me.New(dt.Year)
        End Sub

        ''' <summary>A year written with four digits ("2009") or as a two-digit code ("09").</summary>
        Public Sub New(ByVal annee As String)
            Me.New(ParseAnnee(annee))
        End Sub

        Private Shared Function ParseAnnee(ByVal annee As String) As Integer
            If annee Is Nothing Then Throw New ArgumentNullException("annee")
            Dim value As Integer
            Dim text As String = annee.Trim()
            If Not Integer.TryParse(text, NumberStyles.None, CultureInfo.InvariantCulture, value) Then
                Throw New FormatException(String.Format(CultureInfo.InvariantCulture, "'{0}' n'est pas une année valide.", annee))
            End If
            If text.Length <= 2 Then value += If(value < PivotDeuxChiffres, 2000, 1900)
            Return value
        End Function

#End Region

#Region " Propriétés partagées "

        ''' <summary>The current year.</summary>
        Public Shared ReadOnly Property CurrentAnnee() As Annee
            Get
                Return New Annee(Date.Now.Year)
            End Get
        End Property

        ''' <summary>The single "all years" instance; it can be recognised with <c>Is</c> or <c>=</c>.</summary>
        Public Shared ReadOnly Property SpecialAllAnnee() As Annee
            Get
                Return _SpecialAllAnnee
            End Get
        End Property

        ''' <summary>The years from <paramref name="anneeDebut"/> to the current year, in increasing order.</summary>
        Public Shared Function GetAnnees(ByVal anneeDebut As Integer) As AnneeCollection
            Return GetAnnees(anneeDebut, Date.Now.Year)
        End Function

        ''' <summary>The years from <paramref name="anneeDebut"/> to <paramref name="anneeFin"/> included, in increasing order (empty when the end comes first).</summary>
        Public Shared Function GetAnnees(ByVal anneeDebut As Integer, ByVal anneeFin As Integer) As AnneeCollection
            Dim col As AnneeCollection = AnneeCollection.NewInstance()
            For an As Integer = anneeDebut To anneeFin
                col.Add(New Annee(an))
            Next
            Return col
        End Function

#End Region

#Region " Propriétés "

        Public ReadOnly Property AnneeNumber() As Integer
            Get
                Return _Annee
            End Get
        End Property

        ''' <summary>"2009".</summary>
        Public ReadOnly Property Notation4Chiffres() As String
            Get
                Return _Annee.ToString("0000", CultureInfo.InvariantCulture)
            End Get
        End Property

        ''' <summary>"09".</summary>
        Public ReadOnly Property Notation2Chiffres() As String
            Get
                Return (_Annee Mod 100).ToString("00", CultureInfo.InvariantCulture)
            End Get
        End Property

        ''' <summary>1 January.</summary>
        Public ReadOnly Property PremierJour() As Date
            Get
                Return New Date(_Annee, 1, 1)
            End Get
        End Property

        ''' <summary>31 December (date only).</summary>
        Public ReadOnly Property DernierJour() As Date
            Get
                Return New Date(_Annee, 12, 31)
            End Get
        End Property

        ''' <summary>365, or 366 in a leap year.</summary>
        Public ReadOnly Property NombreJours() As Integer
            Get
                Return If(Date.IsLeapYear(_Annee), 366, 365)
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>The day <paramref name="jour"/> of the month <paramref name="mois"/> of this year.</summary>
        Public Function DonneJour(ByVal mois As Integer, ByVal jour As Integer) As Date
            Return New Date(_Annee, mois, jour)
        End Function

        ''' <summary>Last day of the month <paramref name="mois"/> (1 to 12) of this year.</summary>
        Public Function DonneDernierJourPeriode(ByVal mois As Integer) As Date
            If mois < 1 OrElse mois > 12 Then Throw New ArgumentOutOfRangeException("mois", mois, "Le mois doit être compris entre 1 et 12.")
            Return New Date(_Annee, mois, Date.DaysInMonth(_Annee, mois))
        End Function

        ''' <summary>
        ''' First day of the billing period <paramref name="periode"/> of this year: a month "01" to
        ''' "12", or two months "B1" (January-February) to "B6" (November-December).
        ''' </summary>
        Public Function DonnePremierJourPeriode(ByVal periode As String) As Date
            Return New Date(_Annee, PremierMoisPeriode(periode), 1)
        End Function

        ''' <summary>Last day of the billing period <paramref name="periode"/> ("01" to "12", "B1" to "B6") of this year.</summary>
        Public Function DonneDernierJourPeriode(ByVal periode As String) As Date
            Dim mois As Integer = PremierMoisPeriode(periode)
            If periode.StartsWith("B", StringComparison.OrdinalIgnoreCase) Then mois += 1
            Return DonneDernierJourPeriode(mois)
        End Function

        Private Shared Function PremierMoisPeriode(ByVal periode As String) As Integer
            Dim n As Integer
            If periode IsNot Nothing AndAlso periode.StartsWith("B", StringComparison.OrdinalIgnoreCase) Then
                If Integer.TryParse(periode.Substring(1), n) AndAlso n >= 1 AndAlso n <= 6 Then Return 2 * n - 1
            ElseIf Integer.TryParse(periode, n) AndAlso n >= 1 AndAlso n <= 12 Then
                Return n
            End If
            Throw New ArgumentOutOfRangeException("periode", periode, "La période doit être un mois (01 à 12) ou un bimestre (B1 à B6).")
        End Function

        ''' <summary>A copy of the year: the instance itself, since a year never changes (the "all years" value stays itself).</summary>
        Public Function Copy() As Annee
            Return Me
        End Function

        Public Overrides Function ToString() As String
            If _Annee = 0 Then Return "(Toutes)"
            Return Notation4Chiffres
        End Function

        Public Overloads Function Equals(ByVal other As Annee) As Boolean Implements IEquatable(Of Annee).Equals
            Return other IsNot Nothing AndAlso other._Annee = _Annee
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return Equals(TryCast(obj, Annee))
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return _Annee
        End Function

        ''' <summary>Nothing comes before any year.</summary>
        Public Function CompareTo(ByVal other As Annee) As Integer Implements IComparable(Of Annee).CompareTo
            If other Is Nothing Then Return 1
            Return _Annee.CompareTo(other._Annee)
        End Function

        Private Function CompareToObject(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            If obj IsNot Nothing AndAlso Not TypeOf obj Is Annee Then Throw New ArgumentException("L'objet n'est pas une Annee.", "obj")
            Return CompareTo(DirectCast(obj, Annee))
        End Function

#End Region

#Region " Opérateurs "

        ''' <summary>A year number can be used where an Annee is expected, e.g. <c>exercice &lt; 2008</c>.</summary>
        Public Shared Widening Operator CType(ByVal annee As Integer) As Annee
            Return New Annee(annee)
        End Operator

        Public Shared Operator +(ByVal an As Annee, ByVal nombre As Integer) As Annee
            Return New Annee(an._Annee + nombre)
        End Operator

        Public Shared Operator -(ByVal an As Annee, ByVal nombre As Integer) As Annee
            Return New Annee(an._Annee - nombre)
        End Operator

        Public Shared Operator =(ByVal a As Annee, ByVal b As Annee) As Boolean
            If a Is Nothing Then Return b Is Nothing
            Return a.Equals(b)
        End Operator

        Public Shared Operator <>(ByVal a As Annee, ByVal b As Annee) As Boolean
            Return Not a = b
        End Operator

        Public Shared Operator <(ByVal a As Annee, ByVal b As Annee) As Boolean
            Return Compare(a, b) < 0
        End Operator

        Public Shared Operator >(ByVal a As Annee, ByVal b As Annee) As Boolean
            Return Compare(a, b) > 0
        End Operator

        Public Shared Operator <=(ByVal a As Annee, ByVal b As Annee) As Boolean
            Return Compare(a, b) <= 0
        End Operator

        Public Shared Operator >=(ByVal a As Annee, ByVal b As Annee) As Boolean
            Return Compare(a, b) >= 0
        End Operator

        Private Shared Function Compare(ByVal a As Annee, ByVal b As Annee) As Integer
            If a Is Nothing Then Return If(b Is Nothing, 0, -1)
            Return a.CompareTo(b)
        End Function

#End Region

    End Class

End Namespace
