' Stores one record's fields as auto-implemented properties implementing IEdi, without any logic.
Imports GallaTor.Core

Namespace Lordaren.Belterex.Data.GlobalModel
Public Class Edi
    Implements IEdi

    Public Sub New()
    End Sub

    Public Property Cheptel As String Implements IEdi.Cheptel

    Public Property DateEdit As Date Implements IEdi.DateEdit

    ''' <summary>
    ''' The page and bovine counts use Short, so values above 32,767 cannot be stored.
    ''' </summary>
    Public Property NombrePages As Short Implements IEdi.NombrePages

    Public Property TypDoc As String Implements IEdi.TypDoc

    Public Property PremFolio As Short Implements IEdi.PremFolio

    Public Property NombreBovValid As Short Implements IEdi.NombreBovValid

    Public Property NombreBovAValid As Short Implements IEdi.NombreBovAValid

    ''' <summary>
    ''' DateDebPer and DateFinPer are set independently, nothing here enforces their order, and
    ''' unset ones read as Date.MinValue.
    ''' </summary>
    Public Property DateDebPer As Date Implements IEdi.DateDebPer

    Public Property DateFinPer As Date Implements IEdi.DateFinPer
End Class
End Namespace
