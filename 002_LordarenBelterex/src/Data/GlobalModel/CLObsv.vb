' Holds one observation record as plain auto-implemented properties that satisfy ICLObsv, with no
' logic or validation between them.
Imports GallaTor.Core

Namespace Lordaren.Belterex.Data.GlobalModel
Public Class CLObsv
    Implements ICLObsv

    ''' <summary>
    ''' The empty constructor leaves strings as Nothing, the Short fields at 0 and both dates at
    ''' Date.MinValue, so callers must set what they need.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Property DatePassUL As Date Implements ICLObsv.DatePassUL

    Public Property Bovin As String Implements ICLObsv.Bovin

    Public Property CauseAbsTaux As String Implements ICLObsv.CauseAbsTaux

    Public Property EtatFecObs As String Implements ICLObsv.EtatFecObs

    ''' <summary>
    ''' The Short properties only hold -32,768 to 32,767, so converting a value such as 40000 into
    ''' one raises OverflowException under VB's default overflow checks.
    ''' </summary>
    Public Property NumLact As Short Implements ICLObsv.NumLact

    Public Property Lai24H As Short Implements ICLObsv.Lai24H

    Public Property TB As Short Implements ICLObsv.TB

    Public Property TP As Short Implements ICLObsv.TP

    Public Property TA As Short Implements ICLObsv.TA

    Public Property Cellule As Short Implements ICLObsv.Cellule

    Public Property Uree As Short Implements ICLObsv.Uree

    Public Property DateAnaEch As Date Implements ICLObsv.DateAnaEch

    Public Property UL As String Implements ICLObsv.UL

    Public Property Race As String Implements ICLObsv.Race

    Public Property Cheptel As String Implements ICLObsv.Cheptel

    Public Property Departement As String Implements ICLObsv.Departement
End Class
End Namespace
