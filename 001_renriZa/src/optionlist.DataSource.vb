' The partial optionlist user control fills its option grids from either a MySQL table or an
' in-memory list, and writes date-picker choices back into the selected grid row. setDataSource
' uses the part of groupString before the first "-" to choose the source: a fixed set of codes
' reads rows from a database table, and every other code filters mlist. tsbSet_Click checks the
' same code set to choose between saveData and saveCurrent. The fldId of the selected dgvCurrent
' row then picks the dlist entries shown in dgvOptions, and locateCurrentID runs last. The date
' handlers expect dgvCurrent to have a selected row with fldType and fldValue columns.
Option Explicit On
Imports System.Data
Imports MySql.Data.MySqlClient
Imports System.Collections.Generic

Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Sets the retain combo state in setDataSource: 0 selects the first item, 1 the second, and 2
    ''' selects the first item and locks the combo. Any other value leaves the current selection and
    ''' keeps the combo enabled.
    ''' </summary>
    Private SaveValue As Integer

    ''' <summary>
    ''' Although it is a read-only property, reading it rebinds both grids. It returns True on
    ''' success and False after any exception has gone to talderexErrorHandler.
    ''' </summary>
    Public ReadOnly Property setDataSource() As Boolean
        Get
            Try
                Dim rCountFilter As Integer
                Dim retString As String
                Dim mbList As List(Of talderexRAFiles) = Nothing
                Dim dbtbl As DataTable = Nothing
                Dim pFilter As String()
                'get list
                Dim tListString As String
                Dim dfTable As String
                Dim terminal As String
                Dim uList As List(Of talderexRAFiles)

                ' The combo is re-enabled first, so only SaveValue 2 leaves it locked after a
                ' previous load.
                tscbRetain.Enabled = True
                Select Case SaveValue
                    Case 0
                        tscbRetain.SelectedIndex = 0
                    Case 1
                        tscbRetain.SelectedIndex = 1
                    Case 2
                        tscbRetain.SelectedIndex = 0
                        tscbRetain.Enabled = False
                End Select

                ' A code with no "-" such as "0012" splits into one part and is handled here. A
                ' group such as "2010-Transaction" splits into two parts and takes the Else
                ' branch.
                If groupString.Split("-").Length = 1 Then
                    Select Case groupString.Split("-")(0)
                        'these are application, current terminal
                        Case "0010"
                            ' The table name is the TableTerminal value for this code in
                            ' dlistInfoplus, prefixed by the talderex database name. Missing
                            ' productId or counterNo values become empty strings and are escaped
                            ' before they are added to the query.
                            dfTable = talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", groupString.Split("-")(0), "", "TableTerminal", "", "")

                            dbtbl = talderexDbsTool.GetListTable("SELECT fldGroup, fldId, fldType, fldDescription, fldValue FROM " & dfTable & " WHERE fldid = '" & MySqlHelper.EscapeString(If(renriZaVariables.galreniaDictionary("productId"), "")) & "' AND fldgroup = '" & MySqlHelper.EscapeString(If(renriZaVariables.galreniaDictionary("counterNo"), "")) & "'", 1, False)

                        Case "0012", "0013", "0014", "0015", "0016", "0034", "0040", "0041", "3600", "6800", "7000", "7100", "J600"

                            ' terminal holds a table name, and its text before the first
                            ' underscore selects the database. For example, a table named "abc_x"
                            ' is read from the database returned for "abc".
                            terminal = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", groupString.Split("-")(0), "", "TableDefaults", "", "")
                            dfTable = talderexGV.talderexDatabaseName(terminal.Split("_")(0), False, "") & "." & terminal
                            dbtbl = talderexDbsTool.GetListTable("SELECT fldGroup, fldId, fldType, fldDescription, fldValue FROM " & dfTable & " WHERE fldgroup = '" & MySqlHelper.EscapeString(groupString.Split("-")(0)) & "' ORDER BY mautono", 1, False)

                            Select Case renriZaVariables.galreniaDictionary("versionName")
                                Case "CQ", "DN", "IT", "MC", "TL", "TS"
                                    ' For the listed version names, only the first row described
                                    ' as Inventory is removed. This relies on the query having
                                    ' returned a table.
                                    Dim tRows() As DataRow = dbtbl.Select("flddescription = 'Inventory'")
                                    If tRows.Length > 0 Then
                                        dbtbl.Rows.Remove(tRows(0))
                                    End If
                            End Select

                        Case Else
                            ' Any other single-part code takes its rows from mlist and never
                            ' touches the database.
                            mbList = talderexGV.talderexListObject(mlist, "=", "List", groupString, idString, "", "", "")

                    End Select
                Else
                    'filtering is at group-id level
                    Select Case groupString.Split("-")(0)
                        Case "0022"
                            ' Code 0022 uses the same group and id lookup as single-part codes
                            ' instead of the predicate filter below.
                            mbList = talderexGV.talderexListObject(mlist, "=", "List", groupString, idString, "", "", "")
                        Case Else
                            ' PredicateWrapper passes the group and id pair to
                            ' talderexFindFiltersList for each item in mlist, and FindAll keeps
                            ' the items it accepts.
                            pFilter = {groupString, idString}
                            mbList = mlist.FindAll(New PredicateWrapper(Of talderexRAFiles, String())(pFilter, AddressOf talderexFindFiltersList))
                    End Select
                    'get condition list for the groupString...period_mdate) 
                    Select Case groupString.ToLower
                        ' Both sides are lowercased, so this match ignores case. Each listed group
                        ' runs the Period_mdate call on the filtered list.
                        Case "2010-Transaction".ToLower, "2110-Transaction".ToLower, "2210-Transaction".ToLower, "2310-Transaction".ToLower, "2410-Transaction".ToLower, "2011-Transaction".ToLower, _
                             "2111-Transaction".ToLower, "2211-Transaction".ToLower, "2311-Transaction".ToLower, "2411-Transaction".ToLower, "2011-Inventory".ToLower, "2111-Inventory".ToLower, "2211-Inventory".ToLower, "2311-Inventory".ToLower, "2411-Inventory".ToLower, _
                             "2511-Inventory".ToLower, "2611-Inventory".ToLower, "2711-Inventory".ToLower, "2811-Inventory".ToLower, "2911-Inventory".ToLower, "3010-Inventory".ToLower, _
                             "3110-Inventory".ToLower, "3210-Inventory".ToLower, "4110-Transaction".ToLower, "7511-Inventory".ToLower, "7610-Inventory".ToLower, "7710-Inventory".ToLower, "7810-Inventory".ToLower, _
                             "7610-Transaction".ToLower, "7710-Transaction".ToLower, "7810-Transaction".ToLower
                            rCountFilter = talderexGV.talderexListObject(mbList, "-", "List", groupString, "Period_mdate", "", "", "")
                        Case "4110-ValueDate".ToLower
                            rCountFilter = talderexGV.talderexListObject(mbList, "-", "List", groupString, "Period_mdate", "", "", "")
                            ' 4110-ValueDate runs the call twice, first with the full group string
                            ' and then with only "4110". The second result replaces the first.
                            rCountFilter = talderexGV.talderexListObject(mbList, "-", "List", groupString.Split("-")(0), "Period_mdate", "", "", "")
                    End Select
                End If
                Select Case groupString.Split("-")(0)
                    ' This code list must match the table-backed cases above and the list in
                    ' tsbSet_Click. These groups bind a DataTable, and all others bind the
                    ' filtered talderexRAFiles list.
                    Case "0010", "0012", "0013", "0014", "0015", "0016", "0034", "0040", "0041", "3600", "6800", "7000", "7100", "J600"
                        dgvCurrent.DataSource = dbtbl

                        If Not dbtbl Is Nothing Then
                            If dbtbl.Rows.Count > 0 Then
                                ' listSno is hidden only when the table exists and has rows. A
                                ' null table just leaves the grid unbound.
                                dgvCurrent.Columns("listSno").Visible = False
                            End If
                        End If
                    Case Else
                        dgvCurrent.DataSource = mbList
                End Select
                'field type which is not available from galreniaTransctrl
                Select Case groupString.Split("-")(0)
                    ' For the "05" prefix, each Inventory client setting marked DISABLE triggers a
                    ' lookup of its matching field in mlist. When several settings are disabled,
                    ' the later lookup replaces the earlier one in tListString.
                    Case "05"
                        If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", "", "", "", "ItemImage") = "DISABLE" Then _
                        tListString = talderexGV.talderexListObject(mlist, "-", "Item", groupString, "ThumbImage", "", "", "")
                        If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", "", "", "", "Barcode") = "DISABLE" Then _
                        tListString = talderexGV.talderexListObject(mlist, "-", "Item", groupString, "DefaultBarcode", "", "", "")
                        If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", "", "", "", "SerialNumber") = "DISABLE" Then _
                        tListString = talderexGV.talderexListObject(mlist, "-", "Item", groupString, "EnableSerial", "", "", "")
                End Select


                retString = String.Empty
                ' The fldId of the first selected row keys the dlist lookup for dgvOptions. If no
                ' row is selected, dgvOptions keeps its previous source.
                If dgvCurrent.SelectedRows.Count > 0 Then
                    retString = dgvCurrent.Rows(dgvCurrent.SelectedRows(0).Index).Cells("fldId").Value
                    uList = talderexGV.talderexListObject(dlist, "=", "List", groupString, retString, "", "", "")
                    dgvOptions.DataSource = uList
                End If
                ' This runs after both grids are bound, so it sees the new data.
                Me.locateCurrentID()

                Return True
            Catch ex As Exception
                renriZaVariables.talderexErrorHandler(ex)
                Return False
            Finally

            End Try
        End Get
    End Property

    ''' <summary>
    ''' validatePeriod always returns True, so the early exit is not taken. The value is written as
    ''' the two pickers' Text joined by " TO ", with no check on fldType.
    ''' </summary>
    Private Sub toDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toDate.ValueChanged
        Try
            If Not validatePeriod() Then
                Me.toDate.Focus()
                Exit Sub
            End If
            ' This throws when no row is selected, and the exception goes to the error handler.
            Me.dgvCurrent.Item(Me.dgvCurrent.Columns("fldValue").Index, Me.dgvCurrent.SelectedRows(0).Index).Value = Me.fromDate.Text & " TO " & Me.toDate.Text
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub fromDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fromDate.ValueChanged
        Try
            Select Case groupString
                ' Monthly groups snap to a whole month. The first of the picked month becomes the
                ' start, and the first of the next month minus one day becomes the end, so a day
                ' in February of a leap year gives the 1st through the 29th. The dates are
                ' converted with & rather than taken from the pickers' Text.
                Case "8311-MonthlyAttendance", "8512-MonthlySalary"
                    Dim dtime As Date
                    dtime = fromDate.Value
                    dtime = New Date(dtime.Year, dtime.Month, 1)
                    If Me.dgvCurrent.Item(Me.dgvCurrent.Columns("fldType").Index, Me.dgvCurrent.SelectedRows(0).Index).Value = "Period" Then
                        Me.dgvCurrent.Item(Me.dgvCurrent.Columns("fldValue").Index, Me.dgvCurrent.SelectedRows(0).Index).Value = dtime & " TO " & dtime.AddMonths(1).AddDays(-1)
                    End If
                Case Else
                    ' Other groups write the range only when the selected row's fldType is Period.
                    If Me.dgvCurrent.Item(Me.dgvCurrent.Columns("fldType").Index, Me.dgvCurrent.SelectedRows(0).Index).Value = "Period" Then
                        Me.dgvCurrent.Item(Me.dgvCurrent.Columns("fldValue").Index, Me.dgvCurrent.SelectedRows(0).Index).Value = Me.fromDate.Text & " TO " & Me.toDate.Text
                    End If

            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub dtpDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpDate.ValueChanged
        Try
            ' The single date picker writes its Text into fldValue whatever the row's type is.
            Me.dgvCurrent.Item(Me.dgvCurrent.Columns("fldValue").Index, Me.dgvCurrent.SelectedRows(0).Index).Value = Me.dtpDate.Text
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Only True is ever assigned, so both returns give True.
    ''' </summary>
    Public Function validatePeriod() As Boolean
        validatePeriod = True

        Try
            Return validatePeriod
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return validatePeriod
        Finally
        End Try
    End Function

    Private Sub tsbSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbSet.Click
        Try
            ' The code list must stay the same as the table-backed cases in setDataSource.
            ' Otherwise rows loaded from a table would be saved through the list path, or the
            ' reverse.
            Select Case groupString.Split("-")(0)
                Case "0010", "0012", "0013", "0014", "0015", "0016", "0034", "0040", "0041", "3600", "6800", "7000", "7100", "J600"
                    saveData()
                Case Else
                    saveCurrent()
            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

End Class
