Namespace GallaTor.UI.Core

    ''' <summary>
    ''' Asks the user interface for the printer to print on. The screen shows its dialog and gives
    ''' the answer back through <see cref="SetReponse"/>; the printing is cancelled when the user
    ''' cancels. The printing then counts its progress from <see cref="InitialisePrintProgressHandling"/>.
    ''' </summary>
    Public Class ChoosePrinterEventArgs
        Inherits EventArgs

        Private _CancelPrint As Boolean
        Private _NewPrinter As String = String.Empty
        Private _OldPrinter As String = String.Empty
        Private _NombreElements As Integer
        Private _NombreElementsImprimes As Integer

        ''' <summary>Whether the user cancelled the printing.</summary>
        Public ReadOnly Property CancelPrint As Boolean
            Get
                Return _CancelPrint
            End Get
        End Property

        ''' <summary>Printer chosen by the user.</summary>
        Public ReadOnly Property NewPrinter As String
            Get
                Return _NewPrinter
            End Get
        End Property

        ''' <summary>Printer in use before the choice.</summary>
        Public ReadOnly Property OldPrinter As String
            Get
                Return _OldPrinter
            End Get
        End Property

        ''' <summary>Takes the answer of the printer dialog.</summary>
        Public Sub SetReponse(ByVal reponse As IUserChoosePrinter)
            If reponse Is Nothing Then Throw New ArgumentNullException("reponse")
            _CancelPrint = reponse.CancelPrint
            _NewPrinter = reponse.NewPrinter
            _OldPrinter = reponse.OldPrinter
        End Sub

        ''' <summary>Number of elements to print.</summary>
        Public ReadOnly Property NombreElements As Integer
            Get
                Return _NombreElements
            End Get
        End Property

        ''' <summary>Number of elements printed so far.</summary>
        Public ReadOnly Property NombreElementsImprimes As Integer
            Get
                Return _NombreElementsImprimes
            End Get
        End Property

        ''' <summary>Starts counting the progress of a printing of <paramref name="nombreElements"/> elements.</summary>
        Public Sub InitialisePrintProgressHandling(ByVal nombreElements As Integer)
            _NombreElements = nombreElements
            _NombreElementsImprimes = 0
        End Sub

        ''' <summary>Counts one more element printed.</summary>
        Public Sub ElementImprime()
            _NombreElementsImprimes += 1
        End Sub

    End Class

End Namespace
