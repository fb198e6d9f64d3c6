Imports System.Data.Common
Imports Lordaren.Facturation.Objets

Namespace Process.Export

    Public MustInherit Class BaseExportFacture

        ''' <summary>
        ''' Splits the trimmed comment on splitChar and on line breaks, and packs the non-blank pieces
        ''' into lines of at most maxLength characters. It returns at most maxSplit lines. A null or
        ''' empty comment gives an empty queue.
        ''' </summary>
        Protected Shared Function SplitComment(tComment As String, maxLength As Integer, maxSplit As Integer, splitChar As Char) As Queue(Of String)

            Dim output As New Queue(Of String)

            If Not String.IsNullOrEmpty(tComment) Then
                tComment = tComment.Trim()
                Dim parts = tComment.Split(splitChar, ControlChars.Cr, ControlChars.Lf)
                Dim ligne As String = String.Empty

                For Each part In parts

                    If Not String.IsNullOrEmpty(part) Then
                        part = part.Trim()

                        If part.Length > 0 Then
                            ' ligne+part < maxlength ?

                            If ligne.Length > 0 AndAlso ligne.Length + 1 + part.Length > maxLength Then
                                ' Example with maxLength 10 and a space: "aa bbb cccc dd" gives
                                ' "aa bbb", because 6 + 1 + 4 = 11 is over 10. Then "cccc dd"
                                ' follows.
                                output.Enqueue(ligne)
                                ligne = String.Empty
                                ' Once maxSplit lines are queued, the remaining parts are dropped.
                                If output.Count = maxSplit Then
                                    Exit For
                                End If

                            End If

                            If ligne.Length = 0 Then
                                ligne = part
                            Else
                                ligne &= splitChar & part
                            End If

                        End If

                    End If

                Next

                ' The last partial line is kept only while the maxSplit cap is not yet reached.
                If Not ligne.Length = 0 Then
                    If output.Count < maxSplit Then
                        output.Enqueue(ligne)
                    End If
                End If

            End If


            Return output

        End Function

    End Class

End Namespace
