' Turns contribution invoice data into a fixed-width text sequence of '*'-separated numeric
' fields, and reads such a sequence back with validation. A Cotisation is copied into a
' CodeBarreCotisationElements, and BuildSequenceCodeBarre formats it according to its version.
' ParseSequenceCodeBarre goes the other way: it normalises the text, has RepairCodeBarre restore
' separators, checks the length from GiveSequenceCodeBarreLength, and then splits the fields.
' Parse problems caught by these checks are returned as text in ErrorMessage rather than thrown,
' so callers test HasError before using the amounts.
Option Compare Binary
Option Explicit On
Option Infer Off
Option Strict On

Imports Lordaren.Core
Imports GallaTor.Extensions

Namespace Objets

    ''' <summary>
    ''' Holds the fields of one sequence. It is the input of BuildSequenceCodeBarre and the result
    ''' of ParseSequenceCodeBarre; a failed parse returns it with ErrorMessage set and possibly some
    ''' fields already filled.
    ''' </summary>
    Public NotInheritable Class CodeBarreCotisationElements

        ''' <summary>
        ''' An empty ErrorMessage means no error, and NonDefini makes BuildSequenceCodeBarre return
        ''' an empty string.
        ''' </summary>
        Public Sub New()
            Me.ErrorMessage = String.Empty
            Me.CodeBarreVersion = CodeBarreCotisationVersion.NonDefini
            Me.CodeTypeCotisation = 0
            Me.FactureNumeroOrdre = 0
            Me.Montant1 = Decimal.Zero
            Me.Montant2 = Decimal.Zero
            Me.Montant3 = Decimal.Zero
        End Sub

        ''' <summary>
        ''' Montant1 is the full total, Montant2 the optional part alone and Montant3 the total
        ''' without it. Only Version2 sequences carry the last two, and parsing rebuilds Montant1 as
        ''' their sum.
        ''' </summary>
        Public Sub New(ByVal cot As Cotisation)
            If (cot Is Nothing) Then Throw New ArgumentNullException("cot")

            Me.ErrorMessage = String.Empty
            Me.CodeBarreVersion = cot.CodeBarreVersion
            Me.CodeTypeCotisation = cot.CodeTypeCotisation
            Me.FactureNumeroOrdre = cot.FactureNumeroOrdre
            Me.Montant1 = cot.TotalTtc
            Me.Montant2 = cot.TotalTtcFacultatifSeul
            Me.Montant3 = cot.TotalTtcSansFacultatif
        End Sub

        Public Property ErrorMessage() As String

        Public Property CodeBarreVersion() As CodeBarreCotisationVersion

        Public Property CodeTypeCotisation() As Integer

        Public Property FactureNumeroOrdre() As Int16

        Public Property Montant1() As Decimal

        Public Property Montant2() As Decimal

        Public Property Montant3() As Decimal

        ''' <summary>
        ''' True as soon as any parse check has written a message.
        ''' </summary>
        Public ReadOnly Property HasError() As Boolean
            Get
                Return (Not String.IsNullOrEmpty(Me.ErrorMessage))
            End Get
        End Property

    End Class

    Public NotInheritable Class CodeBarreCotisationHelper

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The lengths count a two-character version tag and its '*' even for NoVersion, because
        ''' ParseSequenceCodeBarre prefixes untagged input with "V0*" before measuring; a built
        ''' NoVersion string itself is 19 characters. Unknown versions get 1, which no tagged
        ''' sequence can match, so the length check rejects them.
        ''' </summary>
        Public Shared Function GiveSequenceCodeBarreLength(ByVal vers As CodeBarreCotisationVersion) As Int32
            Select Case vers
                Case CodeBarreCotisationVersion.NoVersion : Return 22
                Case CodeBarreCotisationVersion.Version1 : Return 22
                Case CodeBarreCotisationVersion.Version2 : Return 28

                Case CodeBarreCotisationVersion.NonDefini : Return 1
                Case Else : Return 1
            End Select
        End Function

        ''' <summary>
        ''' Maps the tag text taken from the first '*' field of a sequence.
        ''' </summary>
        Private Shared Function GiveSequenceCodeBarreLength(ByVal vers As String) As Int32
            Select Case vers
                Case "V0" : Return GiveSequenceCodeBarreLength(CodeBarreCotisationVersion.NoVersion)
                Case "V1" : Return GiveSequenceCodeBarreLength(CodeBarreCotisationVersion.Version1)
                Case "V2" : Return GiveSequenceCodeBarreLength(CodeBarreCotisationVersion.Version2)

                Case Else
                    Return GiveSequenceCodeBarreLength(CodeBarreCotisationVersion.NonDefini)
            End Select
        End Function

        Public Shared Function BuildSequenceCodeBarre(elem As CodeBarreCotisationElements) As String
            If elem Is Nothing Then Throw New ArgumentNullException("elem")

            ' "N2" with the invariant culture gives two decimals and ',' grouping; removing
            ' grouping and spaces then splitting on '.' turns 1234.5 into "1,234.50", then
            ' "1234.50", then {"1234","50"}.
            Dim msplit1 As String() = elem.Montant1.ToString("N2", Globalization.CultureInfo.InvariantCulture).Replace(",", "").Replace(Char.ConvertFromUtf32(160), "").Replace(Char.ConvertFromUtf32(32), "").Split("."c)
            ' The leading "0" lets an empty part parse as zero.
            Dim m1 As Integer = Int32.Parse("0" + msplit1(0), Globalization.CultureInfo.InvariantCulture)
            Dim m2 As Integer = Int32.Parse("0" + msplit1(1), Globalization.CultureInfo.InvariantCulture)

            Dim msplit2 As String() = elem.Montant2.ToString("N2", Globalization.CultureInfo.InvariantCulture).Replace(",", "").Replace(Char.ConvertFromUtf32(160), "").Replace(Char.ConvertFromUtf32(32), "").Split("."c)
            Dim m3 As Integer = Int32.Parse("0" + msplit2(0), Globalization.CultureInfo.InvariantCulture)
            Dim m4 As Integer = Int32.Parse("0" + msplit2(1), Globalization.CultureInfo.InvariantCulture)

            Dim msplit3 As String() = elem.Montant3.ToString("N2", Globalization.CultureInfo.InvariantCulture).Replace(",", "").Replace(Char.ConvertFromUtf32(160), "").Replace(Char.ConvertFromUtf32(32), "").Split("."c)
            Dim m5 As Integer = Int32.Parse("0" + msplit3(0), Globalization.CultureInfo.InvariantCulture)
            Dim m6 As Integer = Int32.Parse("0" + msplit3(1), Globalization.CultureInfo.InvariantCulture)

            ' The D widths are minimum widths, padded with zeros to keep the positions that
            ' RepairCodeBarre relies on.
            Select Case elem.CodeBarreVersion

                Case CodeBarreCotisationVersion.NoVersion
                    ' For example type 12, order 3 and 1234.50 give "0012*00003*01234.50", with no
                    ' tag.
                    Return ("{0:D4}*{1:D5}*{2:D5}.{3:D2}".ToFormatInvariant(elem.CodeTypeCotisation, elem.FactureNumeroOrdre, m1, m2))
                Case CodeBarreCotisationVersion.Version1
                    ' The same values give "V1*0012*00003*01234.50", 22 characters.
                    Return ("V1*{0:D4}*{1:D5}*{2:D5}.{3:D2}".ToFormatInvariant(elem.CodeTypeCotisation, elem.FactureNumeroOrdre, m1, m2))
                Case CodeBarreCotisationVersion.Version2
                    ' Montant3 is written before Montant2. For example Montant3 = 250 and Montant2
                    ' = 15.75 give "V2*0012*00003*0250.00*015.75", 28 characters.
                    Return ("V2*{0:D4}*{1:D5}*{2:D4}.{3:D2}*{4:D3}.{5:D2}".ToFormatInvariant(elem.CodeTypeCotisation, elem.FactureNumeroOrdre, m5, m6, m3, m4))


                Case CodeBarreCotisationVersion.NonDefini
                    Return String.Empty
                Case Else
                    Return String.Empty
            End Select
        End Function

        ''' <summary>
        ''' Builds a fresh result on each call; the version stays NonDefini unless every field of
        ''' the chosen branch parses.
        ''' </summary>
        Public Shared Function ParseSequenceCodeBarre(seq As String) As CodeBarreCotisationElements
            Dim elemResult As New CodeBarreCotisationElements

            If seq Is Nothing Then seq = String.Empty
            Dim cleanSeq As String = seq.Trim()

            ' Untagged input is taken as NoVersion, so it gets the same layout as a V1 sequence
            ' and can share its length and repair positions.
            If (Not cleanSeq.StartsWith("V", StringComparison.Ordinal)) Then
                cleanSeq = "V0*" + cleanSeq
            End If


            ' Repair must come before the split, since it is what puts the '*' and '.' separators
            ' back.
            cleanSeq = RepairCodeBarre(cleanSeq)

            Dim codeV As String = cleanSeq.Substring(0, 2)

            Dim parts As String() = cleanSeq.Split("*"c)

            ' Appended to every error so the message shows the normalised text that was checked.
            Dim strContextInfo As String = Environment.NewLine + "Séquence lue : " + cleanSeq

            ' The expected length comes from the first field. For example "V1*0012*00003*01234.50"
            ' has 22 characters and passes, while a field like "V3" expects 1 and fails here.
            If (cleanSeq.Length <> GiveSequenceCodeBarreLength(parts(0))) Then
                elemResult.ErrorMessage = "La séquence de ce code barre de version '{0}' saisi n'a pas la longueur requise ({1}).".ToFormatInvariant(codeV, GiveSequenceCodeBarreLength(codeV))
                elemResult.ErrorMessage = elemResult.ErrorMessage + strContextInfo
                Return elemResult
            End If

            Select Case codeV

                Case "V0"
                    If (cleanSeq.Length <> 22) Then
                        elemResult.ErrorMessage = "La séquence de ce code barre de version 'V0' saisi n'a pas la longueur requise (22)." + strContextInfo
                        Return elemResult
                    End If
                    If (parts.Length <> 4) Then
                        elemResult.ErrorMessage = "Le code barre saisi n'est pas structuré correctement." + strContextInfo
                        Return elemResult
                    End If
                    ' TryParse writes zero into the field when it fails, so a failed result can
                    ' hold zeros as well as values from earlier fields.
                    If (Not Int32.TryParse(parts(1), elemResult.CodeTypeCotisation)) Then
                        elemResult.ErrorMessage = "La première sous-valeur du code barre saisi n'est pas valide." + strContextInfo
                        Return elemResult
                    End If
                    If (Not Int16.TryParse(parts(2), elemResult.FactureNumeroOrdre)) Then
                        elemResult.ErrorMessage = "La seconde sous-valeur du code barre saisi n'est pas valide." + strContextInfo
                        Return elemResult
                    End If
                    ' The '.' is swapped for ',' before Decimal.TryParse, which takes the current
                    ' culture, so the amount is read with a comma as decimal separator.
                    If (Not Decimal.TryParse(parts(3).Replace(".", ","), elemResult.Montant1)) Then
                        elemResult.ErrorMessage = "La troisième sous-valeur du code barre saisi n'est pas valide." + strContextInfo
                        Return elemResult
                    End If
                    ' V0 and V1 carry a single amount, so there is no optional part and the amount
                    ' without it equals the total.
                    elemResult.Montant2 = Decimal.Zero
                    elemResult.Montant3 = elemResult.Montant1
                    elemResult.CodeBarreVersion = CodeBarreCotisationVersion.NoVersion

                Case "V1"
                    If (parts.Length <> 4) Then
                        elemResult.ErrorMessage = "Le code barre saisi n'est pas structuré correctement." + strContextInfo
                        Return elemResult
                    End If
                    If (Not Int32.TryParse(parts(1), elemResult.CodeTypeCotisation)) Then
                        elemResult.ErrorMessage = "La seconde sous-valeur du code barre saisi n'est pas valide." + strContextInfo
                        Return elemResult
                    End If
                    If (Not Int16.TryParse(parts(2), elemResult.FactureNumeroOrdre)) Then
                        elemResult.ErrorMessage = "La troisième sous-valeur du code barre saisi n'est pas valide." + strContextInfo
                        Return elemResult
                    End If
                    If (Not Decimal.TryParse(parts(3).Replace(".", ","), elemResult.Montant1)) Then
                        elemResult.ErrorMessage = "La quatrième sous-valeur du code barre saisi n'est pas valide." + strContextInfo
                        Return elemResult
                    End If
                    elemResult.Montant2 = Decimal.Zero
                    elemResult.Montant3 = elemResult.Montant1
                    elemResult.CodeBarreVersion = CodeBarreCotisationVersion.Version1

                ' Field order mirrors the V2 branch of BuildSequenceCodeBarre: the amount without
                ' the optional part comes fourth and the optional part fifth.
                Case "V2"
                    If (parts.Length <> 5) Then
                        elemResult.ErrorMessage = "Le code barre saisi n'est pas structuré correctement." + strContextInfo
                        Return elemResult
                    End If
                    If (Not Int32.TryParse(parts(1), elemResult.CodeTypeCotisation)) Then
                        elemResult.ErrorMessage = "La seconde sous-valeur du code barre saisi n'est pas valide." + strContextInfo
                        Return elemResult
                    End If
                    If (Not Int16.TryParse(parts(2), elemResult.FactureNumeroOrdre)) Then
                        elemResult.ErrorMessage = "La troisième sous-valeur du code barre saisi n'est pas valide." + strContextInfo
                        Return elemResult
                    End If
                    If (Not Decimal.TryParse(parts(3).Replace(".", ","), elemResult.Montant3)) Then
                        elemResult.ErrorMessage = "La quatrième sous-valeur du code barre saisi n'est pas valide." + strContextInfo
                        Return elemResult
                    End If
                    If (Not Decimal.TryParse(parts(4).Replace(".", ","), elemResult.Montant2)) Then
                        elemResult.ErrorMessage = "La cinquième sous-valeur du code barre saisi n'est pas valide." + strContextInfo
                        Return elemResult
                    End If
                    ' For example 250.00 + 15.75 gives Montant1 = 265.75, matching the TotalTtc
                    ' that the constructor would copy.
                    elemResult.Montant1 = elemResult.Montant2 + elemResult.Montant3
                    ' Set last, so only a fully parsed V2 sequence reports Version2.
                    elemResult.CodeBarreVersion = CodeBarreCotisationVersion.Version2


                Case Else
                    elemResult.ErrorMessage = "Le parseur de code barre ne prend pas en charge pas la version {0}.".ToFormatInvariant(System.Enum.GetName(GetType(CodeBarreCotisationVersion), codeV))
                    elemResult.ErrorMessage = elemResult.ErrorMessage + strContextInfo
            End Select

            Return elemResult
        End Function


        ''' <summary>
        ''' Overwrites the fixed separator positions when the text lacks a '*' or a '.', and only
        ''' when the length fits the version exactly. Whatever character sits at those positions is
        ''' replaced.
        ''' </summary>
        Private Shared Function RepairCodeBarre(seq As String) As String
            ' Untagged input already has '*' from the "V0*" prefix, so for it only a missing '.'
            ' leads to repair.
            If (seq.Contains("*") And seq.Contains(".")) Then
                Return seq
            End If

            Dim codeV As String = seq.Substring(0, 2)
            Dim cleanSeq As String = seq
            Dim seqLen As Int32 = cleanSeq.Length

            Dim chars() As Char = cleanSeq.ToCharArray()

            Select Case codeV

                Case "V0"
                    ' In the 22-character layout "V0*dddd*ddddd*ddddd.dd", the separators sit at
                    ' indexes 2, 7, 13 and 19.
                    If ((codeV = "V0") And (seqLen = GiveSequenceCodeBarreLength(CodeBarreCotisationVersion.NoVersion))) Then
                        chars(2) = "*"c
                        chars(7) = "*"c
                        chars(13) = "*"c
                        chars(19) = "."c
                        Return New String(chars)
                    End If

                Case "V1"
                    If ((codeV = "V1") And (seqLen = GiveSequenceCodeBarreLength(CodeBarreCotisationVersion.Version1))) Then
                        chars(2) = "*"c
                        chars(7) = "*"c
                        chars(13) = "*"c
                        chars(19) = "."c
                        Return New String(chars)
                    End If

                Case "V2"
                    ' In the 28-character layout "V2*dddd*ddddd*dddd.dd*ddd.dd", the separators
                    ' sit at indexes 2, 7, 13, 18, 21 and 25.
                    If ((codeV = "V2") And (seqLen = GiveSequenceCodeBarreLength(CodeBarreCotisationVersion.Version2))) Then
                        chars(2) = "*"c
                        chars(7) = "*"c
                        chars(13) = "*"c
                        chars(18) = "."c
                        chars(21) = "*"c
                        chars(25) = "."c
                        Return New String(chars)
                    End If

                Case Else
                    Return seq
            End Select

            ' On a length mismatch the text is returned unchanged, and the length check in
            ' ParseSequenceCodeBarre then rejects it.
            Return seq
        End Function

    End Class

End Namespace
