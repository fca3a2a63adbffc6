' Runs the keyboard and focus handling for a pop-up settings editor made of two grids. dgvCurrent
' lists settings, each with a type and a value, and dgvOptions offers choices for the selected
' setting. Enter on a settings row sends focus to an editor chosen by the row's type. Values flow
' back into that row's fldValue cell in three ways: from mText on Enter or Alt with an arrow, from
' dgvOptions whenever it loses focus, or by toggling for Boolean rows. The two saved-cell fields
' pair each KeyDown with the next SelectionChanged, so Enter leaves the current cell in place.
' Closing by Escape or tsbExit may save first, then hides the control and gives focus back to
' whatever mActiveControl holds.
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The close paths use this field only when it holds a Control or a DataGridViewCell, and
    ''' restore focus to it; any other value leaves focus where the framework puts it.
    ''' </summary>
    Dim mActiveControl As Object
    ''' <summary>
    ''' Filled by Enter in dgvCurrent_KeyDown and used up by the next dgvCurrent_SelectionChanged.
    ''' </summary>
    Dim CurrentcelWasEndEdit As DataGridViewCell
    ''' <summary>
    ''' Filled by Enter in dgvOptions_KeyDown and used up by the next dgvOptions_SelectionChanged.
    ''' </summary>
    Dim OptionscelWasEndEdit As DataGridViewCell

    Private Sub dgvCurrent_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dgvCurrent.KeyDown
        Try

            Select Case e.KeyCode

                Case Keys.Enter
                    ' Pressing Enter in a grid moves its current cell down a row, so the cell is
                    ' saved here and put back by the next SelectionChanged; on the last row it stays.
                    If dgvCurrent.CurrentCell.RowIndex < dgvCurrent.Rows.Count - 1 Then CurrentcelWasEndEdit = dgvCurrent.CurrentCell
                    ' The type text is lower-cased, so each Case below compares against a
                    ' lower-cased literal, and "BOOLEAN" and "boolean" reach the same branch. If
                    ' no row is selected, SelectedRows(0) throws and the handler catches it.
                    Dim val = dgvCurrent(dgvCurrent.Columns("fldType").Index, dgvCurrent.SelectedRows(0).Index).Value.ToString.ToLower
                    ' A type that matches none of these cases leaves focus on dgvCurrent.
                    Select Case val
                        Case "Options".ToLower
                            dgvOptions.Focus()
                        Case "Boolean".ToLower
                            Dim tVal = dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value.ToString
                            ' The test is case-sensitive, so only exactly "ENABLE" becomes
                            ' DISABLE; "enable" or any other text becomes ENABLE.
                            If tVal = "ENABLE" Then
                                dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = "DISABLE"
                            Else
                                dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = "ENABLE"
                            End If
                        ' All these type codes share the mcode editor, while "05" alone goes to
                        ' bCode; the bank, cash and ledger names are lower-cased to match val.
                        Case "00", "01", "02", "03", "04", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "37", "38", "65", "a1", "a2", "a3", "a4", "a5", "a6", "a7", "a8", "a9", "b1", "b2", "b3", "b4", "b5", "b6", "b7", "c1", "c2", "j3", "j5", "j7", "w1", "0106", "Bank".ToLower, "Cash".ToLower, "Ledger01".ToLower, "Ledger02".ToLower, "Ledger03".ToLower, "Ledger04".ToLower
                            mcode.Focus()
                        Case "05"
                            bCode.Focus()
                        Case "Text".ToLower
                            mText.Focus()
                        Case "Period".ToLower
                            fromDate.Focus()
                        Case "Date".ToLower
                            dtpDate.Focus()
                    End Select
                ' With Alt held, the And yields Keys.Right and this case matches; without Alt it
                ' yields zero, so a plain arrow key does not match here.
                Case Keys.Right And e.Alt : dgvOptions.Focus()
                Case Keys.Left And e.Alt : dgvOptions.Focus()
                Case Keys.Escape
                    ' Escape works in two stages: the first press hides an open options grid, and
                    ' a later press closes the whole control.
                    If dgvOptions.Visible Then
                        dgvOptions.Visible() = False
                    Else
                        ' Saving happens only when the retain box reads yes, in any letter case;
                        ' otherwise neither save routine is called before hiding.
                        If tscbRetain.Text.ToLower = "yes" Then
                            ' Only the part of groupString before the first hyphen picks the
                            ' routine: "0013-X" gives 0013 and calls saveData, while "0011-X" goes
                            ' to saveCurrent. A string without a hyphen is used whole.
                            Select Case groupString.Split("-")(0)
                                Case "0010", "0012", "0013", "0014", "0015", "0016", "0034", "0040", "0041", "3600", "6800", "7000", "7100", "J600" : saveData()
                                Case Else : saveCurrent()
                            End Select
                        End If

                        Me.Visible = False
                        ' For a cell, its grid takes focus first and then the cell is made
                        ' current, so the user comes back to the exact cell they left.
                        If TypeOf mActiveControl Is Control Then
                            mActiveControl.Focus()
                        ElseIf TypeOf mActiveControl Is DataGridViewCell Then
                            mActiveControl.DataGridView.Focus()
                            mActiveControl.DataGridView.CurrentCell = mActiveControl
                        End If
                    End If
            End Select


        Catch ex As Exception : renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub dgvCurrent_SelectionChanged(sender As Object, e As System.EventArgs) Handles dgvCurrent.SelectionChanged
        Try
            ' Cleared after one use, so only the first selection change after Enter is undone and
            ' later moves work normally.
            ' Cleared before the cell is set back, since that raises this event again.
            Dim restoreCell As DataGridViewCell = CurrentcelWasEndEdit
            CurrentcelWasEndEdit = Nothing
            If restoreCell IsNot Nothing Then
                dgvCurrent.CurrentCell = restoreCell
            End If

            If dgvCurrent.SelectedRows.Count > 0 AndAlso dgvCurrent.Columns.Contains("fldType") Then
                ' Rebinds the option choices for whichever row has just become selected; this is
                ' skipped when no row is selected or the grid has no fldType column.
                populateList(dgvCurrent(dgvCurrent.Columns("fldType").Index, dgvCurrent.SelectedRows(0).Index).Value)
            End If

        Catch ex As Exception : renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub dgvCurrent_GotFocus(sender As Object, e As System.EventArgs) Handles dgvCurrent.GotFocus
        Try
            ' Silver marks the grid that holds focus; the LostFocus handler resets it to
            ' DefaultBackColor.
            dgvCurrent.BackgroundColor = Color.Silver
        Catch ex As Exception : renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub dgvOptions_GotFocus(sender As Object, e As System.EventArgs) Handles dgvOptions.GotFocus
        Try
            dgvOptions.BackgroundColor = Color.Silver
        Catch ex As Exception : renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub dgvOptions_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dgvOptions.KeyDown
        Try


            Select Case e.KeyCode
                Case Keys.Enter
                    ' Saved so that dgvOptions_SelectionChanged can put this cell back after Enter
                    ' moves the selection; the chosen value itself is copied by
                    ' dgvOptions_LostFocus once dgvCurrent takes focus.
                    OptionscelWasEndEdit = dgvOptions.CurrentCell
                    dgvCurrent.Focus()
                Case Keys.Left And e.Alt
                    dgvCurrent.Focus()
                Case Keys.Right And e.Alt
                    dgvCurrent.Focus()
                Case Keys.Escape
                    ' Focus moves before the grid is hidden, so the LostFocus that follows still
                    ' copies the selected option into dgvCurrent, and Escape keeps the choice.
                    dgvCurrent.Focus()
                    dgvOptions.Visible = False
            End Select


        Catch ex As Exception : renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub dgvCurrent_LostFocus(sender As Object, e As System.EventArgs) Handles dgvCurrent.LostFocus
        Try
            dgvCurrent.BackgroundColor = DefaultBackColor
        Catch ex As Exception : renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub dgvOptions_LostFocus(sender As Object, e As System.EventArgs) Handles dgvOptions.LostFocus
        Try
            ' An option choice is committed only here, on any loss of focus. Both grids need a
            ' selected row; under Mono a hidden editor keeps the focus until the next one rebinds
            ' its options, which then have none.
            If dgvOptions.SelectedRows.Count > 0 Then dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = dgvOptions(dgvOptions.Columns("fldValue").Index, dgvOptions.SelectedRows(0).Index).Value
            dgvOptions.BackgroundColor = DefaultBackColor
        Catch ex As Exception : renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub dgvOptions_SelectionChanged(sender As Object, e As System.EventArgs) Handles dgvOptions.SelectionChanged
        Try
            ' Cleared before the cell is set back, since that raises this event again.
            Dim restoreCell As DataGridViewCell = OptionscelWasEndEdit
            OptionscelWasEndEdit = Nothing
            If restoreCell IsNot Nothing Then
                dgvOptions.CurrentCell = restoreCell
            End If
        Catch ex As Exception : renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub tsbExit_Click(sender As Object, e As System.EventArgs) Handles tsbExit.Click
        Try
            ' The same retain-and-save choice as Escape in dgvCurrent_KeyDown, so both close paths
            ' save in the same way.
            If tscbRetain.Text.ToLower = "yes" Then
                Select Case groupString.Split("-")(0)
                    Case "0010", "0012", "0013", "0014", "0015", "0016", "0034", "0040", "0041", "3600", "6800", "7000", "7100", "J600" : saveData()
                    Case Else : saveCurrent()
                End Select
            End If
            '--------------------
            If groupString.Split("-")(0) = "0011" Then
                ' For group 0011, the first row's value becomes financialYear, and databaseYear is
                ' derived from it.
                renriZaVariables.galreniaDictionary("financialYear") = dgvCurrent.Rows(0).Cells("fldValue").Value
                ' Lower-cased on both sides, so "current year" in any case maps to talderex_curr.
                Select Case renriZaVariables.galreniaDictionary("financialYear").ToLower
                    Case "Current Year".ToLower : renriZaVariables.galreniaDictionary("databaseYear") = "talderex_curr"
                    ' Otherwise databaseYear is built from the first three letters, lower-cased,
                    ' then an underscore, then the second space-separated word: "Abcd Xyz" gives
                    ' "abc_Xyz". A value without a space makes Split(" ")(1) throw, which goes to
                    ' the handler before the control is hidden.
                    Case Else : renriZaVariables.galreniaDictionary("databaseYear") = renriZaVariables.galreniaDictionary("financialYear").Substring(0, 3).ToLower & "_" & renriZaVariables.galreniaDictionary("financialYear").Split(" ")(1).Trim
                End Select
            End If
            '--------------------
            Me.Visible = False
            If TypeOf mActiveControl Is Control Then
                mActiveControl.Focus()
            ElseIf TypeOf mActiveControl Is DataGridViewCell Then
                mActiveControl.DataGridView.Focus()
                mActiveControl.DataGridView.CurrentCell = mActiveControl
            End If
            ' Set only on this exit path; the Escape close in dgvCurrent_KeyDown leaves varChanged
            ' unchanged.
            varChanged = True
        Catch ex As Exception : renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub mText_GotFocus(sender As Object, e As System.EventArgs) Handles mText.GotFocus
        Try
            ' The colour goes on pnlText rather than the text box, so the whole text panel shows
            ' as active.
            pnlText.BackColor = Color.Silver
        Catch ex As Exception : renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub mText_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles mText.KeyDown
        Try


            Select Case e.KeyCode
                Case Keys.Enter
                    ' Enter, and Alt with either arrow, write mText into the selected row's
                    ' fldValue and then return focus; Escape returns focus and hides pnlText
                    ' without writing.
                    dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = mText.Text
                    dgvCurrent.Focus()
                Case Keys.Left And e.Alt
                    dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = mText.Text
                    dgvCurrent.Focus()
                Case Keys.Right And e.Alt
                    dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = mText.Text
                    dgvCurrent.Focus()
                Case Keys.Escape
                    dgvCurrent.Focus()
                    pnlText.Visible = False
            End Select

            Select Case e.KeyCode
                Case Keys.Enter

            End Select

        Catch ex As Exception : renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

End Class
