' Shows or prints Crystal reports and handles the MDI parent's menu panel, tab, search and
' favourite events. The report property loads a report file and binds a DataSet to it. It picks a
' printer from a settings file and the installed printers, then either hosts a viewer in the given
' form or prints straight away. The viewer and report are kept in the shared fields crViewer and
' myReport, so each call replaces what the previous call left. Menu panels are 35 high when
' collapsed; expanded, they are 20 per child control plus 20. The favourite and recent-use edits
' rewrite a "head:tail#extra" description that is kept in editList.
Imports System.ComponentModel

Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms
Imports System.Drawing.Printing
Imports System.IO
Imports renriZa.renriZaVariables


Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Default property with side effects: each call disposes the previous viewer and report, so
    ''' only one report is held at a time. Returns False after passing any exception to
    ''' talderexErrorHandler, including a malformed printer entry.
    ''' </summary>
    Default Public ReadOnly Property talderexReportDisplay(ReportFile As String, reportDataSource As DataSet, pForm As Form, Optional printerName As String = Nothing, Optional crViewFlag As Boolean = True) As Boolean
        Get
            Try
                ' The previous viewer and report are released before new instances are put in the
                ' same fields.
                If crViewer IsNot Nothing Then
                    crViewer.Dispose()
                End If
                If myReport IsNot Nothing Then
                    myReport.Close()
                    myReport.Dispose()
                End If
                crViewer = New CrystalReportViewer()
                myReport = New ReportDocument()

                myReport.Load(ReportFile)

                myReport.SetDataSource(reportDataSource)

                ' The settings file path comes from talderexFileName; when no file exists there,
                ' the printerName argument is used unchanged.
                Dim iniFileName As String = talderexGV.talderexFileName("repPrinter", 1, 2, "", "")
                Dim printerSettings As Array = {}
                Dim chosenPrinter As String
                Dim targetPrinter As String = Nothing
                chosenPrinter = printerName
                Dim lineCount As Integer
                If My.Computer.FileSystem.FileExists(iniFileName) = True Then
                    ' Entries are split on "|" and fields on ";". The first field names the entry,
                    ' and the fields after it are "report:printer" pairs. Example:
                    ' "PrinterName;invoice:HP1;stock:LBL" with ReportFile "C:\r\Invoice.rpt" gives
                    ' the base name "invoice", which matches the first pair, so chosenPrinter
                    ' becomes "HP1".
                    printerSettings = File.ReadAllText(iniFileName).Split("|")
                    For lineCount = 0 To printerSettings.Length - 1
                        ' Only the first entry whose key is PrinterName, ignoring case, is read.
                        ' Exit For at the end of its block skips any later entries.
                        If printerSettings(lineCount).ToString.Split(";")(0).Trim.ToLower = "PrinterName".ToLower Then
                            targetPrinter = printerSettings(lineCount)
                            Dim targetPrinterList As String() = targetPrinter.Split(";")
                            For Each prtLine In targetPrinterList
                                If Path.GetFileNameWithoutExtension(ReportFile).ToLower = prtLine.Split(":")(0).Trim.ToLower Then
                                    ' The printer text after the colon is not trimmed, so any
                                    ' spaces in the file stay part of the name that must match
                                    ' below.
                                    chosenPrinter = prtLine.Split(":")(1)
                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    Next
                End If
                If chosenPrinter IsNot Nothing Then
                    ' Each installed printer name is split on "_", and one of its pieces must
                    ' equal chosenPrinter, ignoring case. For example, "Office_HP1" matches "hp1",
                    ' and a name with no underscore must match whole. Exit For only leaves the
                    ' inner loop, so a later matching printer overrides an earlier one.
                    For Each prtName In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                        If prtName.ToString().Split("_").Length > 0 Then
                            For Each prtLine In prtName.ToString.Split("_")
                                If prtLine.ToLower = chosenPrinter.ToLower Then
                                    myReport.PrintOptions.PrinterName = prtName
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
                If crViewFlag = True Then
                    ' A "Close" button is added to every ToolStrip directly inside the viewer.
                    ' Clicking it runs Close_Click, which works on the active MDI child rather
                    ' than on pForm.
                    For Each item As Control In crViewer.Controls
                        If TypeOf (item) Is ToolStrip Then
                            Dim closeButton As New System.Windows.Forms.ToolStripButton()
                            closeButton.Text = "Close"
                            CType(item, ToolStrip).Items.Add(closeButton)
                            AddHandler closeButton.Click, AddressOf Close_Click
                        End If
                    Next

                    crViewer.ReportSource = myReport
                    crViewer.DisplayStatusBar = False
                    crViewer.ShowLogo = False

                    crViewer.ShowExportButton = True

                    crViewer.ShowParameterPanelButton = False
                    crViewer.ShowGroupTreeButton = False
                    crViewer.ShowRefreshButton = False
                    crViewer.ShowZoomButton = True
                    crViewer.EnableDrillDown = False
                    crViewer.ShowCloseButton = False
                    crViewer.ToolPanelView = ToolPanelViewType.None
                    crViewer.ShowCopyButton = False

                    ' The viewer takes pForm's size at this moment and is shown on top of that
                    ' form's other controls.
                    crViewer.Size = pForm.Size
                    crViewer.Parent = pForm
                    crViewer.Show()
                    crViewer.BringToFront()
                Else
                    ' Printing path: one copy, uncollated, with start and end page 0, which
                    ' Crystal treats as all pages. The report is then closed and disposed at once.
                    myReport.PrintToPrinter(1, False, 0, 0)
                    myReport.Close()
                    myReport.Dispose()
                End If
                Return True
            Catch ex As Exception
                talderexErrorHandler(ex)
                Return False
            Finally
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Disposes every CrystalReportViewer found directly in the active MDI child's Controls. With
    ''' no active child, the exception goes to talderexErrorHandler.
    ''' </summary>
    Private Sub Close_Click()
        Try
            For Each item In ActiveMdiChild.Controls
                If TypeOf (item) Is CrystalReportViewer Then
                    item.Dispose()
                End If
            Next
            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub optionlist1_VariableChanged(ByVal varValue As Boolean) Handles optionlist1.VariableChanged
        Try
            ' Only codes "0010", "0011" and "0012" act here. All three refresh the title, but only
            ' "0010" reloads the financial year.
            Select Case mdiFrmCall(0)
                Case "0010", "0011", "0012"
                    If (mdiFrmCall(0) = "0010") Then
                        galreniaDictionary("financialYear") = Me.talderexGV.talderexListObject(mlistCustom, "=", "Value", "0011", galreniaDictionary("companyId"), "", "", "")
                        Dim selectedValue As String = galreniaDictionary("financialYear").ToLower

                        If selectedValue = "Current Year".ToLower Then
                            galreniaDictionary("databaseYear") = "talderex_curr"
                        Else
                            ' For any year other than Current Year, the first three letters are
                            ' lowercased and joined by "_" to the second space-separated word. For
                            ' example, "Apr 2023" becomes "apr_2023". A value with no space or
                            ' under three characters throws, and the error goes to the handler.
                            galreniaDictionary("databaseYear") = galreniaDictionary("financialYear").Substring(0, 3).ToLower & "_" & galreniaDictionary("financialYear").Split(" ")(1).Trim

                        End If
                        ' Client details are reloaded for the new year first, then all child forms
                        ' are closed, and then the menus are rebuilt for the user's fldValue.
                        setClientDtails()
                        CloseAllToolStripMenuItem.PerformClick()
                        Me.setMenuList(userSpec.fldValue)
                    End If
                    ' The title joins the counter, company, financial year, user group and today's
                    ' date. Between parts it puts "║" with five spaces on each side.
                    Me.Text = "InfoPlus" & Space(5) & "║" & Space(5) & "Terminal: " & galreniaDictionary("counterNo") & Space(5) & "║" & Space(5) & galreniaDictionary("companyName") & Space(5) & "║" & Space(5) & galreniaDictionary("financialYear") & Space(5) & "║" & Space(5) & userSpec.fldGroup & Space(5) & "║" & Space(5) & Now.Date
            End Select
            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub TabForms_CloseButtonClick(sender As Object, e As CancelEventArgs) Handles TabForms.CloseButtonClick
        Try
            ' The Home Page tab can never be closed. Other tabs close only when the button is
            ' DeepSkyBlue and the form stored in the tab's Tag doesn't have
            ' AccessibleDefaultActionDescription set to "false", ignoring case; one never set closes.
            If TabForms.SelectedTab.Text.Trim <> "Home Page" Then
                If CType(sender, Button).BackColor = Color.DeepSkyBlue Then
                    Dim tempForm As Form = TabForms.SelectedTab.Tag
                    ' Appending "" turns a Nothing description into an empty string, so ToLower
                    ' cannot throw and the form closes.
                    If (tempForm.AccessibleDefaultActionDescription & "").ToLower <> "False".ToLower Then
                        tempForm.Close()
                    Else
                        e.Cancel = True
                    End If

                Else
                    e.Cancel = True
                End If
            Else
                e.Cancel = True
            End If
            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub expandButtonClick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim senderButton As Button = sender
            Dim pForm As Form = senderButton.FindForm
            ' The panel name is "pnl" plus the button name after its first three characters, so
            ' "btnSales" maps to "pnlSales". Find searches every descendant of the button's form.
            ' If no panel matches, indexing (0) throws and the error goes to the handler.
            Dim pnlName As String = "pnl" & senderButton.Name.Substring(3)
            Dim pnlControl As Panel = pForm.Controls.Find(pnlName, True)(0)
            If senderButton.Text = "Expand All" Then
                senderButton.Text = "Collapse All"
                senderButton.Image = System.Drawing.Image.FromFile(IO.Path.Combine(Me.talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", ""), "collapse.gif"))

                ' Expanding sizes each child panel, except the favourite and recent panels, to 20
                ' per control plus 20; a panel with 4 links becomes 100 high. Every child that is
                ' not a panel is cast to Button, so any other control type throws partway through
                ' the loop.
                For Each item As Control In pnlControl.Controls
                    If TypeOf (item) Is Panel Then
                        Dim itemPnl As Panel = item
                        Select Case itemPnl.Name.ToLower
                            Case "pnlFavourite".ToLower, "pnlRecent".ToLower
                            Case Else
                                itemPnl.Height = (item.Controls.Count * 20) + 20
                        End Select
                    Else
                        CType(item, Button).Image = System.Drawing.Image.FromFile(IO.Path.Combine(Me.talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", ""), "collapse.gif"))
                    End If
                Next

            Else
                senderButton.Text = "Expand All"
                senderButton.Image = System.Drawing.Image.FromFile(IO.Path.Combine(Me.talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", ""), "expand.gif"))
                ' Collapsing sets every child panel, except the favourite and recent panels, back
                ' to 35. That is the height menuHeadClick_Click reads as collapsed.
                For Each item As Control In pnlControl.Controls
                    If TypeOf (item) Is Panel Then
                        Dim itemPnl As Panel = item
                        Select Case itemPnl.Name.ToLower
                            Case "pnlFavourite".ToLower, "pnlRecent".ToLower
                            Case Else
                                itemPnl.Height = 35
                        End Select
                    Else
                        CType(item, Button).Image = System.Drawing.Image.FromFile(IO.Path.Combine(Me.talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", ""), "expand.gif"))
                    End If
                Next
            End If
            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub menuHeadClick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim pnlName As String = "pnl" & CType(sender, Button).Name.Substring(3)
            ' Unlike the expand-all handler, this one searches the whole MDI parent rather than
            ' only the sender's form.
            Dim pnlControl As Panel = Me.Controls.Find(pnlName, True)(0)
            Select Case pnlName.ToLower
                Case "pnlFavourite".ToLower, "pnlRecent".ToLower

                Case Else
                    ' Exactly 35 counts as collapsed, so the panel expands to 20 per child plus
                    ' 20. Any other height collapses it back to 35.
                    If pnlControl.Height = 35 Then
                        pnlControl.Height = (pnlControl.Controls.Count * 20) + 20
                        CType(sender, Button).Image = System.Drawing.Image.FromFile(IO.Path.Combine(Me.talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", ""), "collapse.gif"))
                    Else
                        pnlControl.Height = 35
                        CType(sender, Button).Image = System.Drawing.Image.FromFile(IO.Path.Combine(Me.talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", ""), "expand.gif"))
                    End If
            End Select
            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub menuItem_Click(sender As Object, e As EventArgs)
        Try
            ' Forwards the click unchanged to ClickHandler; any error it raises is reported here.
            ClickHandler(sender, e)
            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub menuItem_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Try

            ' Only the right button acts. It sets the first context-menu item's text and copies
            ' the sender's Tag onto cmMenuLink.
            Select Case e.Button
                Case MouseButtons.Right
                    ' LinkLabel is tested first because a LinkLabel is also a Label and would
                    ' otherwise take the Label branch.
                    If TypeOf sender Is LinkLabel Then
                        Dim senderObj As LinkLabel = sender
                        cmMenuLink.Items.Item(0).Text = "Add " & senderObj.Text & " to favourite"
                        cmMenuLink.Tag = senderObj.Tag
                    ElseIf TypeOf sender Is Label Then
                        Dim senderObj As Label = sender
                        ' Labels inside pnlFavourite get a Remove caption, and all other labels
                        ' get an Add-to-favourite caption.
                        If senderObj.Parent.Name.ToLower = "pnlFavourite".ToLower Then
                            cmMenuLink.Items.Item(0).Text = "Remove " & senderObj.Text
                        Else
                            cmMenuLink.Items.Item(0).Text = "Add " & senderObj.Text & " to favourite"
                        End If
                        cmMenuLink.Tag = senderObj.Tag
                    End If
            End Select
            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub menuItem_Clicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Try
            ' Only marks the link as visited; nothing is opened here.
            e.Link.Visited = True
            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub txtSearch_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    ' On Enter, the search panel is cleared and rebuilt from menulist. Entries
                    ' whose fldId equals their fldType or their fldGroup are skipped.
                    pnlSearch.Controls.Clear()
                    For Each menuItem In menulist
                        If menuItem.fldId <> menuItem.fldType And menuItem.fldId <> menuItem.fldGroup Then
                            ' InStr with CompareMethod.Text matches case-insensitively, and any
                            ' nonzero position counts as True. For an empty search text, InStr
                            ' returns the start position 1, so every remaining entry is listed.
                            If InStr(1, menuItem.fldId, txtSearch.Text, CompareMethod.Text) Then
                                setRRMenuPnl(menuItem, pnlSearch)
                            End If
                        End If
                    Next

                    If pnlSearch.Controls.Count = 0 Then
                        Dim searchLbl As New Label()
                        With searchLbl
                            .AutoSize = True
                            .Text = "No matching Menus"
                            .BackColor = Color.Transparent
                            ' Count is still 0 at this point, so the label is placed at Y = 10.
                            .Location = New Point(0, (pnlSearch.Controls.Count * 20) + 10)
                        End With
                        pnlSearch.Controls.Add(searchLbl)
                    End If
            End Select
            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' The description is split as "head:tail#extra#extra". With recentM True, the head becomes a
    ''' yyyyMMddHHmmss timestamp and the tail is kept. With recentM False, the tail becomes "FAV"
    ''' and the head is kept.
    ''' </summary>
    Private Sub markEditMenu(ByRef editItem As talderexRAFiles, ByVal recentM As Boolean)
        Try
            Dim replaceVal As String = String.Empty
            If recentM Then
                replaceVal = Now.ToString("yyyyMMddHHmmss")
            Else
                replaceVal = "FAV"
            End If
            Dim strValue As String = editItem.fldDescription
            ' The description already stored in editList for this fldId, if not empty, replaces
            ' the item's own description as the starting value. An empty result means the item is
            ' not yet in editList.
            Dim strCurrValue As String = talderexGV.talderexListObject(editList, "=", "Description", "", editItem.fldId, "", "", "")
            If strCurrValue.Length > 0 Then
                strValue = strCurrValue
            End If
            Dim valueList As String() = strValue.Split("#")
            Dim listValue As String() = (valueList(0)).Split(":")
            ' Examples with recentM False: "T1:abc#x" becomes "T1:FAV#x", and "abc" becomes
            ' "abc:FAV". With recentM True and no colon, only the timestamp is kept, so "abc"
            ' becomes just the timestamp.
            If listValue.Length > 1 Then
                If recentM Then
                    replaceVal = replaceVal & ":" & listValue(1)
                Else
                    replaceVal = listValue(0) & ":" & replaceVal
                End If
            Else
                If Not recentM Then
                    replaceVal = listValue(0) & ":" & replaceVal
                End If
            End If
            ' Each "#" segment after the first is appended back in its original order.
            If valueList.Length > 1 Then
                For counter = 1 To valueList.Length - 1
                    replaceVal = replaceVal & "#" & valueList(counter)
                Next
            End If
            If strCurrValue.Length = 0 Then
                ' ByRef: the caller's item gets the new description and is added to editList. An
                ' item already in the list is written through talderexListObject with "+" instead.
                editItem.fldDescription = replaceVal
                editList.Add(editItem)
            Else
                Dim skipValue As String = talderexGV.talderexListObject(editList, "+", "Description;" & replaceVal, editItem.fldGroup, editItem.fldId, "", "", editItem.fldType)
            End If
            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub removeEditMenu(ByRef editItem As talderexRAFiles)
        Try
            ' The item's own description is used here, and the value from editList serves only to
            ' decide between adding the item and updating it.
            Dim strValue As String = editItem.fldDescription
            Dim strCurrValue As String = talderexGV.talderexListObject(editList, "=", "Description", "", editItem.fldId, "", "", "")
            Dim valueList As String() = strValue.Split("#")
            Dim listValue As String() = (valueList(0)).Split(":")
            ' Drops ":tail" from the head and keeps the "#" segments, so "T1:FAV#x" becomes
            ' "T1#x".
            If listValue.Length > 1 Then
                strValue = listValue(0)
            End If
            If valueList.Length > 1 Then
                For counter = 1 To valueList.Length - 1
                    strValue = strValue & "#" & valueList(counter)
                Next
            End If
            If strCurrValue.Length = 0 Then
                editItem.fldDescription = strValue
                editList.Add(editItem)
            Else
                Dim skipValue As String = talderexGV.talderexListObject(editList, "+", "Description;" & strValue, editItem.fldGroup, editItem.fldId, "", "", editItem.fldType)
            End If
            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
End Class
