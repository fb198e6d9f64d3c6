Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>
    ''' A date picker without caption, in the Krypton look of the suite's forms (the captioned one is
    ''' <see cref="LabeledDateSelector"/>).
    ''' </summary>
    Public Class DateSelector
        Inherits DateTimePicker

    End Class

End Namespace
