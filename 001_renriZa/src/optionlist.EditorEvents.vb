' Holds the keyboard, focus and validation handlers for the pop-up editors (a code panel, a period
' panel and a date panel) that feed the fldValue cell of the grid's selected row. Focus events
' tint the active panel and, on leaving the code box, copy its text into the grid. Validating
' events look up names or product details through talderexDbsTool.masterDetails. KeyDown handlers
' move focus between the editors and back to the grid, and Escape hides the panel. Exceptions go
' to renriZaVariables.talderexErrorHandler, except in the two code-box KeyDown handlers, which
' show a message box instead.
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

#Region " CONTROL PANEL CLIENT AREA . . . "

    Private Sub mText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mText.LostFocus
        Try
            ' Restores the panel's default colour once the text box loses focus.
            pnlText.BackColor = Control.DefaultBackColor
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub mcode_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mcode.GotFocus
        Try
            ' Silver marks the code panel as active. mcode_LostFocus resets it.
            pnlMasterCode.BackColor = Color.Silver
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub mcode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mcode.LostFocus
        Try
            ' Writes to the first selected row only. The write comes before the colour reset, so
            ' if it throws, the panel stays silver.
            Me.dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = Me.mcode.Text
            pnlMasterCode.BackColor = Control.DefaultBackColor
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub mcode_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mcode.Validating
        Try
            Try
                ' The row's fldType picks how the code is resolved. Comparison is lowercase, so
                ' "BANK" and "Bank" both match the "bank" case.
                Dim mType As String = dgvCurrent.Item(Me.dgvCurrent.Columns("fldType").Index, dgvCurrent.SelectedRows(0).Index).Value.ToString
                Dim mCri As String = String.Empty
                Select Case mType.ToLower
                    Case "Bank".ToLower
                        ' Bank and Cash share lookup type "04" and differ only by the
                        ' fldaccounttype filter.
                        mCri = "fldaccounttype='Bank'"
                        Me.mName.Text = CType(talderexDbsTool.masterDetails(mcode, True, "04", mCri, False, "CodeList", False, "MID"), String)
                    Case "Cash".ToLower
                        mCri = "fldaccounttype='Cash'"
                        Me.mName.Text = CType(talderexDbsTool.masterDetails(mcode, True, "04", mCri, False, "CodeList", False, "MID"), String)
                    Case "00", "01", "02", "03", "04", "05", "06", "07", "08", "09", _
                         "10", "11", "12", "13", "14", "15", "16", "37", "38", "65", _
                         "a1", "a2", "a3", "a4", "a5", "a6", "a7", "a8", "a9", "b1", _
                         "b2", "b3", "b4", "b5", "b6", "b7", "c1", "c2", "j3", "j5", _
                         "j7", "w1", "Ledger01".ToLower, "Ledger02".ToLower, "Ledger03".ToLower, _
                         "Ledger04".ToLower
                        ' The listed codes are passed unchanged as the lookup type with no filter.
                        ' The original casing of mType is sent, not the lowered one. A type
                        ' outside every case leaves mName untouched. e.Cancel is never set, so
                        ' this lookup never blocks the focus change.
                        Me.mName.Text = CType(talderexDbsTool.masterDetails(mcode, True, mType, "", False, "CodeList", False, "MID"), String)
                End Select
            Catch ex As Exception
                renriZaVariables.talderexErrorHandler(ex)
            Finally

            End Try
        Finally

        End Try
    End Sub

    Private Sub bcode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bCode.KeyDown
        Try
            ' Validation is re-enabled on every key press, so the Escape branch's False applies
            ' only to the focus move it triggers.
            bCode.CausesValidation = True
            Select Case e.KeyCode
                Case Keys.Enter
                    Me.mcode.Focus()
                ' e.Alt is Boolean, and CInt(True) is -1. With Alt held, -1 And Keys.Left gives
                ' Keys.Left (37), so Alt+Left matches. Without Alt, 0 And 37 is 0, which no real
                ' key code equals.
                Case CInt(e.Alt) And Keys.Left
                    cmbCodeType.Focus()
                Case CInt(e.Alt) And Keys.Right
                    Me.mcode.Focus()
                Case Keys.Escape
                    Me.bCode.Text = String.Empty
                    Me.mcode.Text = String.Empty
                    ' Turning validation off before moving focus keeps bcode_Validating from
                    ' running a lookup on the cleared box.
                    bCode.CausesValidation = False
                    Me.dgvCurrent.Focus()
                    Me.pnlMasterCode.Visible = False
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub bcode_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles bCode.Validating
        Try
            Dim mType As String = dgvCurrent.Item(Me.dgvCurrent.Columns("fldType").Index, dgvCurrent.SelectedRows(0).Index).Value.ToString
            ' Lookup type "05" against the product list, narrowed by the code-type combo's text.
            ' The result is cast to a DataTable here, whereas mcode_Validating casts it to a
            ' String.
            Dim oTable As DataTable = CType(talderexDbsTool.masterDetails(bCode, True, "05", "", True, "CodeListProduct", True, cmbCodeType.Text), DataTable)
            If oTable IsNot Nothing Then
                ' Only the first row is used. A Nothing or empty table leaves all three boxes as
                ' they were.
                If oTable.Rows.Count > 0 Then
                    Me.bCode.Text = oTable.Rows(0).Item("fldrefid").ToString
                    Me.mcode.Text = oTable.Rows(0).Item("fldproductid").ToString
                    Me.mName.Text = oTable.Rows(0).Item("fldproductname").ToString
                End If
            End If
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub mcode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mcode.KeyDown
        Try
            mcode.CausesValidation = True
            Select Case e.KeyCode
                Case Keys.Enter
                    ' Every navigation key returns to the grid. The cell value itself is written
                    ' by mcode_LostFocus.
                    Me.dgvCurrent.Focus()
                Case CInt(e.Alt) And Keys.Left
                    Me.dgvCurrent.Focus()
                Case CInt(e.Alt) And Keys.Right
                    Me.dgvCurrent.Focus()
                Case Keys.Escape
                    ' Only mcode is cleared here. bCode keeps its text.
                    Me.mcode.Text = String.Empty
                    mcode.CausesValidation = False
                    Me.dgvCurrent.Focus()
                    Me.pnlMasterCode.Visible = False
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub fromDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles fromDate.KeyDown
        Try
            Try
                Select Case e.KeyCode
                    Case Keys.Enter
                        Me.toDate.Focus()
                    Case CInt(e.Alt) And Keys.Left
                        Me.toDate.Focus()
                    Case CInt(e.Alt) And Keys.Right
                        Me.toDate.Focus()
                    Case Keys.F11
                        ' F11 cycles the period list and wraps to the start. For example, with 3
                        ' items, index 2 goes to 0. With nothing selected (-1), the first item
                        ' becomes selected.
                        If Me.cmbPeriod.SelectedIndex < Me.cmbPeriod.Items.Count - 1 Then
                            Me.cmbPeriod.SelectedIndex = Me.cmbPeriod.SelectedIndex + 1
                        Else
                            Me.cmbPeriod.SelectedIndex = 0
                        End If
                    Case Keys.Escape
                        Me.dgvCurrent.Focus()
                        Me.pnlPeriod.Visible = False
                End Select
            Catch ex As Exception
                renriZaVariables.talderexErrorHandler(ex)
            Finally

            End Try
        Finally

        End Try
    End Sub

    Private Sub toDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles toDate.KeyDown
        Try
            Try
                Select Case e.KeyCode
                    Case Keys.Enter
                        ' The to-date is the last field of the period panel, so Enter goes back to
                        ' the grid.
                        Me.dgvCurrent.Focus()
                    Case CInt(e.Alt) And Keys.Left
                        Me.dgvCurrent.Focus()
                    Case CInt(e.Alt) And Keys.Right
                        Me.dgvCurrent.Focus()
                    Case Keys.F11
                        If Me.cmbPeriod.SelectedIndex < Me.cmbPeriod.Items.Count - 1 Then
                            Me.cmbPeriod.SelectedIndex = Me.cmbPeriod.SelectedIndex + 1
                        Else
                            Me.cmbPeriod.SelectedIndex = 0
                        End If
                    Case Keys.Escape
                        Me.dgvCurrent.Focus()
                        Me.pnlPeriod.Visible = False
                End Select
            Catch ex As Exception
                renriZaVariables.talderexErrorHandler(ex)
            Finally

            End Try
        Finally

        End Try
    End Sub

    Private Sub dtpDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpDate.KeyDown
        Try
            Try
                Select Case e.KeyCode
                    Case Keys.Enter
                        Me.dgvCurrent.Focus()
                    Case CInt(e.Alt) And Keys.Left
                        Me.dgvCurrent.Focus()
                    Case CInt(e.Alt) And Keys.Right
                        Me.dgvCurrent.Focus()
                    Case Keys.Escape
                        Me.dgvCurrent.Focus()
                        ' Escape hides the date panel without writing anything to the grid.
                        Me.pnlDate.Visible = False
                End Select
            Catch ex As Exception
                renriZaVariables.talderexErrorHandler(ex)
            Finally

            End Try
        Finally

        End Try
    End Sub

    Private Sub cmbPeriod_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbPeriod.KeyDown
        Try
            Try
                Select Case e.KeyCode
                    Case Keys.Enter
                        ' Stores the range as "<from> TO <to>", using the pickers' display text.
                        ' The period panel stays visible after this; only Escape in the date
                        ' pickers hides it.
                        Me.dgvCurrent.Item(Me.dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = Me.fromDate.Text + " TO " + Me.toDate.Text
                        Me.dgvCurrent.Focus()
                    ' Escape in the period combo does nothing, so it neither clears nor hides the
                    ' panel.
                    Case Keys.Escape

                End Select
            Catch ex As Exception
                renriZaVariables.talderexErrorHandler(ex)
            Finally

            End Try
        Finally

        End Try
    End Sub

#End Region


End Class
