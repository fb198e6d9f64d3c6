' Styles the cells of a grid that lists ControleLaitierQuarelia rows, one cell per call, and adds
' no grid behaviour of its own. The column name picks a rule. Every listed column except the two
' billed-type columns sets an alignment. Three colours mark problems. A light salmon background
' marks a missing or zero value, red text marks a billed value that differs from its computed
' counterpart, and a plain red background marks SansPesee or a robot sampler rental mismatch.
' Nothing else in the row is touched, so each call depends only on that cell's column and row
' object.
Imports Lordaren.Facturation.Objets.Extractions.Quarelia
Imports Lordaren.Facturation.Objets.Extractions
Imports System.Drawing
Imports System.Windows.Forms
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets.Extractions.Belterex
Imports GallaTor.Winforms.Krypton.Controls

Public Class ControleLaitierQuareliaWinformsExtractor
    Inherits ControleLaitierQuareliaExtractor
    Implements IWinformsCommandeExtractor

#Region "Méthodes"

    ''' <summary>
    ''' The grid calls this once for each cell it formats. columnName decides which rule applies,
    ''' and value must be the row's ControleLaitierQuarelia object.
    ''' </summary>
    Public Sub CellFormatting(datagrid As GallaTor.Winforms.Krypton.Controls.DataGridView, columnName As String, value As Object, e As DataGridViewCellFormattingEventArgs) Implements IWinformsCommandeExtractor.CellFormatting

        ' A Nothing value returns before e is checked, so a missing e raises ArgumentNullException
        ' only when a row object is present.
        If value IsNot Nothing Then

            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If

            ' Any value that is not a ControleLaitierQuarelia makes DirectCast throw
            ' InvalidCastException.
            Dim leControle As ControleLaitierQuarelia = DirectCast(value, Objets.Extractions.Quarelia.ControleLaitierQuarelia)

            ' Any column not matched below keeps the grid's default style.
            Select Case columnName

                Case "col_LibelleDatePassage1", "col_LibelleDatePassage2", "col_LibelleDatePassage3"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "col_LibelleNombreVPPassage1"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ' This compares the label text, not a number, so only the exact string "0" is
                    ' flagged. The same check is repeated for passages 2 and 3.
                    If leControle.LibelleNombreVPPassage1 = "0" Then
                        e.CellStyle.BackColor = Color.LightSalmon
                    End If

                Case "col_ContratPassage1"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ' The flag needs both an undefined protocol and a passage that has data, so an
                    ' empty passage with no protocol stays unhighlighted. And evaluates both
                    ' operands, unlike AndAlso.
                    If leControle.ProtocolePassage1 = TypageProtocolePeseeCL.NonDefini And Not leControle.IsEmptyPassage1 Then
                        e.CellStyle.BackColor = Color.LightSalmon
                    End If

                Case "col_LibelleNombreVPPassage2"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    If leControle.LibelleNombreVPPassage2 = "0" Then
                        e.CellStyle.BackColor = Color.LightSalmon
                    End If

                Case "col_ContratPassage2"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    If leControle.ProtocolePassage2 = TypageProtocolePeseeCL.NonDefini And Not leControle.IsEmptyPassage2 Then
                        e.CellStyle.BackColor = Color.LightSalmon
                    End If

                Case "col_LibelleNombreVPPassage3"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    If leControle.LibelleNombreVPPassage3 = "0" Then
                        e.CellStyle.BackColor = Color.LightSalmon
                    End If

                Case "col_ContratPassage3"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    If leControle.ProtocolePassage3 = TypageProtocolePeseeCL.NonDefini And Not leControle.IsEmptyPassage3 Then
                        e.CellStyle.BackColor = Color.LightSalmon
                    End If

                Case "col_BallmannDemiCotisationBase"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "col_LibelleNombreVachesMoyenne"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                Case "col_LibelleNombreConseilCalcule"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "col_LibelleNombreCotisationBase"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ' Red text means the entered base contribution count differs from the computed
                    ' one, for example 2 entered against 3 computed.
                    If leControle.NombreCotisationBase <> leControle.NombreCotisationBaseCalcule Then
                        e.CellStyle.ForeColor = Color.Red
                    End If

                Case "col_LibelleNombreVachesFacturees"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' This check and the next one are independent. For example, 0 billed cows
                    ' against an average of 45 gives a salmon background and red text together.
                    If leControle.NombreVachesFacturees = 0 Then
                        e.CellStyle.BackColor = Color.LightSalmon
                    End If
                    If leControle.NombreVachesMoyenne <> leControle.NombreVachesFacturees Then
                        e.CellStyle.ForeColor = Color.Red
                    End If

                ' No alignment is set here or for col_TypeConseilFacture, so both columns keep the
                ' grid's default alignment.
                Case "col_TypeContratFacture"

                    If leControle.TypeProtocoleFacture = TypageProtocolePeseeCL.NonDefini Then
                        e.CellStyle.BackColor = Color.LightSalmon
                    End If

                    ' Red text appears when the computed protocol type disagrees with the billed
                    ' one, even if the billed type is already flagged as NonDefini.
                    If leControle.TypeProtocoleCalcule <> leControle.TypeProtocoleFacture Then
                        e.CellStyle.ForeColor = Color.Red
                    End If

                Case "col_SansPesee"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ' SansPesee uses a full red background, which is stronger than the salmon used
                    ' for missing values.
                    If leControle.SansPesee Then
                        e.CellStyle.BackColor = Color.Red
                    End If

                Case "col_TypeConseilFacture"

                    If leControle.TypeConseilFacture = TypageConseilCL.NonDefini Then
                        e.CellStyle.BackColor = Color.LightSalmon
                    End If

                    If leControle.TypeConseilCalcule <> leControle.TypeConseilFacture Then
                        e.CellStyle.ForeColor = Color.Red
                    End If

                Case "col_LibelleNombreConseilFacture"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ' A billed count of zero is flagged only when the computed data does not
                    ' expect an absence of advice. For example, 0 billed with
                    ' AbsenceConseilCalcule True stays unhighlighted.
                    If leControle.NombreConseilFacture = 0 And Not leControle.AbsenceConseilCalcule Then
                        e.CellStyle.BackColor = Color.LightSalmon
                    End If

                    If leControle.NombreConseilCalcule <> leControle.NombreConseilFacture Then
                        e.CellStyle.ForeColor = Color.Red
                    End If

                Case "col_AvecReductionConseil"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "col_LocationPreleveurRobot"
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ' A mismatch in the robot sampler rental flag colours the background red,
                    ' while a mismatch in the rental count below colours only the text.
                    If leControle.LocationPreleveurRobotCalcule <> leControle.LocationPreleveurRobot Then
                        e.CellStyle.BackColor = Color.Red
                    End If

                Case "col_LibelleNombreLocationPreleveurRobot"

                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    If leControle.NombreLocationPreleveurRobot <> leControle.NombreLocationPreleveurRobotCalcule Then
                        e.CellStyle.ForeColor = Color.Red
                    End If

            End Select

        End If

    End Sub

#End Region

End Class
