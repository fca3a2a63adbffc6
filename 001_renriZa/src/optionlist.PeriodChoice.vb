' Sets a from/to date pair from the period chosen in cmbPeriod, then writes that range back into
' the fldValue cell of the selected dgvCurrent row as "from TO to" text. Ranges come from parsing
' the row's existing value, from the "Default Period" row of defaultTbl, from the current date, or
' from a calendar month. When fromDate's CustomFormat is "dd/MM/yyyy HH:mm:ss" times are kept;
' otherwise only dates are used. The handler needs a selected grid row. Any exception is passed to
' talderexErrorHandler.
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    '===================================== Combo - 3 =================================================================================================
    Private Sub cmbPeriod_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPeriod.SelectedIndexChanged

        Try

            Dim value, dateRange As String
            Dim periodMonth, periodYear As Integer

            ' Each branch only fills fromDate and toDate; the shared block after End Select turns
            ' them into the cell text.
            Select Case cmbPeriod.SelectedItem

                Case "Custom"
                    ' The value is the text this handler writes at the end, so the offsets below
                    ' match that layout.
                    value = dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value.ToString

                    ' With times, "dd/MM/yyyy HH:mm:ss TO dd/MM/yyyy HH:mm:ss" has 19 characters,
                    ' then the 4-character " TO ", so the to-date starts at offset 23.
                    If fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss" Then

                        fromDate.Value = CDate(value.Substring(0, 19)).ToString("dd/MM/yyyy HH:mm:ss")
                        toDate.Value = CDate(value.Substring(23, 19)).ToString("dd/MM/yyyy HH:mm:ss")

                    Else

                        ' A stored value longer than 25 characters still has times although the
                        ' pickers are date-only, so the date is read at offset 23. Otherwise
                        ' "dd/MM/yyyy TO dd/MM/yyyy" puts it at offset 14.
                        If value.Length > 25 Then
                            fromDate.Value = CDate(value.Substring(0, 10)).ToString("dd/MM/yyyy")
                            toDate.Value = CDate(value.Substring(23, 10)).ToString("dd/MM/yyyy")
                        Else

                            fromDate.Value = CDate(value.Substring(0, 10)).ToString("dd/MM/yyyy")
                            toDate.Value = CDate(value.Substring(14, 10)).ToString("dd/MM/yyyy")

                        End If

                    End If


                Case "Default"

                    ' The stored default must be date-only, with the to-date at offset 14. If no
                    ' row matches, the exception goes to talderexErrorHandler.
                    dateRange = defaultTbl.Select("flddescription = 'Default Period'").FirstOrDefault()("fldvalue")

                    fromDate.Text = CDate(dateRange.Substring(0, 10)).Date
                    toDate.Text = CDate(dateRange.Substring(14, 10)).Date

                Case "Today"

                    If fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss" Then

                        fromDate.Text = Date.Now.ToString("dd/MM/yyyy HH:mm:ss")
                        toDate.Text = Date.Now.ToString("dd/MM/yyyy HH:mm:ss")

                    Else

                        fromDate.Text = Today.Date
                        toDate.Text = Today.Date

                    End If

                ' Going back one week and forward one day gives a seven-day span ending today,
                ' e.g. the 15th gives the 9th to the 15th.
                Case "Week"

                    If fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss" Then

                        fromDate.Text = DateAdd(DateInterval.WeekOfYear, -1, Date.Now).AddDays(1).ToString("dd/MM/yyyy HH:mm:ss")
                        toDate.Text = Date.Now.ToString("dd/MM/yyyy HH:mm:ss")

                    Else

                        fromDate.Text = DateAdd(DateInterval.WeekOfYear, -1, Today).AddDays(1)
                        toDate.Text = Today.Date

                    End If

                ' For 15 March this gives 16 February to 15 March, one month ending today.
                Case "Month"

                    If fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss" Then

                        fromDate.Text = DateAdd(DateInterval.Month, -1, Date.Now).AddDays(1).ToString("dd/MM/yyyy HH:mm:ss")
                        toDate.Text = Date.Now.ToString("dd/MM/yyyy HH:mm:ss")
                    Else
                        fromDate.Text = DateAdd(DateInterval.Month, -1, Today).AddDays(1)
                        toDate.Text = Today.Date
                    End If

                Case "Year"

                    If fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss" Then

                        fromDate.Text = DateAdd(DateInterval.Year, -1, Date.Now).AddDays(1).ToString("dd/MM/yyyy HH:mm:ss")
                        toDate.Text = Date.Now.ToString("dd/MM/yyyy HH:mm:ss")

                    Else

                        fromDate.Text = DateAdd(DateInterval.Year, -1, Today).AddDays(1)
                        toDate.Text = Today.Date

                    End If

                Case Else

                    ' Items from index 5 onward are months, so index 5 maps to month 1 and index
                    ' 16 to month 12.
                    periodMonth = cmbPeriod.SelectedIndex - 4
                    periodYear = Today.Year
                    ' A month later than the current one is taken from last year, e.g. in March
                    ' choosing month 6 gives June of the previous year. The current month stays in
                    ' this year.
                    If Today.Month < periodMonth Then periodYear = periodYear - 1

                    If fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss" Then

                        fromDate.Text = DateSerial(periodYear, periodMonth, 1).ToString("dd/MM/yyyy HH:mm:ss")
                        toDate.Text = DateSerial(periodYear, periodMonth, DateTime.DaysInMonth(periodYear, periodMonth)).ToString("dd/MM/yyyy HH:mm:ss")

                    Else

                        fromDate.Text = DateSerial(periodYear, periodMonth, 1)
                        toDate.Text = DateSerial(periodYear, periodMonth, DateTime.DaysInMonth(periodYear, periodMonth))

                    End If


            End Select

            ' The separator and formats match what the Custom branch parses, so the value can be
            ' read back.
            If fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss" Then
                dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = fromDate.Value.ToString("dd/MM/yyyy HH:mm:ss") & " TO " & toDate.Value.ToString("dd/MM/yyyy HH:mm:ss")
            Else
                dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = fromDate.Value.ToString("dd/MM/yyyy") & " TO " & toDate.Value.ToString("dd/MM/yyyy")
            End If

        Catch ex As Exception
            ' This also catches a missing selected row, a missing default row and a value too
            ' short for Substring.
            talderexErrorHandler(ex)
        Finally
        End Try

    End Sub
    '===================================== End Combo =================================================================================================

    Private Sub tscbRetain_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tscbRetain.SelectedIndexChanged

    End Sub


End Class
