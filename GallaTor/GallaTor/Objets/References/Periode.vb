Namespace GallaTor.Objets.References

    ''' <summary>
    ''' A span of days from <see cref="PremierJour"/> to <see cref="DernierJour"/>, both included
    ''' (for example a campaign year for a livestock report).
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class Periode

        Private ReadOnly _PremierJour As Date
        Private ReadOnly _DernierJour As Date

        ''' <summary>The days from <paramref name="premierJour"/> to <paramref name="dernierJour"/>; the times of day are dropped.</summary>
        Public Sub New(ByVal premierJour As Date, ByVal dernierJour As Date)
            _PremierJour = premierJour.Date
            _DernierJour = dernierJour.Date
        End Sub

        Public ReadOnly Property PremierJour() As Date
            Get
                Return _PremierJour
            End Get
        End Property

        Public ReadOnly Property DernierJour() As Date
            Get
                Return _DernierJour
            End Get
        End Property

    End Class

End Namespace
