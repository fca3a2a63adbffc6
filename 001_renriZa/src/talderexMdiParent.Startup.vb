Imports System.ComponentModel
Imports System.IO
Imports renriZa.renriZaVariables

Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Menu entries whose group is talderexMainMenu are the main-menu heads; the items under a head
    ''' carry the head's id as their type, and those in talderexGroupMenu feed the favourite and
    ''' recent panels.
    ''' </summary>
    Private ReadOnly talderexMainMenu As String = "MainMenu"
    Private ReadOnly talderexGroupMenu As String = "Menu"

    Public Sub New()
        InitializeComponent()
        talderexGV = New renriZaVariables
        mdiFrmCall = {"", ""}
        userSpec = New talderexRAFiles
        menulist = New List(Of talderexRAFiles)
        editList = New List(Of talderexRAFiles)
        bw = New BackgroundWorker
        cmMenuLink = New ContextMenuStrip
        cmMenuLink.Items.Add("Add to favourite", Nothing, AddressOf cmMenuLink_Click)
        lstMasterCodeList1 = New lstMasterCodeList With {.Name = "lstMasterCodeList1", .Visible = False, .TabIndex = 900}
        optionlist1 = New optionlist With {.Name = "optionlist1", .Visible = False, .TabIndex = 901}
        Controls.Add(lstMasterCodeList1)
        Controls.Add(optionlist1)
        AddHandler Me.Shown, AddressOf talderexMdiParent_Shown
        ActiveControl = txtSearch
    End Sub

    ''' <summary>
    ''' Checks the licence through activateMethods: anything short of "ServerOk" opens only the
    ''' activation panel; otherwise internalCheck runs and the Login dialog (menu 0036) builds the
    ''' user's menus.
    ''' </summary>
    Private Sub talderexMdiParent_Start(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            tsbDateTime.Text = Now.ToString("dd/MM/yyyy HH:mm")
            Dim activateClass As Type = talderexGV.talderexSwitch("6517", "activateMethods")
            Dim activateObject As Object = Activator.CreateInstance(activateClass)
            galreniaDictionary("startupString") = activateClass.GetMethod("INFOsaisValidation").Invoke(activateObject, Nothing)
            pnlLoading.Visible = False
            If galreniaDictionary("startupString") <> "ServerOk" Then
                ClickHandler(New Label With {.Tag = New talderexRAFiles With {.fldId = "Activation", .fldValue = "0,Enable,6517,"}}, EventArgs.Empty)
                Exit Sub
            End If
            activateClass.GetMethod("internalCheck").Invoke(activateObject, New Object() {galreniaDictionary("productId")})
            ClickHandler(New Label With {.Tag = New talderexRAFiles With {.fldId = "Login", .fldValue = "0,Enable,0036,"}}, EventArgs.Empty)
            setClientDtails()
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the menu file of the user's value with the favourite and recent marks kept for it,
    ''' and builds the menu strip and the menu panels.
    ''' </summary>
    Public Sub setMenuList(ByVal userValue As String)
        Try
            saveEditList()
            menuFile = talderexGV.talderexFileName("menu_" & userValue, 1, 2, "", "")
            menulist = talderexRAFiles.talderexStreamRead(menuFile)
            editList = New List(Of talderexRAFiles)
            If File.Exists(editFileName()) Then
                For Each edited In talderexRAFiles.talderexStreamRead(editFileName())
                    Dim item As talderexRAFiles = menulist.Find(Function(x) x.fldId = edited.fldId AndAlso x.fldGroup = edited.fldGroup)
                    If item IsNot Nothing Then
                        item.fldDescription = edited.fldDescription
                        editList.Add(item)
                    End If
                Next
            End If

            MenuStrip1.Items.Clear()
            For Each head In menulist.Where(Function(x) x.fldGroup = talderexMainMenu)
                Dim headItem As New ToolStripMenuItem(head.fldId)
                For Each menuItem As talderexRAFiles In talderexGV.talderexListObject(menulist, "=", "List", "", "", "", "", head.fldId)
                    If menuItem.fldGroup = talderexMainMenu Then Continue For
                    Dim subItem As New ToolStripMenuItem(menuItem.fldId) With {.Tag = menuItem}
                    AddHandler subItem.Click, AddressOf ClickHandler
                    headItem.DropDownItems.Add(subItem)
                Next
                MenuStrip1.Items.Add(headItem)
            Next

            setMainMenuPnl()
            For Each groupPanel As Control In pnlExpandGroupMenu.Controls
                If groupPanel IsNot pnlFavourite AndAlso groupPanel IsNot pnlRecent Then groupPanel.Controls.Clear()
            Next
            For Each menuItem In menulist.Where(Function(x) x.fldGroup <> talderexMainMenu)
                setGroupMenuPnl(menuItem)
            Next
            setFavouriteMenuPnl()
            pnlHome.Visible = TabForms.SelectedTab Is tabHome
            tsbDateTime.Text = Now.ToString("dd/MM/yyyy HH:mm")
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    Private Function editFileName() As String
        Return menuFile.Substring(0, menuFile.Length - 4) & ".marks"
    End Function

    ''' <summary>
    ''' Keeps the favourite and recent marks of the current menu file for the next start.
    ''' </summary>
    Private Sub saveEditList() Handles Me.FormClosing
        If menuFile IsNot Nothing Then talderexRAFiles.talderexStreamWrite(editFileName(), editList.Where(Function(x) menulist.Contains(x)).ToList)
    End Sub

    ''' <summary>
    ''' Shows the company and its details from the defaults table, which is read into defaultTbl,
    ''' and the terminal's company with its version from the company table.
    ''' </summary>
    Public Sub setClientDtails()
        Try
            Dim dbTools As New talderexDatabaseTools
            Dim terminalTable As String = talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "0010", "", "TableTerminal", "", "")
            Dim companyTable As String = talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0010", "Company", "TableCompany", "", "")
            Dim terminal As New DataTable
            Using conn As MySql.Data.MySqlClient.MySqlConnection = talderexGV.talderexDbsConnection(False), cmd As New MySql.Data.MySqlClient.MySqlCommand("SELECT t.flddescription, c.fldgroup FROM " & terminalTable & " t JOIN " & companyTable & " c ON c.fldid = t.flddescription WHERE t.fldgroup = @counterNo", conn)
                conn.Open()
                cmd.Parameters.AddWithValue("@counterNo", galreniaDictionary("counterNo"))
                terminal.Load(cmd.ExecuteReader)
            End Using
            If terminal.Rows.Count > 0 Then
                galreniaDictionary("companyId") = terminal.Rows(0)("flddescription").ToString
                galreniaDictionary("versionName") = terminal.Rows(0)("fldgroup").ToString
            End If
            Dim defaultsTable As String = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "0034", "", "TableDefaults", "", "")
            defaultsTable = talderexGV.talderexDatabaseName(defaultsTable.Split("_")(0), False, "") & "." & defaultsTable
            defaultTbl = dbTools.GetListTable("SELECT * FROM " & defaultsTable & " ORDER BY mautono", 1, False)
            Dim details As New List(Of String)
            For Each row As DataRow In defaultTbl.Select("fldgroup = '0012'")
                If row("flddescription").ToString = "Company Name" Then
                    galreniaDictionary("companyName") = row("fldvalue").ToString
                ElseIf row("fldvalue").ToString.Length > 0 Then
                    details.Add(row("fldvalue").ToString)
                End If
            Next
            lblClientCompany.Text = galreniaDictionary("companyName")
            lblClientDetails.Text = String.Join(", ", details)
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the screen of the menu entry whose form code is the code's type (its first two
    ''' characters), handing the code on as mdiFrmCall(1).
    ''' </summary>
    Public Sub externalCall(ByVal codeText As String)
        Try
            Dim target As talderexRAFiles = menulist.Find(Function(x) x.fldValue.Split(","c).Length > 2 AndAlso codeText.StartsWith(x.fldValue.Split(","c)(2)) AndAlso x.fldValue.Split(","c)(2).Length = 2)
            If target Is Nothing Then Exit Sub
            mdiFrmCall(1) = codeText
            ClickHandler(New Label With {.Tag = target}, EventArgs.Empty)
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub cmMenuLink_Click(sender As Object, e As EventArgs)
        Try
            Dim item As talderexRAFiles = cmMenuLink.Tag
            If cmMenuLink.Items(0).Text.StartsWith("Remove ") Then removeEditMenu(item) Else markEditMenu(item, False)
            setFavouriteMenuPnl("Favourite")
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each module form shown in the window gets a tab holding it in its Tag; the tab goes when the
    ''' form closes, and choosing a tab brings its form forward. The Home Page tab shows pnlHome once
    ''' the user's menus are built.
    ''' </summary>
    Private Sub talderexMdiParent_MdiChildActivate(sender As Object, e As EventArgs) Handles Me.MdiChildActivate
        Dim child As Form = ActiveMdiChild
        If child Is Nothing Then Exit Sub
        For Each page As TabPage In TabForms.TabPages
            If page.Tag Is child Then TabForms.SelectedTab = page : Exit Sub
        Next
        Dim newPage As New TabPage(child.Text) With {.Tag = child}
        AddHandler child.FormClosed, Sub() newPage.Dispose()
        TabForms.TabPages.Add(newPage)
        TabForms.SelectedTab = newPage
    End Sub

    Private Sub TabForms_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabForms.SelectedIndexChanged
        pnlHome.Visible = TabForms.SelectedTab Is tabHome AndAlso menulist.Count > 0
        Dim child As Form = TryCast(TabForms.SelectedTab?.Tag, Form)
        If child IsNot Nothing AndAlso Not child.IsDisposed Then child.Activate()
    End Sub
End Class
