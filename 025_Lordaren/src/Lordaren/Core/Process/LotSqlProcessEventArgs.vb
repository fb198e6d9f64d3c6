' Carries batch progress for an SQL process event: the total number of batches and the number
' finished so far. Both values are fixed at construction.
Namespace Lordaren.Core.Process
    Public NotInheritable Class LotSqlProcessEventArgs
        Inherits EventArgs

#Region "Champs privés"

        Private _NombreTotalLots As Integer
        Private _LotsTermines As Integer

#End Region

#Region "Constructeur"

        ''' <summary>
        ''' Stores both counts as given, with no check that the finished count stays within the
        ''' total.
        ''' </summary>
        Public Sub New(ByVal nbLots As Integer, ByVal nbFinishedLot As Integer)

            _NombreTotalLots = nbLots
            _LotsTermines = nbFinishedLot

        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property NombreTotalLots() As Integer
            Get
                Return _NombreTotalLots
            End Get
        End Property

        Public ReadOnly Property LotsTermines() As Integer
            Get
                Return _LotsTermines
            End Get
        End Property

#End Region

    End Class
End Namespace
