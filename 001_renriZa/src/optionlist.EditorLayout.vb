' Sets up the option editor of the optionlist control for the value type of the selected row in
' dgvCurrent, then fills and positions the matching editor. populateList takes the first comma
' field of its type argument, compared case-insensitively, and picks one of five layouts: an
' option grid, a master code panel, a text panel, a period panel, a date panel, or none for any
' other type. Each branch reads the selected row's fldId or fldValue and the shared fields
' groupString, menuSpecOf, optionListOf and dlist, and sizes its controls from the control's Width
' and Height. The function returns True when the layout is done, or False after the exception has
' gone to the shared error handler.
Imports CrystalDecisions.CrystalReports.Engine
Imports MySql.Data.MySqlClient
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The return value is a Boolean typed as Object: True on success, False when any step throws.
    ''' Only dtype's first comma field selects the branch, but the code-list branch passes the whole
    ''' dtype on to the name lookup.
    ''' </summary>
    Private Function populateList(ByVal dtype As String) As Object
        Try
            Dim dlistx As List(Of talderexRAFiles) = Nothing
            Dim dtx As DataTable = Nothing
            ' Both sides of every Case are lowered, so "Options", "OPTIONS" and "options" all land
            ' in the same branch.
            Select Case dtype.Split(",")(0).ToLower
                Case ("Options").ToLower
                    ' newItem is the fldId of the option being edited. The per-item adjustments
                    ' below are keyed on it.
                    Dim newItem As String = IIf(dgvCurrent.SelectedRows.Count > 0, dgvCurrent.Rows(dgvCurrent.SelectedRows(0).Index).Cells("fldId").Value, dgvCurrent.Rows(0).Cells("fldId").Value)
                    ' Only the part of groupString before the first "-" picks the data source. For
                    ' example, "0011-Years" is treated as "0011".
                    Select Case groupString.Split("-")(0)
                        Case ("0010")
                            ' Group 0010 reads its choices straight from a database table. The
                            ' table name is built as database name, a dot, then the object name
                            ' returned for this group.
                            Dim qry As String = talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", groupString.Split("-")(0), "Company", "TableCompany", "", "")
                            dtx = talderexDbsTool.GetListTable("SELECT * FROM " & qry, 1, False)
                        Case ("0011")
                            Dim qryx As String = talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", groupString.Split("-")(0), "", "TableFinancialYear", "", "")
                            ' Group and company id are escaped before they go inside the quoted
                            ' SQL literals. A missing company id becomes an empty string. Rows are
                            ' ordered by mautono so they come back in stored order.
                            dtx = talderexDbsTool.GetListTable("SELECT * FROM " & qryx & " WHERE fldgroup = '" & MySqlHelper.EscapeString(groupString.Split("-")(0)) & "' AND fldtype = '" & MySqlHelper.EscapeString(If(renriZaVariables.galreniaDictionary("companyId"), "")) & "' ORDER BY mautono", 1, False)
                        Case ("0012")
                            ' Group 0012 always uses the fixed "Emirate" item, not newItem, when
                            ' filtering the in-memory list by the row's fldGroup.
                            dlistx = talderexGV.talderexListObject(dlist, "=", "List", dgvCurrent.Rows(dgvCurrent.SelectedRows(0).Index).Cells("fldGroup").Value, "Emirate", "", "", "")
                        Case Else
                            ' Every other group filters dlist by the selected row's fldGroup and
                            ' newItem. The result is a list of talderexRAFiles, not a DataTable.
                            dlistx = talderexGV.talderexListObject(dlist, "=", "List", dgvCurrent.Rows(dgvCurrent.SelectedRows(0).Index).Cells("fldGroup").Value, newItem, "", "", "")
                    End Select

                    ' dListName receives the result of each "-" call below. Those calls run in
                    ' order against the same dlistx list.
                    Dim dListName As String = ""
                    Select Case newItem.ToLower
                        Case ("DefaultView").ToLower
                            ' For DefaultView, the client-specific entries of this group and item
                            ' are fetched first so that each one can be checked against the
                            ' current client.
                            Dim dListx1 As List(Of talderexRAFiles) = talderexGV.talderexListObject(dlistx, "=", "List", groupString.Split("-")(0), newItem, "", "", "Client")
                            If dListx1 IsNot Nothing AndAlso dListx1.Count > 0 Then
                                For Each itemL1 As talderexRAFiles In dListx1
                                    ' The "-" call for an entry runs only when looking up that
                                    ' entry's value for the current clientName gives Nothing.
                                    If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", groupString.Split("-")(0), newItem, itemL1.fldValue, renriZaVariables.galreniaDictionary("clientName"), "") = Nothing Then
                                        dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString.Split("-")(0), newItem, "", itemL1.fldValue, "")
                                    End If
                                Next
                            End If
                        Case ("ReportView").ToLower
                            ' ReportView does the same check as DefaultView, but passes the full
                            ' groupString rather than its prefix.
                            Dim dListx2 As List(Of talderexRAFiles) = talderexGV.talderexListObject(dlistx, "=", "List", groupString, newItem, "Client", "", "")
                            If dListx2 IsNot Nothing AndAlso dListx2.Count > 0 Then
                                For Each itemL2 As talderexRAFiles In dListx2
                                    If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "", groupString, itemL2.fldValue, renriZaVariables.galreniaDictionary("clientName"), newItem) = Nothing Then
                                        dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString, newItem, "", itemL2.fldValue, "")
                                    End If
                                Next
                            End If
                    End Select

                    Select Case newItem.ToLower
                        Case ("DefaultCodeType").ToLower
                            ' The two inventory settings are checked independently. If both
                            ' Barcode and PartNumber are "DISABLE", the "-" call runs for "BNO"
                            ' and then for "PNO".
                            If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", "", "", "", "Barcode") = "DISABLE" Then
                                dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString, newItem, "", "BNO", "")
                            End If
                            If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", "", "", "", "PartNumber") = "DISABLE" Then
                                dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString, newItem, "", "PNO", "")
                            End If
                    End Select


                    ' The account-filter adjustments apply only when the menu is Cash Accounts or
                    ' Bank Accounts. They run whatever the group is.
                    Select Case menuSpecOf.ToLower
                        Case ("Cash Accounts").ToLower, ("Bank Accounts").ToLower
                            Select Case newItem.ToLower
                                ' The "-" call runs once for each of the four account group
                                ' natures, in the order listed.
                                Case ("Filter_fldaccgroupnature").ToLower
                                    dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString, newItem, "", "Assets", "")
                                    dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString, newItem, "", "Liabilities", "")
                                    dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString, newItem, "", "Expense", "")
                                    dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString, newItem, "", "Income", "")
                                ' The "-" call runs once for each of the five account types, one
                                ' after another.
                                Case ("Filter_fldaccounttype").ToLower
                                    dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString, newItem, "", "Cash", "")
                                    dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString, newItem, "", "Bank", "")
                                    dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString, newItem, "", "Control", "")
                                    dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString, newItem, "", "Sub Ledger", "")
                                    dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString, newItem, "", "Other", "")
                            End Select
                    End Select

                    Select Case groupString.Split("-")(0)
                        Case ("0412")
                            ' In group 0412 the Cash Accounts menu has an empty case, so it skips
                            ' the Statement adjustments. Every other menu, including Bank
                            ' Accounts, reaches them.
                            Select Case menuSpecOf.ToLower
                                Case ("Cash Accounts").ToLower
                                Case Else
                                    Select Case newItem.ToLower
                                        Case ("DefaultView").ToLower
                                            dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString.Split("-")(0), newItem, "", "Statement", "")
                                            dListName = talderexGV.talderexListObject(dlistx, "-", "Item", groupString.Split("-")(0), newItem, "", "Account > Statement", "")
                                    End Select

                            End Select
                    End Select

                    ' Groups 0010 and 0011 bind the DataTable from the database. All other groups
                    ' bind the filtered list, which is Nothing if no earlier branch set it.
                    Select Case groupString.Split("-")(0)
                        Case ("0010"), ("0011")
                            dgvOptions.DataSource = dtx
                            ' The column loop must follow the DataSource assignment, because the
                            ' grid builds its columns when it is bound.
                            For Each dgvC As DataGridViewColumn In dgvOptions.Columns
                                Select Case dgvC.Name.ToLower
                                    ' These bookkeeping columns are hidden from view but stay in
                                    ' the bound table.
                                    Case ("mautono").ToLower, ("listsno").ToLower, ("updated_at").ToLower, ("update_flag").ToLower
                                        dgvC.Visible = False
                                End Select
                            Next
                        Case Else
                            dgvOptions.DataSource = dlistx
                    End Select

                    ' Example for a control 700 high: dgvCurrent is 500 tall from y 26, and
                    ' dgvOptions sits at x 40, y 530, 480 wide and 190 tall.
                    dgvCurrent.Location = New Point(0, 26)
                    dgvCurrent.Size = New Point(Me.Width, Me.Height - 200)
                    dgvOptions.Location = New Point(40, Me.Height - 170)
                    dgvOptions.Size = New Point(480, Me.Height - 510)
                    ' locateCurrentID runs only after dgvOptions is bound and resized, and before
                    ' it is shown.
                    locateCurrentID()
                    dgvOptions.Visible = True
                    ' All other editor panels are hidden so that only the option grid is left
                    ' under dgvCurrent.
                    pnlMasterCode.Visible = False
                    pnlPeriod.Visible = False
                    pnlDate.Visible = False
                    pnlText.Visible = False
                ' These type codes all share the master code editor. Only "05" gets the extra
                ' code-type row below.
                Case ("00").ToLower, ("01").ToLower, ("02").ToLower, _
                        ("03").ToLower, ("04").ToLower, ("05").ToLower, _
                        ("06").ToLower, ("07").ToLower, ("08").ToLower, _
                        ("09").ToLower, ("10").ToLower, ("11").ToLower, _
                        ("12").ToLower, ("13").ToLower, ("14").ToLower, _
                        ("15").ToLower, ("16").ToLower, ("37").ToLower, _
                        ("38").ToLower, ("65").ToLower, _
                        ("a1").ToLower, ("a2").ToLower, ("a3").ToLower, ("a4").ToLower, ("a5").ToLower, ("a6").ToLower, ("a7").ToLower, ("a8").ToLower, ("a9").ToLower, _
                        ("b1").ToLower, ("b2").ToLower, ("b3").ToLower, ("b4").ToLower, ("b5").ToLower, ("b6").ToLower, ("b7").ToLower, _
                        ("c1").ToLower, ("c2").ToLower, ("j3").ToLower, ("j5").ToLower, ("j7").ToLower, ("w1").ToLower, _
                        ("Ledger01").ToLower, ("Ledger02").ToLower, ("Ledger03").ToLower, ("Ledger04").ToLower
                    dgvCurrent.Location = New Point(0, 26)
                    dgvCurrent.Size = New Point(Me.Width, Me.Height - 100)

                    dgvOptions.Visible = False
                    pnlPeriod.Visible = False
                    pnlDate.Visible = False
                    pnlText.Visible = False

                    ' mcode is preloaded with the stored fldValue of the selected row.
                    mcode.Text = dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value
                    ' mName is filled by a lookup that takes the mcode box, the full dtype and the
                    ' "CodeList" and "MID" arguments.
                    mName.Text = talderexDbsTool(mcode, False, dtype, "", False, "CodeList", False, "MID")

                    Select Case dtype.Split(",")(0).ToLower
                        Case ("05").ToLower
                            pnlCodeType.Visible = True
                            ' Type 05 shows the code-type row, and pnlId moves 5 pixels below it.
                            pnlId.Top = pnlCodeType.Top + pnlCodeType.Height + 5
                            lblCodeType.Visible = True
                            cmbCodeType.Visible = True
                            bCode.Visible = True

                            ' With a control height of 700, the panel sits at y 580 and is 220
                            ' tall. dgvCurrent becomes Height minus (Height minus 480), which is
                            ' always 480 tall.
                            pnlMasterCode.Location = New Point(0, Me.Height - 120)
                            pnlMasterCode.Size = New Point(Me.Width, Me.Height - 480)
                            dgvCurrent.Size = New Point(Me.Width, Me.Height - pnlMasterCode.Height)
                        Case Else
                            pnlCodeType.Visible = False
                            ' Without the code-type row, pnlId moves up to take its place at the
                            ' same Top.
                            pnlId.Top = pnlCodeType.Top
                            lblCodeType.Visible = False
                            cmbCodeType.Visible = False
                            bCode.Visible = False

                            ' With a control height of 700, the panel sits at y 630 and is 170
                            ' tall. dgvCurrent keeps the Height minus 100 size set above.
                            pnlMasterCode.Location = New Point(0, Me.Height - 70)
                            pnlMasterCode.Size = New Point(Me.Width, Me.Height - 530)
                    End Select
                    pnlMasterCode.Visible = True
                ' The text editor is the lowest panel. At a height of 700 it starts at y 653, and
                ' the grid above it is 640 tall.
                Case ("Text").ToLower
                    dgvCurrent.Location = New Point(0, 26)
                    dgvCurrent.Size = New Point(Me.Width, Me.Height - 60)

                    pnlText.Location = New Point(0, Me.Height - 47)
                    pnlText.Size = New Point(Me.Width, Me.Height - 580)

                    dgvOptions.Visible = False
                    pnlMasterCode.Visible = False
                    pnlPeriod.Visible = False
                    pnlDate.Visible = False
                    pnlText.Visible = True
                    ' The text box shows the selected row's stored fldValue so it can be edited in
                    ' place.
                    mText.Text = dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value
                ' The period panel uses the same slot as the master code panel: y at Height minus
                ' 70, height Height minus 530.
                Case ("Period").ToLower
                    dgvCurrent.Location = New Point(0, 26)
                    dgvCurrent.Size = New Point(Me.Width, Me.Height - 100)

                    pnlPeriod.Location = New Point(0, Me.Height - 70)
                    pnlPeriod.Size = New Point(Me.Width, Me.Height - 530)

                    dgvOptions.Visible = False
                    pnlMasterCode.Visible = False
                    pnlPeriod.Visible = True
                    pnlDate.Visible = False
                    pnlText.Visible = False

                    ' Period setup runs only when groupString has at least two characters. Shorter
                    ' values leave the panel shown with whatever settings it last had.
                    If groupString.Length > 1 Then
                        Select Case groupString.ToLower
                            ' Monthly attendance and salary groups pick a single month. The start
                            ' picker shows month and year only, and the end picker, the period
                            ' combo and the other labels are hidden.
                            Case ("8311-MonthlyAttendance").ToLower, ("8512-MonthlySalary").ToLower
                                fromDate.Format = DateTimePickerFormat.Custom
                                fromDate.CustomFormat = "MMMM, yyyy"
                                toDate.Visible = False
                                cmbPeriod.Visible = False
                                Label3.Text = "Month"
                                Label1.Visible = False
                                Label2.Visible = False
                                Label4.Visible = False
                            Case Else
                                ' The panel is hidden first. It comes back only when the stored
                                ' value is not "Current", compared case-insensitively.
                                pnlPeriod.Visible = False
                                Dim initvalue As String = dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value
                                If initvalue.ToLower <> "Current".ToLower Then
                                    Dim listKeyCustom As String = ""
                                    pnlPeriod.Visible = True
                                    Label3.Text = "Start"
                                    ' Every control that the monthly branch hides or relabels is
                                    ' restored here. The same control instance may have been set
                                    ' to monthly mode by an earlier call.
                                    fromDate.Format = dtpFormat
                                    toDate.Visible = True
                                    cmbPeriod.Visible = True
                                    Label1.Visible = True
                                    Label2.Visible = True
                                    Label4.Visible = True

                                    If optionListOf IsNot Nothing Then
                                        listKeyCustom = "Custom"
                                        ' "Custom".Split("_")(0) is still "Custom", so the key
                                        ' becomes "Custom_" followed by the full groupString. For
                                        ' example, "0412-Ledger" gives "Custom_0412-Ledger".
                                        listKeyCustom = listKeyCustom.Split("_")(0) & "_" & groupString
                                        ' The lookup is scoped by the first two characters of
                                        ' groupString, which the length check above guarantees
                                        ' exist, and by "ListingPeriod".
                                        listKeyCustom = talderexGV.talderexListObject(optionListOf, "+", "Value;" & listKeyCustom & "", groupString.Substring(0, 2), "ListingPeriod", "", "", "")
                                    End If


                                    Dim DateType As String = String.Empty
                                    ' For groupString "0013", DateType stays empty, so the
                                    ' date-only format is used. Every other group reads DateType
                                    ' from dgvCurrent's bound data.
                                    Select Case groupString
                                        Case ("0013")
                                        Case Else
                                            DateType = talderexGV.talderexListObject(dgvCurrent.DataSource, "=", "Value", "", "DateType", "", "", "")
                                    End Select

                                    Select Case DateType.ToLower
                                        ' "Working Date" pickers show time down to seconds and
                                        ' start at the current moment. All other types show the
                                        ' date only.
                                        Case ("Working Date").ToLower
                                            fromDate.Format = DateTimePickerFormat.Custom
                                            fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss"
                                            fromDate.Value = Date.Now
                                            toDate.Format = DateTimePickerFormat.Custom
                                            toDate.CustomFormat = "dd/MM/yyyy HH:mm:ss"
                                            toDate.Value = Date.Now
                                        Case Else
                                            fromDate.Format = DateTimePickerFormat.Custom
                                            fromDate.CustomFormat = "dd/MM/yyyy"

                                            toDate.Format = DateTimePickerFormat.Custom
                                            toDate.CustomFormat = "dd/MM/yyyy"
                                    End Select

                                    If initvalue.Length > 0 Then
                                        ' Any stored range is shown as a Custom period, and both
                                        ' pickers are set from the stored text.
                                        cmbPeriod.SelectedItem = "Custom"

                                        Select Case DateType.ToLower
                                            Case ("Working Date").ToLower
                                                Dim stringfromToDate As String = initvalue
                                                ' A date-only range "dd/MM/yyyy TO dd/MM/yyyy" is 24
                                                ' characters long. It is widened to the 42-character
                                                ' form with 00:00:00 times. The second date starts
                                                ' at index 14, just after the 10-character date and
                                                ' " TO ".
                                                If stringfromToDate.Length < 25 Then
                                                    stringfromToDate = initvalue.Substring(0, 10) & " 00:00:00 TO "
                                                    stringfromToDate = stringfromToDate & initvalue.Substring(14, 10) & " 00:00:00"
                                                End If
                                                ' In the 42-character form, the start is characters
                                                ' 0 to 18. The end begins at 23, after the
                                                ' 19-character start and " TO ".
                                                fromDate.Text = Date.Parse(stringfromToDate.Substring(0, 19))
                                                toDate.Text = Date.Parse(stringfromToDate.Substring(23, 19))
                                            Case Else
                                                Dim stringfromToDatex As String = initvalue
                                                ' A stored date-time range longer than 25 characters
                                                ' is cut down to "date TO date". Its second date
                                                ' starts at index 23, and the times are dropped.
                                                If stringfromToDatex.Length > 25 Then
                                                    stringfromToDatex = initvalue.Substring(0, 10) & " TO "
                                                    stringfromToDatex = stringfromToDatex & initvalue.Substring(23, 10)
                                                End If
                                                ' In the 24-character form, the start date is at
                                                ' index 0 and the end date at index 14.
                                                fromDate.Text = Date.Parse(stringfromToDatex.Substring(0, 10))
                                                toDate.Text = Date.Parse(stringfromToDatex.Substring(14, 10))
                                        End Select

                                    Else
                                        ' An empty stored value defaults to the Today period, with
                                        ' both ends set to now or to today depending on DateType.
                                        cmbPeriod.SelectedItem = "Today"
                                        Select Case DateType.ToLower
                                            Case ("Working Date").ToLower
                                                fromDate.Text = Date.Now
                                                toDate.Text = Date.Now
                                            Case Else
                                                fromDate.Text = Date.Today
                                                toDate.Text = Date.Today
                                        End Select

                                    End If

                                End If
                        End Select
                    End If
                Case ("Date").ToLower
                    Dim optionValue As String
                    ' Both checks are needed: Substring(0, 2) needs at least two characters, and
                    ' the lookups need optionListOf.
                    If groupString.Length > 1 AndAlso optionListOf IsNot Nothing Then
                        optionValue = talderexGV.talderexListObject(optionListOf, "=", "Value", groupString.Substring(0, 2), "ListingPeriod", "", "", "")
                        ' Only the text before the first "_" of the looked-up value is kept, and
                        ' groupString is joined on. For example, "P_Q" becomes "P_" followed by
                        ' groupString. That key is then used for a second "+" lookup.
                        optionValue = optionValue.Split("_")(0) & "_" & groupString
                        optionValue = talderexGV.talderexListObject(optionListOf, "+", "Value;" & optionValue & "", groupString.Substring(0, 2), "ListingPeriod", "", "", "")
                    End If
                    Dim initvaluex As String = dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value
                    dgvCurrent.Location = New Point(0, 26)
                    ' The grid first takes the full height with every panel hidden. A value of
                    ' "Current" leaves it that way, with no date editor.
                    dgvCurrent.Size = New Point(Me.Width, Me.Height)
                    dgvOptions.Visible = False
                    pnlMasterCode.Visible = False
                    pnlPeriod.Visible = False
                    pnlText.Visible = False
                    pnlDate.Visible = False
                    If initvaluex.ToLower <> "Current".ToLower Then
                        dgvCurrent.Location = New Point(0, 26)
                        ' Other values shrink the grid by 100 and open the date panel in the
                        ' shared bottom slot.
                        dgvCurrent.Size = New Point(Me.Width, Me.Height - 100)

                        pnlDate.Location = New Point(0, Me.Height - 70)
                        pnlDate.Size = New Point(Me.Width, Me.Height - 530)
                        pnlDate.Visible = True

                        If initvaluex.Length > 0 Then
                            ' A stored value is parsed back into the picker. An empty one defaults
                            ' to today.
                            dtpDate.Text = Date.Parse(initvaluex)
                        Else
                            dtpDate.Text = Date.Today
                        End If
                    End If
                Case Else
                    ' Unknown types get a full-height grid and no editor. dgvOptions is still
                    ' repositioned, but it stays hidden.
                    dgvCurrent.Location = New Point(0, 26)
                    dgvCurrent.Size = New Point(Me.Width, Me.Height)

                    dgvOptions.Location = New Point(40, Me.Height - 170)
                    dgvOptions.Size = New Point(480, Me.Height - 460)

                    dgvOptions.Visible = False
                    pnlMasterCode.Visible = False
                    pnlPeriod.Visible = False
                    pnlDate.Visible = False
                    pnlText.Visible = False

            End Select

            ' True is reached only when every step of the chosen branch finished without throwing.
            Return True
        Catch ex As Exception
            ' Any failure, whether a missing column, a bad parse or a query error, is passed to
            ' the shared handler, and the caller gets False instead of an exception.
            renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
        End Try
    End Function
End Class
