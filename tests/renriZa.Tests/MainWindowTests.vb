Imports System.Windows.Forms

''' <summary>
''' Every test class joins the xUnit collection "window", so they run one at a time and never use
''' the static renriZaVariables state, the open window or the database at the same moment.
''' </summary>
<Collection("window")>
Public Class MainWindowTests
    <Fact>
    Public Sub loginBuildsTheUsersMenusAndTitle()
        Dim window = loggedInWindow()
        Try
            ' These are exact and lower-bound counts for the seed's admin; an empty menu strip
            ' would mean the login built nothing.
            Assert.Equal(5, window.MenuStrip1.Items.Count)
            Assert.True(window.pnlHome.Visible)
            Assert.True(window.pnlExpandMainMenu.Controls.Count >= 5)
            Assert.True(window.pnlMasters.Controls.Count > 1)
            Assert.Contains("Terminal: 01", window.Text)
            Assert.Equal(renriZaVariables.galreniaDictionary("companyName"), window.lblClientCompany.Text)
            ' This keeps the equality above from passing on two empty strings.
            Assert.NotEmpty(window.lblClientCompany.Text)
        Finally
            ' The window is closed in Finally so a failed assertion does not leave it open under
            ' the next test.
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub wrongPasswordKeepsTheDialogAndBuildsNoMenu()
        ' Settings are loaded directly rather than through loggedInWindow, because this test
        ' drives the login itself.
        freshSettings()
        Dim window = startMainWindow()
        Try
            ' loginAs submits the wrong pair once, then presses Cancel when the Login dialog is
            ' offered again, so the call returns; answering collects the message box texts on the
            ' way.
            Dim shown = answering(Sub() clickLogin(window), loginAs("admin/wrong"))
            Assert.Contains("Invalid User Id / Password", shown)
            Assert.Empty(window.MenuStrip1.Items)
            Assert.False(window.pnlHome.Visible)
        Finally
            window.Close()
        End Try
    End Sub

    ''' <summary>
    ''' ClickHandler gets a Label tagged like a menu entry, with form code 0036 as the third
    ''' comma-separated field of fldValue, which is where clickMenu looks for codes.
    ''' </summary>
    Private Sub clickLogin(ByVal window As talderexMdiParent)
        window.ClickHandler(New Label With {.Tag = New talderexRAFiles With {.fldId = "Login", .fldValue = "0,Enable,0036,"}}, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub searchListsMatchesOrSaysNone()
        Dim window = loggedInWindow()
        Try
            window.txtSearch.Text = "year"
            ' The private KeyDown handler is called with Enter; the first control in pnlSearch is
            ' the heading, and the matches follow it.
            invoke(window, "txtSearch_KeyDown", window.txtSearch, New KeyEventArgs(Keys.Enter))
            Assert.Equal("Matching 'year'", window.pnlSearch.Controls(0).Text)
            Assert.True(window.pnlSearch.Controls.Count > 1)
            window.txtSearch.Text = "zzzz"
            invoke(window, "txtSearch_KeyDown", window.txtSearch, New KeyEventArgs(Keys.Enter))
            ' Single also proves that the earlier matches were cleared rather than left beside the
            ' new label.
            Assert.Equal("No matching Menus", window.pnlSearch.Controls.Cast(Of Control).Single.Text)
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub expandAllOpensAndCollapsesTheGroupPanels()
        Dim window = loggedInWindow()
        Try
            Dim expand As Button = window.btnExpandGroupMenu
            Dim before As String = expand.Text
            ' The first click opens the group panels and the second closes them, restoring the
            ' text and changing the height.
            invoke(window, "expandButtonClick_Click", expand, EventArgs.Empty)
            Assert.NotEqual(before, expand.Text)
            Assert.NotNull(expand.Image)
            Dim opened = window.pnlMasters.Height
            invoke(window, "expandButtonClick_Click", expand, EventArgs.Empty)
            Assert.Equal(before, expand.Text)
            Assert.NotEqual(opened, window.pnlMasters.Height)
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub favouritesAreAddedRemovedAndKeptAfterARestart()
        Dim window = loggedInWindow()
        Dim folder = renriZaVariables.settingsPath
        Dim label = window.pnlMasters.Controls.OfType(Of LinkLabel).First
        ' cmMenuLink is a private context menu; the right mouse-down below fills its first item
        ' for that label.
        Dim menuLink = CType(field(window, "cmMenuLink"), ContextMenuStrip)
        invoke(window, "menuItem_MouseDown", label, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
        Assert.Equal("Add " & label.Text & " to favourite", menuLink.Items(0).Text)
        menuLink.Items(0).PerformClick()
        Assert.True(window.pnlFavourite.Controls.OfType(Of Label).Any(Function(x) x.Text = label.Text))
        For Each code In {"0023", "0010"}
            answering(Sub() clickMenu(window, code))
        Next
        Dim recent = window.pnlRecent.Controls.OfType(Of Label).Select(Function(x) x.Text).ToList
        Assert.Contains("Company Profile", recent)
        Assert.Contains("Test Connection", recent)
        window.Close()

        ' The second window keeps the same settings folder, because loggedInWindow would copy
        ' fresh settings; that way only what the first window saved can bring the favourite back.
        renriZaVariables.settingsPath = folder
        renriZaVariables.talderexLoadSettings()
        window = startMainWindow()
        answering(Sub() clickLogin(window), loginAs("admin/admin123"))
        Try
            Dim favourite = window.pnlFavourite.Controls.OfType(Of Label).First(Function(x) x.Text = label.Text)
            invoke(window, "menuItem_MouseDown", favourite, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
            ' The menu is read again because the new window has its own.
            menuLink = CType(field(window, "cmMenuLink"), ContextMenuStrip)
            Assert.Equal("Remove " & label.Text, menuLink.Items(0).Text)
            menuLink.Items(0).PerformClick()
            Assert.False(window.pnlFavourite.Controls.OfType(Of Label).Any(Function(x) x.Text = label.Text))
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub aModuleFormOpensOnceInATabThatClosesButHomeStays()
        Dim window = loggedInWindow()
        Try
            clickMenu(window, "6517")
            ' A second click on 6517 adds no tab, leaving two pages: Home and the form, which sits
            ' maximized in the page's Tag.
            clickMenu(window, "6517")
            pump()
            Assert.Equal(2, window.TabForms.TabPages.Count)
            Assert.Equal(FormWindowState.Maximized, CType(window.TabForms.TabPages(1).Tag, Form).WindowState)
            Assert.False(window.pnlHome.Visible)
            Dim closeButton As New Button With {.BackColor = Color.DeepSkyBlue}
            window.TabForms.SelectedIndex = 0
            Assert.True(window.pnlHome.Visible)
            ' Run with Home selected, the close handler must leave Home in place; the final check
            ' shows that only tabHome remains.
            invoke(window, "TabForms_CloseButtonClick", closeButton, New System.ComponentModel.CancelEventArgs)
            window.TabForms.SelectedIndex = 1
            CType(window.TabForms.TabPages(1).Tag, Form).AccessibleDefaultActionDescription = Nothing
            invoke(window, "TabForms_CloseButtonClick", closeButton, New System.ComponentModel.CancelEventArgs)
            pump()
            Assert.Equal("tabHome", window.TabForms.TabPages.Cast(Of TabPage).Single.Name)
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub rightDoubleClickOnALookupCodeOpensItsMasterScreenWithThatCode()
        Dim window = loggedInWindow()
        Try
            ' The TextBox's text, "s" or "i", goes to masterDetails, which opens the lookup list
            ' for kind 01 or 05.
            Dim list = window.lstMasterCodeList1, box As New TextBox
            window.Controls.Add(box)
            For Each kind In {"01", "05"}
                box.Text = If(kind = "01", "s", "i")
                Assert.Null(New talderexDatabaseTools().masterDetails(box, True, kind, "", False, If(kind = "01", "CodeList", "CodeListProduct"), False, "PID"))
                For Each row In {0, 1}
                    Dim limit = Now.AddSeconds(15)
                    ' The list fills as messages are pumped, so this waits up to 15 seconds for
                    ' two rows and for a code of the current kind in the row, e.g. 0101-... for
                    ' 01; past the deadline the assertions fail instead of hanging.
                    Do : pump(3) : Loop While (list.codeListGrid.Rows.Count < 2 OrElse Not CStr(list.codeListGrid(0, row).Value).StartsWith(kind)) AndAlso Now < limit
                    invoke(list, "codeListGrid_CellMouseDoubleClick", list.codeListGrid, New DataGridViewCellMouseEventArgs(0, row, 0, 0, New MouseEventArgs(MouseButtons.Right, 2, 0, 0, 0)))
                    pump()
                    ' Both customer rows leave 2 pages, so the second row reuses the Customers
                    ' screen; products then add a third page beside it.
                    Assert.Equal(If(kind = "01", 2, 3), window.TabForms.TabPages.Count)
                    Dim master = CType(window.TabForms.SelectedTab.Tag, Form)
                    Assert.Equal(If(kind = "01", "Customers", "Products"), master.Text.Trim)
                    Dim record = CType(master.Controls.OfType(Of DataGridView).Single.DataSource, DataTable)
                    ' The opened record holds the clicked code, read from flddebtorid or
                    ' fldproductid.
                    Assert.Equal(list.codeListGrid(0, row).Value, record.Rows(0)(If(kind = "01", "flddebtorid", "fldproductid")))
                Next
            Next
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub connectionTestSaysConnected()
        Dim window = loggedInWindow()
        Try
            Assert.Contains("Connected to Host!", answering(Sub() clickMenu(window, "0023")))
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub disabledMenusDoNotOpenInAPastYear()
        Dim window = loggedInWindow()
        Try
            renriZaVariables.galreniaDictionary("databaseYear") = "pre_2025"
            Dim dialogs As Integer = 0
            ' Only modal dialogs that are not message boxes reach the handler, such as the
            ' confirmation that post answers for 0030, so zero means none opened in the past year.
            answering(Sub() clickMenu(window, "0030"), Function(d) As Boolean
                                                             dialogs += 1
                                                             d.Close()
                                                             Return True
                                                         End Function)
            Assert.Equal(0, dialogs)
        Finally
            window.Close()
        End Try
    End Sub
End Class
