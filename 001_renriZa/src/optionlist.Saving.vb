' Lets the user view, change and save one group of settings using two grids. dgvCurrent holds the
' current rows for groupString/idString, and dgvOptions holds candidate values. Clicking a current
' row asks populateList for options of that row's fldType. Clicking an option copies it into the
' selected current row and adjusts dependent rows or the date pickers. saveCurrent writes the grid
' back into mlist and its file, saveData writes it to MySQL tables, and tsbdefault rebinds
' dgvCurrent from mlist. The group prefix "0010" is handled separately in both option picking and
' saving.
Imports System.Windows
Imports MySql.Data.MySqlClient
Imports renriZa.renriZaVariables
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' File-type key: picks the file name in saveCurrent, decides which global list is reloaded
    ''' afterwards, and is copied to talderexFileofType by tsbdefault.
    ''' </summary>
    Private Ftype As String
    ''' <summary>
    ''' Passed through to talderexCustomOptions when the DefaultView option changes.
    ''' </summary>
    Private menuSpecOf As String
    ''' <summary>
    ''' Lookup list used to find a group's ListingPeriod and its Custom period text.
    ''' </summary>
    Private optionListOf As List(Of talderexRAFiles)
    ''' <summary>
    ''' Picker format restored to fromDate for groups that are not the monthly-only reports.
    ''' </summary>
    Private dtpFormat As DateTimePickerFormat

    ''' <summary>
    ''' Selects and scrolls to the dgvOptions row whose fldValue equals the selected dgvCurrent
    ''' row's fldValue. It returns Nothing on a match, True when no row matches, and False after an
    ''' error. dgvCurrent must have a selected row, or SelectedRows(0) throws.
    ''' </summary>
    Private Function locateCurrentID()
        Try
            dgvOptions.SelectionMode = DataGridViewSelectionMode.FullRowSelect

            ' Clearing first leaves only the matched row highlighted.
            dgvOptions.ClearSelection()
            Dim index As Integer = 0
            ' index runs alongside the loop so the matched row can be addressed and scrolled to by
            ' position.
            For Each row As DataGridViewRow In dgvOptions.Rows
                If dgvOptions.Rows(index).Cells("fldValue").Value = dgvCurrent.Rows(dgvCurrent.SelectedRows(0).Index).Cells("fldValue").Value Then
                    dgvOptions.Rows(index).Selected = True
                    dgvOptions.FirstDisplayedScrollingRowIndex = index

                    dgvOptions.CurrentCell = dgvOptions.Rows(index).Cells("fldValue")
                    ' The first matching row wins; later duplicates are not selected.
                    Return Nothing
                End If
                index += 1
            Next

            Return True
        Catch ex As Exception
            talderexErrorHandler(ex)

        Finally

        End Try

        Return False
    End Function
    Private Sub dgvCurrent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvCurrent.Click
        Try
            ' An empty grid has no selected row to read.
            If dgvCurrent.Rows.Count < 1 Then Exit Sub

            ' The selected row's fldType decides which option list populateList loads.
            populateList(dgvCurrent(dgvCurrent.Columns("fldType").Index, dgvCurrent.SelectedRows(0).Index).Value)

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Replaces this group's entries in mlist with the grid's rows, writes the whole of mlist to
    ''' the Ftype file, then reloads the matching global list from that file.
    ''' </summary>
    Private Sub saveCurrent()
        Try
            If dgvCurrent.Rows.Count > 0 Then
                'Delete current list
                Dim groupStringSplit As String = groupString.Split("-")(0)
                ' Both the bare prefix (before the first "-") and the full groupString are passed,
                ' so entries stored under either key for idString are covered.
                Dim sAllRowsList As Integer = 0
                sAllRowsList = talderexGV.talderexListObject(mlist, "-", "List", groupStringSplit, idString, "", "", "")
                sAllRowsList = talderexGV.talderexListObject(mlist, "-", "List", groupString, idString, "", "", "")
                For row As Integer = 0 To dgvCurrent.RowCount - 1
                    Dim item As New talderexRAFiles
                    ' Rows with no fldGroup, such as an empty new row, are skipped. In the other
                    ' rows every cell read below must hold a value, or ToString throws and the
                    ' file write is never reached.
                    If dgvCurrent.Item(dgvCurrent.Columns("fldGroup").Index, row).Value IsNot Nothing Then
                        item.fldGroup = dgvCurrent.Item(dgvCurrent.Columns("fldGroup").Index, row).Value.ToString
                        item.fldType = dgvCurrent.Item(dgvCurrent.Columns("fldType").Index, row).Value.ToString
                        item.fldId = dgvCurrent.Item(dgvCurrent.Columns("fldId").Index, row).Value.ToString
                        item.fldDescription = dgvCurrent.Item(dgvCurrent.Columns("fldDescription").Index, row).Value.ToString
                        item.fldValue = dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, row).Value.ToString
                        mlist.Add(item)
                    End If
                Next
                ' Every entry in mlist is written, not only this group's.
                talderexRAFiles.talderexStreamWrite(talderexGV.talderexFileName(Ftype, 1, 2, "", ""), mlist)

                'restore the updated lists
                Select Case Ftype.ToLower
                    Case "custom"
                        mlistCustom = talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName(Ftype, 1, 2, "", ""))
                    Case "initialize", "pathsetup"
                        mlistInitialize = talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName(Ftype, 1, 2, "", ""))
                End Select
            End If
            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Turns a cell value into text for a single-quoted SQL literal: Nothing or DBNull become an
    ''' empty string, and anything else goes through CStr and MySqlHelper.EscapeString.
    ''' </summary>
    Private Shared Function SqlValue(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return String.Empty
        Return MySqlHelper.EscapeString(CStr(value))
    End Function
    ''' <summary>
    ''' Writes the grid to the database. Group "0010" updates a terminal table from row 0 only; any
    ''' other group updates its defaults table row by row and then reloads defaultTbl.
    ''' </summary>
    Private Sub saveData()
        Try
            If dgvCurrent.Rows.Count > 0 Then
                Dim LinesEffected As Integer
                Dim SQLstring As String
                Dim groupStringSplit As String
                SQLstring = String.Empty
                groupStringSplit = groupString.Split("-")(0)

                ' "0010" rows carry a company id in fldDescription and a version in fldType, so
                ' only the first row is saved and mirrored into galreniaDictionary.
                If groupStringSplit = "0010" Then
                    ' The table name comes from dlistInfoplus under "TableTerminal" for the prefix
                    ' and is qualified with the database name looked up for "talderex".
                    SQLstring = talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", groupString.Split("-")(0), "", "TableTerminal", "", "")

                    ' Only the row whose fldgroup equals the stored counterNo is updated.
                    LinesEffected = talderexDbsTool.talderexExecuteSQL("UPDATE " & SQLstring & " SET " &
                                                              "flddescription = '" & SqlValue(dgvCurrent.Rows(0).Cells("fldDescription").Value) & "', " &
                                                              "fldvalue = '" & SqlValue(dgvCurrent.Rows(0).Cells("fldValue").Value) & "' " &
                                                              "WHERE fldgroup = '" & SqlValue(galreniaDictionary("counterNo")) & "'", 0, False)
                    ' The dictionary takes the raw cell values, before escaping.
                    galreniaDictionary("companyId") = dgvCurrent.Rows(0).Cells("fldDescription").Value
                    galreniaDictionary("versionName") = dgvCurrent.Rows(0).Cells("fldType").Value
                    'Updates the currently selected company name
                    SQLstring = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "0034", "", "TableDefaults", "", "")
                    ' The database name is resolved from the text before the first "_" of the
                    ' table name, e.g. a table "abc_xyz" is looked up under "abc".
                    SQLstring = talderexGV.talderexDatabaseName(SQLstring.Split("_")(0), False, "") & "." & SQLstring

                    ' The company name is read back from group "0012" so it follows the newly
                    ' chosen company id.
                    galreniaDictionary("companyName") = talderexDbsTool.talderexScalarDataValue("fldvalue", SQLstring,
                                                                                    "fldgroup = '0012' AND flddescription = 'Company Name'", False)

                Else
                    SQLstring = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", groupString.Split("-")(0), "", "TableDefaults", "", "")
                    SQLstring = talderexGV.talderexDatabaseName(SQLstring.Split("_")(0), False, "") & "." & SQLstring
                    ' This branch needs dgvCurrent.DataSource to be a DataTable; any other source
                    ' makes the cast throw, and the error goes to talderexErrorHandler.
                    For Each Row As DataRow In CType(dgvCurrent.DataSource(), DataTable).Rows

                        ' Each row is matched on group, description and id together, and only
                        ' fldvalue is changed.
                        LinesEffected = talderexDbsTool.talderexExecuteSQL("UPDATE " & SQLstring & " " &
                                                                 "SET fldvalue = '" & SqlValue(Row("fldvalue")) & "' " &
                                                                 "WHERE fldgroup = '" & SqlValue(Row("fldgroup")) & "' AND flddescription = '" & SqlValue(Row("flddescription")) & "'  " &
                                                                 "AND fldid = '" & SqlValue(Row("fldid")) & "'", 0, False)
                    Next
                    'refreshes the default settings table
                    defaultTbl = talderexDbsTool.GetListTable("SELECT * FROM " & SQLstring & " ORDER BY mautono", 1, False)
                End If

                Exit Sub
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)

        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Copies the chosen option into the selected current row, then updates rows or controls that
    ''' depend on it. Both grids need a selected row.
    ''' </summary>
    Private Sub dgvOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvOptions.Click
        Try
            Dim groupStringSplit As String = groupString.Split("-")(0)
            ' For "0010", the option's fldId and fldGroup become the current row's description and
            ' type, which saveData later saves.
            If groupStringSplit = "0010" Then
                dgvCurrent(dgvCurrent.Columns("fldDescription").Index, dgvCurrent.SelectedRows(0).Index).Value =
                        dgvOptions(dgvOptions.Columns("fldId").Index, dgvOptions.SelectedRows(0).Index).Value
                dgvCurrent(dgvCurrent.Columns("fldType").Index, dgvCurrent.SelectedRows(0).Index).Value =
                        dgvOptions(dgvOptions.Columns("fldGroup").Index, dgvOptions.SelectedRows(0).Index).Value
            End If
            ' fldValue is copied for every group.
            dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value =
                   dgvOptions(dgvOptions.Columns("fldValue").Index, dgvOptions.SelectedRows(0).Index).Value
            'Change dependent options
            Dim DescriptionId As String = dgvCurrent(dgvCurrent.Columns("fldId").Index, dgvCurrent.SelectedRows(0).Index).Value
            ' Both sides are lowered, so the match ignores case.
            Select Case DescriptionId.ToLower
                Case "BalanceType".ToLower
                    Dim optionToId As String = dgvOptions(dgvOptions.Columns("fldValue").Index, dgvOptions.SelectedRows(0).Index).Value
                    For Each row As DataGridViewRow In dgvCurrent.Rows
                        ' Only the first row described as "Balance Date" or "Period" is updated;
                        ' the Exit For in each branch stops the scan.
                        Select Case row.Cells("fldDescription").Value.ToString.ToLower
                            Case "Balance Date".ToLower
                                Select Case optionToId.ToLower
                                    Case "Current".ToLower
                                        row.Cells("fldValue").Value = "Current"
                                    Case "By Date".ToLower
                                        ' Stores a Date value, not text.
                                        row.Cells("fldValue").Value = Today
                                End Select
                                Exit For
                            Case "Period".ToLower
                                Select Case optionToId.ToLower
                                    Case "Current".ToLower
                                        row.Cells("fldValue").Value = "Current"
                                    Case "Period".ToLower
                                        Dim strGroup As String = dgvCurrent(dgvCurrent.Columns("fldGroup").Index, dgvCurrent.SelectedRows(0).Index).Value
                                        ' Fallback used when the listing period matches none of
                                        ' the cases below.
                                        Dim periodstart As String = Today & " TO " & Today
                                        ' The listing period is looked up by the first two
                                        ' characters of the row's group, so that group must be at
                                        ' least two characters long.
                                        Dim lwSelectedPeriod As String = talderexGV.talderexListObject(optionListOf, "=", "Value",
                                                                                             dgvCurrent(dgvCurrent.Columns("fldGroup").Index, dgvCurrent.SelectedRows(0).Index).Value.Substring(0, 2),
                                                                                             "ListingPeriod", "", "", "")
                                        Select Case lwSelectedPeriod.ToLower
                                            Case "Custom".ToLower
                                                periodstart = talderexGV.talderexListObject(optionListOf, "=", "Value", strGroup, "", "", "", strGroup)
                                            Case "Today".ToLower
                                                periodstart = Today & " TO " & Today
                                            Case "Month".ToLower
                                                ' The range ends today and starts the day after the
                                                ' same day last month, e.g. on the 15th it starts on
                                                ' the 16th of the previous month. Year works the
                                                ' same way a year back.
                                                Dim lastMonth As Date = DateAdd(DateInterval.Month, -1, Today)
                                                periodstart = (lastMonth.AddDays(1)) & " TO " & Today
                                            Case "Year".ToLower
                                                Dim lastYear As Date = DateAdd(DateInterval.Year, -1, Today)
                                                periodstart = (lastYear.AddDays(1)) & " TO " & Today
                                            Case "Financial Year".ToLower, "Default Period".ToLower
                                                ' Takes the stored value whose description names the
                                                ' period. If defaultTbl has no such row,
                                                ' FirstOrDefault gives Nothing and the indexing
                                                ' throws.
                                                periodstart = defaultTbl.Select("flddescription = '" & lwSelectedPeriod & "'").FirstOrDefault()("fldvalue")
                                        End Select
                                        row.Cells("fldValue").Value = periodstart
                                End Select
                                Exit For
                        End Select
                    Next


                    Exit Sub
                ' Changing the default view reloads entries for the group and the newly chosen
                ' view, then reselects the changed row and sets the pickers for the report type.
                Case "DefaultView".ToLower
                    Dim newMyOption As String = dgvOptions(dgvOptions.Columns("fldValue").Index, dgvOptions.SelectedRows(0).Index).Value
                    ' The control is hidden here, and nothing below makes it visible again.
                    Me.Visible = False
                    Dim currGroup As String = dgvCurrent(dgvCurrent.Columns("fldGroup").Index, dgvCurrent.SelectedRows(0).Index).Value
                    ' The view name is the text before the first ">", with trailing spaces
                    ' trimmed, e.g. "Summary > Detail" gives "Summary".
                    Dim newOptionf As String = dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value.Split(">")(0).TrimEnd(" ")

                    Dim slistDefault As List(Of talderexRAFiles) = talderexGV.talderexListObject(mlist, "=", "List", currGroup, "", "", "", "")
                    'Current option to be included
                    currGroup = currGroup & "-" & newOptionf
                    Dim slist As List(Of talderexRAFiles) = talderexGV.talderexListObject(mlist, "=", "List", currGroup, "", "", "", "")
                    ' Entries for the group alone come first, and entries for the group plus view
                    ' are appended after them.
                    If slist.Count > 0 Then slistDefault.AddRange(slist)

                    Dim customOptions As String = talderexGV.talderexCustomOptions("custom", currGroup, "", 1, mlist, menuSpecOf)

                    ' Finds the row with the same fldId as the changed row, reselects it and
                    ' scrolls it into view.
                    For Each row As DataGridViewRow In dgvCurrent.Rows
                        If row.Cells("fldId").Value = DescriptionId Then
                            row.Cells("fldValue").Value = newMyOption
                            row.Selected = True
                            dgvCurrent.FirstDisplayedScrollingRowIndex = row.Index

                            dgvCurrent.CurrentCell = row.Cells("fldValue")
                            Exit For
                        End If
                    Next
                    Select Case groupString.ToLower
                        ' For these two monthly reports only a month is picked, so the end date,
                        ' the period combo and their labels are hidden.
                        Case "8311-MonthlyAttendance".ToLower, "8512-MonthlySalary".ToLower
                            fromDate.Format = DateTimePickerFormat.Custom
                            fromDate.CustomFormat = "MMMM, yyyy"
                            fromDate.Value = Now.Date
                            For Each row As DataGridViewRow In dgvCurrent.Rows
                                If row.Cells("fldType").Value = "Period" Then
                                    ' Every "Period" row becomes the first to the last day of the
                                    ' current month, e.g. in a 30-day month the 1st TO the 30th;
                                    ' AddMonths(1).AddDays(-1) finds that last day.
                                    row.Cells("fldValue").Value = New Date(Now.Year, Now.Month, 1) & " TO " & New Date(Now.Year, Now.Month, 1).AddMonths(1).AddDays(-1)
                                End If
                            Next
                            toDate.Visible = False
                            cmbPeriod.Visible = False
                            Label3.Text = "Month"
                            Label1.Visible = False
                            Label2.Visible = False
                            Label4.Visible = False
                        Case Else
                            Label3.Text = "Start"
                            ' Other groups go back to the saved picker format, and the range
                            ' controls are shown again.
                            fromDate.Format = dtpFormat
                            toDate.Visible = True
                            cmbPeriod.Visible = True
                            Label1.Visible = True
                            Label2.Visible = True
                            Label4.Visible = True
                    End Select
            End Select


            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds dgvCurrent to the entries in mlist for groupString and idString, dropping unsaved
    ''' grid edits.
    ''' </summary>
    Private Sub tsbdefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbdefault.Click
        Try
            Dim listCount As Integer
            'list must be read and gathered....for use
            Dim slist As List(Of talderexRAFiles)

            ' Clears the shared option list and records the current file type before the list is
            ' rebuilt.
            talderexOptionList = Nothing
            talderexFileofType = Ftype
            ' A group without "-" is filtered by group and id through talderexListObject. One with
            ' "-" goes through talderexFindFiltersList with both strings.
            listCount = groupString.Split("-").Length
            If listCount = 1 Then
                slist = talderexGV.talderexListObject(mlist, "=", "List", groupString, idString, "", "", "")
            Else
                slist = mlist.FindAll(New PredicateWrapper(Of talderexRAFiles, String())(New String(1) {groupString, idString}, AddressOf talderexFindFiltersList))
            End If
            ' The grid is bound to a List rather than a DataTable.
            dgvCurrent.DataSource = slist
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub


End Class
