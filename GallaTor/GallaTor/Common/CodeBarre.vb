Imports System.Text

Namespace GallaTor.Common

    ''' <summary>
    ''' Texts written with a Code 128 barcode font.
    ''' </summary>
    Public NotInheritable Class CodeBarre

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The text to write with a Code 128 font (code set B, characters 32 to 126): the start
        ''' character, the text, the check character (start value 104 plus each value times its
        ''' position, modulo 103) and the stop character. Values 0 to 94 are written as characters 32
        ''' to 126, values 95 to 106 as characters 195 to 206 (as the usual Code 128 fonts map them).
        ''' </summary>
        Public Shared Function ChaineVersCodeBarre128(ByVal chaine As String) As String
            If String.IsNullOrEmpty(chaine) Then Return String.Empty
            Const StartB As Integer = 104
            Const StopValue As Integer = 106
            Dim somme As Integer = StartB
            Dim sb As New StringBuilder(chaine.Length + 3)
            sb.Append(ValeurVersCaractere(StartB))
            For i As Integer = 0 To chaine.Length - 1
                Dim code As Integer = AscW(chaine(i))
                If code < 32 OrElse code > 126 Then Throw New ArgumentException("Le texte ne peut être écrit en code 128 B : caractère non imprimable.", "chaine")
                Dim valeur As Integer = code - 32
                somme += valeur * (i + 1)
                sb.Append(chaine(i))
            Next
            sb.Append(ValeurVersCaractere(somme Mod 103))
            sb.Append(ValeurVersCaractere(StopValue))
            Return sb.ToString()
        End Function

        Private Shared Function ValeurVersCaractere(ByVal valeur As Integer) As Char
            Return If(valeur < 95, ChrW(valeur + 32), ChrW(valeur + 100))
        End Function

    End Class

End Namespace
