Imports Lordaren.Elevage.Objets.Belterex

''' <summary>
''' The colour scheme of the milk-recording extraction grids, as the Quarelia extractor's: a salmon
''' background marks a missing or zero value, red text marks a billed value that differs from the
''' calculated one, and a red background marks no-weighing rows or a robot sampler rental mismatch.
''' The FenbeLor and GaldeNia rows share these members but no type, so the row is read late-bound.
''' </summary>
Friend Module ControleLaitierCellFormatting

    ''' <summary>
    ''' Columns not listed below keep the grid's default style. The billed protocol has another name
    ''' on each row, so the caller gives its column and both protocol values.
    ''' </summary>
    Public Sub Format(columnName As String, leControle As Object, colonneProtocoleFacture As String, protocoleFacture As TypageProtocolePeseeCL, protocoleCalcule As TypageProtocolePeseeCL, e As DataGridViewCellFormattingEventArgs)

        ' The three visits have one column of each kind, told apart by their last digit.
        Dim passage As String = Right(columnName, 1)

        Select Case columnName

            Case "col_LibelleDatePassage1", "col_LibelleDatePassage2", "col_LibelleDatePassage3"
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            Case "col_LibelleNombreVPPassage1", "col_LibelleNombreVPPassage2", "col_LibelleNombreVPPassage3"
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                If CStr(CallByName(leControle, "LibelleNombreVPPassage" & passage, CallType.Get)) = "0" Then
                    e.CellStyle.BackColor = Color.LightSalmon
                End If

            Case "col_LibelleProtocolePassage1", "col_LibelleProtocolePassage2", "col_LibelleProtocolePassage3"
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' A visit with no recorded protocol is flagged only if the visit itself is not empty.
                If CallByName(leControle, "ProtocolePassage" & passage, CallType.Get) = TypageProtocolePeseeCL.NonDefini And Not CallByName(leControle, "IsEmptyPassage" & passage, CallType.Get) Then
                    e.CellStyle.BackColor = Color.LightSalmon
                End If

            Case "col_LibelleNombreVachesMoyenne"
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            Case "col_LibelleNombreConseilCalcule"
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            Case "col_LibelleNombreCotisationBase"
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                If leControle.NombreCotisationBase <> leControle.NombreCotisationBaseCalcule Then
                    e.CellStyle.ForeColor = Color.Red
                End If

            Case "col_LibelleNombreVachesFacturees"
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                If leControle.NombreVachesFacturees = 0 Then
                    e.CellStyle.BackColor = Color.LightSalmon
                End If
                If leControle.NombreVachesMoyenne <> leControle.NombreVachesFacturees Then
                    e.CellStyle.ForeColor = Color.Red
                End If

            Case colonneProtocoleFacture
                If protocoleFacture = TypageProtocolePeseeCL.NonDefini Then
                    e.CellStyle.BackColor = Color.LightSalmon
                End If
                If protocoleCalcule <> protocoleFacture Then
                    e.CellStyle.ForeColor = Color.Red
                End If

            Case "col_SansPesee"
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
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
                ' Zero billed advice is allowed when the calculation found no advice.
                If leControle.NombreConseilFacture = 0 And Not leControle.AbsenceConseilCalcule Then
                    e.CellStyle.BackColor = Color.LightSalmon
                End If
                If leControle.NombreConseilCalcule <> leControle.NombreConseilFacture Then
                    e.CellStyle.ForeColor = Color.Red
                End If

            Case "col_LocationPreleveurRobot"
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                If leControle.LocationPreleveurRobotCalcule <> leControle.LocationPreleveurRobot Then
                    e.CellStyle.BackColor = Color.Red
                End If

            Case "col_LibelleNombreLocationPreleveurRobot"
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                If leControle.NombreLocationPreleveurRobot <> leControle.NombreLocationPreleveurRobotCalcule Then
                    e.CellStyle.ForeColor = Color.Red
                End If

        End Select

    End Sub

End Module
