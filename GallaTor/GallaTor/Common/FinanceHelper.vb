Imports System.Globalization
Imports System.Text

Namespace GallaTor.Common

    ''' <summary>
    ''' French bank account numbers: the key of a RIB (relevé d'identité bancaire) and its IBAN.
    ''' </summary>
    Public NotInheritable Class FinanceHelper

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True when <paramref name="cle"/> is the key of the RIB: 97 - ((89 x bank + 15 x branch +
        ''' 3 x account) mod 97), the letters of the account counting as digits (A, J = 1; B, K, S = 2 ...).
        ''' </summary>
        Public Shared Function CheckRib(ByVal codeBanque As String, ByVal codeGuichet As String, ByVal numCompte As String, ByVal cleRib As String) As Boolean
            Dim banque, guichet, compte As Long
            Dim cle As Integer
            If Not Long.TryParse(RibDigits(codeBanque), banque) OrElse Not Long.TryParse(RibDigits(codeGuichet), guichet) OrElse
               Not Long.TryParse(RibDigits(numCompte), compte) OrElse Not Integer.TryParse(cleRib, cle) Then
                Return False
            End If
            Dim reste As Long = (89 * (banque Mod 97) + 15 * (guichet Mod 97) + 3 * (compte Mod 97)) Mod 97
            Return 97 - reste = cle
        End Function

        ''' <summary>
        ''' The French IBAN of the RIB: "FR", its two check digits (98 - the rest of the division by 97
        ''' of the account followed by "FR00", letters counting 10 to 35), then the RIB. Throws
        ''' InvalidOperationException when a part has not its length (5, 5, 11, 2) or holds other
        ''' characters than letters and digits.
        ''' </summary>
        Public Shared Function ConvertirRibVersIban(ByVal codeBanque As String, ByVal codeGuichet As String, ByVal numCompte As String, ByVal cleRib As String) As String
            Dim bban As String = String.Concat(codeBanque, codeGuichet, numCompte, cleRib).ToUpperInvariant()
            If codeBanque Is Nothing OrElse codeBanque.Length <> 5 OrElse codeGuichet Is Nothing OrElse codeGuichet.Length <> 5 OrElse
               numCompte Is Nothing OrElse numCompte.Length <> 11 OrElse cleRib Is Nothing OrElse cleRib.Length <> 2 OrElse
               Not bban.All(Function(c) Char.IsDigit(c) OrElse (c >= "A"c AndAlso c <= "Z"c)) Then
                Throw New InvalidOperationException(String.Format(CultureInfo.CurrentCulture, "Le RIB <{0}> ne peut pas être converti en IBAN.", bban))
            End If
            Dim reste As Integer = 0
            For Each c As Char In bban & "FR00"
                Dim valeur As String = If(Char.IsDigit(c), c.ToString(), (AscW(c) - AscW("A"c) + 10).ToString(CultureInfo.InvariantCulture))
                For Each chiffre As Char In valeur
                    reste = (reste * 10 + (AscW(chiffre) - AscW("0"c))) Mod 97
                Next
            Next
            Return "FR" & (98 - reste).ToString("00", CultureInfo.InvariantCulture) & bban
        End Function

        ''' <summary>The part of a RIB with its letters written as digits (A, J = 1; B, K, S = 2 ...).</summary>
        Private Shared Function RibDigits(ByVal value As String) As String
            If value Is Nothing Then Return String.Empty
            Dim sb As New StringBuilder(value.Length)
            For Each c As Char In value.ToUpperInvariant()
                Select Case c
                    Case "A"c, "J"c : sb.Append("1"c)
                    Case "B"c, "K"c, "S"c : sb.Append("2"c)
                    Case "C"c, "L"c, "T"c : sb.Append("3"c)
                    Case "D"c, "M"c, "U"c : sb.Append("4"c)
                    Case "E"c, "N"c, "V"c : sb.Append("5"c)
                    Case "F"c, "O"c, "W"c : sb.Append("6"c)
                    Case "G"c, "P"c, "X"c : sb.Append("7"c)
                    Case "H"c, "Q"c, "Y"c : sb.Append("8"c)
                    Case "I"c, "R"c, "Z"c : sb.Append("9"c)
                    Case Else : sb.Append(c)
                End Select
            Next
            Return sb.ToString()
        End Function

    End Class

End Namespace
