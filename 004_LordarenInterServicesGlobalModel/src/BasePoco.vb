''' <summary>
''' Abstract base exposing to subclasses three shared read-only properties, each returning a fixed
''' one-letter mode string: "I", "U" or "D".
''' </summary>
Public MustInherit Class BasePoco

#Region "Constantes"

    Protected Shared ReadOnly Property ModeInsert As String
        Get
            Return "I"
        End Get
    End Property

    Protected Shared ReadOnly Property ModeUpdate As String
        Get
            Return "U"
        End Get
    End Property

    Protected Shared ReadOnly Property ModeDelete As String
        Get
            Return "D"
        End Get
    End Property

#End Region


End Class
