' Holds one record's fields as auto-implemented properties implementing IEcb, with no behaviour of
' its own.
Imports GallaTor.Core

Namespace Lordaren.Belterex.Data.GlobalModel
Public Class Ecb
    Implements IEcb

    Public Sub New()
    End Sub

    Public Property PaysCheptel As String Implements IEcb.PaysCheptel

    Public Property Cheptel As String Implements IEcb.Cheptel

    Public Property TDDebCon As Date Implements IEcb.TDDebCon

    Public Property CodeRace As String Implements IEcb.CodeRace

    Public Property TypeContrat As String Implements IEcb.TypeContrat

    Public Property CodeCps As String Implements IEcb.CodeCps

    Public Property TypeProg As String Implements IEcb.TypeProg

    Public Property CodeFinContrat As String Implements IEcb.CodeFinContrat

    ''' <summary>
    ''' TDFinCon is a non-nullable Date, so a missing end stays at Date.MinValue, and nothing checks
    ''' that it falls after TDDebCon.
    ''' </summary>
    Public Property TDFinCon As Date Implements IEcb.TDFinCon
End Class
End Namespace
