Namespace GallaTor.UI.Core

    ''' <summary>How the value of a generated grid column is shown.</summary>
    Public Enum FieldVisualType As Integer
        Text = 0
        Standard = Text
        Value = Text
        Numeric
        [Date]
        DateText
        DateTime
        CheckBox
        CheckBoxReadOnly
        Icon
        ErrorIcon
        ErrorImage
        RowStyleReadOnly
    End Enum

End Namespace
