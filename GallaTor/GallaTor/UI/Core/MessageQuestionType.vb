Namespace GallaTor.UI.Core

    ''' <summary>
    ''' Kind of question asked by <see cref="UserMessage.MessageQuestion"/>: the buttons and the
    ''' icon shown. The French names give the same buttons as their English counterparts.
    ''' </summary>
    Public Enum MessageQuestionType
        ''' <summary>Oui / Non, question icon.</summary>
        YesNo = 0
        ''' <summary>Oui / Non, question icon.</summary>
        OuiNon = 1
        ''' <summary>Oui / Non / Annuler, question icon.</summary>
        OuiNonAnnuleOuAbandonner = 2
        ''' <summary>Oui / Non, warning icon.</summary>
        Warning = 3
        ''' <summary>Oui / Non, warning icon.</summary>
        WarningYesNo = 4
        ''' <summary>Oui / Non, warning icon.</summary>
        YesNoWarning = 5
        ''' <summary>Oui / Non, error icon, "Non" being the default button.</summary>
        Important = 6
    End Enum

End Namespace
