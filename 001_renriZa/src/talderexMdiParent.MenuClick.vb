' Routes each click from the main window's menu items, link labels and labels to the screen or
' task the clicked control names. ClickHandler reads the control's Tag into menuSpec and takes the
' screen code from the third comma-separated field of its fldValue. It stops early when the code
' is listed as disabled outside the current database, or when the internal flag blocks it, and
' otherwise dispatches on the code. Known codes fill the shared option list, run confirmed
' maintenance methods found by reflection, start the background worker bw with its argument in
' generalStringVar, switch user or exit. Any other code loads a form class from an assembly by
' name and shows it as a borderless maximized child of this MDI parent. Any exception raised
' inside the handler is passed to talderexErrorHandler.
Imports System.IO
Imports System.IO.Directory
Imports System.Reflection
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports CrystalDecisions.Windows.Forms
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports renriZa.renriZaVariables

Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared Click handler for several control types, where the sender's type decides how the Tag
    ''' is read. A sender of any other type leaves menuSpec as it was after the previous click, so
    ''' the dispatch then runs on that older value.
    ''' </summary>
    Public Sub ClickHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Only the generic branch at the end assigns this, with the form created from an
            ' external assembly.
            Dim talderexForm As Form = Nothing
            If TypeOf sender Is ToolStripMenuItem Then
                ' The Tag is converted to menuSpec's type at run time. A Tag of another type
                ' throws and ends in the Catch.
                menuSpec = CType(sender, ToolStripMenuItem).Tag
            ElseIf TypeOf sender Is LinkLabel Then
                menuSpec = CType(sender, LinkLabel).Tag
            ElseIf TypeOf sender Is Label Then
                menuSpec = CType(sender, Label).Tag
            End If
            '-------------------------------------------------------------------------------- Mark Menu Spctr 
            markEditMenu(menuSpec, True)
            ' Marking and the Recent panel update happen before the disabled and internal checks
            ' below, so a code that is then blocked has still been marked.
            setFavouriteMenuPnl("Recent")
            '-------------------------------------------------------------------------------- 
            Dim talderexFormName As String = menuSpec.fldValue.Split(",")(2)
            '-------------------------------------------------------------------------------- 
            Select Case galreniaDictionary("databaseYear").ToLower
                ' talderexFormName is the third field of fldValue, so "x,y,0011" gives "0011", and
                ' fewer than three fields throws into the Catch. The current database skips the
                ' next check. Any other databaseYear, compared lower-cased, asks the DisabledMenus
                ' list about this code.
                Case "talderex_curr"
                Case Else
                    ' Only the exact string "DISABLED" blocks. Exit Sub also skips the clearing of
                    ' mdiFrmCall(1) at the end.
                    If talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "0011", "DisabledMenus", "", "", talderexFormName) = "DISABLED" Then
                        Exit Sub
                    End If
            End Select
            '-------------------------------------------------------------------------------- 
            If galreniaDictionary("InternalFlag") Then
                ' When InternalFlag is True, only the value "0003" blocks every menu code. Other
                ' values fall through to the dispatch.
                Select Case galreniaDictionary("InternalValue")
                    Case "0003"
                        Exit Sub
                End Select
            End If
            ' Codes are matched as exact strings, so letter codes such as "J600" or "SR01" must
            ' keep their case. Every code not listed below goes to Case Else and is loaded as a
            ' form.
            Select Case talderexFormName
                Case "0010"
                    '--------------------------------------------------------------------------- Company Profile (Default)
                    mdiFrmCall(0) = talderexFormName
                    ' Option screens share optionlist1. It is brought forward and its active
                    ' control cleared before talderexCustomOptions fills it.
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    ' The integer argument differs by screen: 2 with an empty company id for the
                    ' profile, 1 for company options and 0 for the tables below, the last two with
                    ' the current companyId.
                    talderexGV.talderexCustomOptions("custom", talderexFormName, "", 2, Nothing, "")
                Case "0011"
                    '--------------------------------------------------------------------------- Company Option (Default)
                    mdiFrmCall(0) = talderexFormName
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    talderexGV.talderexCustomOptions("custom", talderexFormName, galreniaDictionary("companyId"), 1, Nothing, "")
                ' All of these table screens share one branch and differ only by the code passed
                ' to talderexCustomOptions.
                Case "0012", "0013", "0014", "0015", "0016", "0017", "0034", "0040", "0041", "3600", "6800", "7000", "7100", "J600"
                    '--------------------------------------------------------------------------- (Default) Account, User, Entity Table
                    mdiFrmCall(0) = talderexFormName
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    talderexGV.talderexCustomOptions("custom", talderexFormName, galreniaDictionary("companyId"), 0, Nothing, "")
                Case "6501"
                    '--------------------------------------------------------------------------- Invoice Posting
                    mdiFrmCall(0) = talderexFormName
                    ' InputBox returns an empty string on Cancel, so cancelling acts like wrong
                    ' text. The check is case-insensitive, so "CONFIRM" passes. Exit Select jumps
                    ' to the clearing of mdiFrmCall(1), not out of the method, and mdiFrmCall(0)
                    ' has already been set.
                    Dim confirmText As String = InputBox("Type Confirmation Text.", "InfoPlus", "", Me.Width / 3, Me.Height / 3)
                    If confirmText.ToLower <> "confirm" Then Exit Select
                    ' The value from talderexGV is used as a Type: it is created by its
                    ' parameterless constructor and a named method is invoked with no arguments.
                    ' If the name is not found, GetMethod gives Nothing and the Invoke throws into
                    ' the Catch.
                    Dim invoiceClass = talderexGV("6519", "galreniaPostingMethods")
                    Dim vdr = Activator.CreateInstance(invoiceClass)
                    Dim vresult As Boolean = invoiceClass.GetMethod("invoiceTrackingBulkPost").Invoke(vdr, New Object() {})
                Case "9602"
                    '-------------------------------------------------------------- talderexTerminal Options
                    mdiFrmCall(0) = talderexFormName
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    ' Here the second argument is a settings key with mode "initialize", not a
                    ' screen code.
                    talderexGV.talderexCustomOptions("initialize", "talderexPath", "", 0, Nothing, "")
                Case "9603"
                    '-------------------------------------------------------------- talderexTerminal Options
                    mdiFrmCall(0) = talderexFormName
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    talderexGV.talderexCustomOptions("initialize", "talderexDbsHost", "", 0, Nothing, "")
                Case "9604"
                    '-------------------------------------------------------------- talderexTerminal Options
                    mdiFrmCall(0) = talderexFormName
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    talderexGV.talderexCustomOptions("initialize", "appServer", "", 0, Nothing, "")
                Case "9605"
                    '-------------------------------------------------------------- talderexTerminal Options
                    mdiFrmCall(0) = talderexFormName
                    Dim confirmText As String = InputBox("Type Confirmation Text.", "InfoPlus", "", Me.Width / 3, Me.Height / 3)
                    If confirmText.ToLower <> "confirm" Then Exit Select
                    ' Same reflection pattern as invoice posting, against the tools methods type,
                    ' after the same typed confirmation.
                    Dim talderexClass = talderexGV("6516", "galreniaToolsMethods")
                    Dim vdrCls = Activator.CreateInstance(talderexClass)
                    Dim retVal As Boolean = talderexClass.GetMethod("talderexTerminalDefaults").Invoke(vdrCls, New Object() {})
                Case "9606"
                    '-------------------------------------------------------------- talderexTerminal Options
                    mdiFrmCall(0) = talderexFormName
                    Dim confirmText As String = InputBox("Type Confirmation Text.", "InfoPlus", "", Me.Width / 3, Me.Height / 3)
                    If confirmText.ToLower <> "confirm" Then Exit Select
                    Dim talderexClass = talderexGV("6516", "galreniaToolsMethods")
                    Dim vdrCls = Activator.CreateInstance(talderexClass)
                    Dim retVal As Boolean = talderexClass.GetMethod("talderexClientDefaults").Invoke(vdrCls, New Object() {})
                Case "9608"
                    '-------------------------------------------------------------- talderexTerminal Options
                    mdiFrmCall(0) = talderexFormName
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    talderexGV.talderexCustomOptions("initialize", "talderexDbsActive", "", 0, Nothing, "")
                Case "0020"
                    '--------------------------------------------------------------------------- Option
                    mdiFrmCall(0) = talderexFormName
                ' Codes 0020 and 0021 only record the screen code and do nothing else here.
                Case "0021"
                    '--------------------------------------------------------------------------- Option
                    mdiFrmCall(0) = talderexFormName
                Case "0023"
                    '--------------------------------------------------------------------------- Option
                    Me.Cursor = Cursors.WaitCursor
                    ' The wait cursor covers the connection attempt. A message appears only when
                    ' the call returns True; a False result is silent.
                    Dim vConn As Boolean = talderexGV.talderexMySQLConnect
                    If vConn Then MessageBox.Show("Connected to Host!", galreniaDictionary("messageTitle"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Cursor = Cursors.Default
                Case "0030", "0031", "0035", "6801", "SR01", "J001"
                    '--------------------------------------------------------------------------- Option
                    mdiFrmCall(0) = talderexFormName
                    ' The dialog is given the mode "Index" and the current code. Only a Yes answer
                    ' starts work.
                    Dim talderexMessage As New talderexMessage("Index", mdiFrmCall(0))
                    Select Case talderexMessage.ShowDialog(Me)
                        Case Windows.Forms.DialogResult.Yes
                            generalStringVar = String.Empty
                            For Each msg In talderexMessage.talderexMsgString
                                ' The dialog's strings are joined with commas and the trailing
                                ' commas are trimmed, so {"a","b"} gives "a,b". Because TrimEnd
                                ' removes every trailing comma, {"a",""} gives "a".
                                generalStringVar &= msg & ","
                            Next
                            generalStringVar = generalStringVar.TrimEnd(",")
                            bw.WorkerReportsProgress = True
                            ' The worker starts only if it is idle. A click while it runs gathers
                            ' the dialog text but starts nothing.
                            If bw.IsBusy <> True Then
                                ' statusString is assigned before RunWorkerAsync, so it is already
                                ' set when the worker begins.
                                galreniaDictionary("statusString") = menuSpec.fldId
                                tsbPg.Value = 0
                                Cursor.Current = Cursors.WaitCursor
                                bw.RunWorkerAsync()
                            End If
                            ' The bar is set to 50 % after the start attempt, including when the
                            ' worker was busy and nothing started.
                            tsbPg.Value = 50
                            pgText.Text = "50 %"
                    End Select
                    talderexMessage.Close()
                    talderexMessage = Nothing
                Case "0032"
                    '--------------------------------------------------------------------------- BackUp
                    mdiFrmCall(0) = talderexFormName
                    Dim confirmText As String = InputBox("Type Confirmation Text.", "InfoPlus", "", Me.Width / 3, Me.Height / 3)
                    If confirmText.ToLower <> "confirm" Then Exit Select
                    ' The backup dialog opens only after the typed confirmation succeeds.
                    Dim talderexMessage As New talderexMessage("BackUp", mdiFrmCall(0))
                    Select Case talderexMessage.ShowDialog(Me)
                        Case Windows.Forms.DialogResult.Yes
                            generalStringVar = String.Empty
                            For Each msg In talderexMessage.talderexMsgString
                                generalStringVar &= msg & ","
                            Next
                            generalStringVar = generalStringVar.TrimEnd(",")
                    End Select

                    bw.WorkerReportsProgress = True
                    ' The dialog result is read again after the Select, so the worker starts only
                    ' on Yes and only while idle.
                    If talderexMessage.DialogResult = Windows.Forms.DialogResult.Yes AndAlso bw.IsBusy <> True Then
                        tsbPg.Value = 0
                        galreniaDictionary("statusString") = menuSpec.fldId
                        Cursor.Current = Cursors.WaitCursor
                        bw.RunWorkerAsync()
                    End If
                    talderexMessage.Close()
                Case "0033"
                    '--------------------------------------------------------------------------- 
                    mdiFrmCall(0) = talderexFormName
                    Dim confirmText As String = InputBox("Type Confirmation Text.", "InfoPlus", "", Me.Width / 3, Me.Height / 3)
                    If confirmText.ToLower <> "confirm" Then Exit Select
                    Dim fdBrowser As New FolderBrowserDialog()
                    fdBrowser.Description = "Select Restore Folder."
                    ' The chosen folder becomes the worker's argument. Cancel leaves
                    ' generalStringVar unchanged and starts nothing.
                    If fdBrowser.ShowDialog() = DialogResult.OK Then
                        generalStringVar = fdBrowser.SelectedPath
                    Else
                        Exit Select
                    End If
                    bw.WorkerReportsProgress = True
                    If bw.IsBusy <> True Then
                        galreniaDictionary("statusString") = menuSpec.fldId
                        tsbPg.Value = 0
                        Cursor.Current = Cursors.WaitCursor
                        bw.RunWorkerAsync()
                    End If

                Case "0038"
                    '--------------------------------------------------------------------------- Default
                    mdiFrmCall(0) = talderexFormName
                    Dim confirmText As String = InputBox("Type Confirmation Text.", "InfoPlus", "", Me.Width / 3, Me.Height / 3)
                    If confirmText.ToLower <> "confirm" Then Exit Select
                    Dim talderexClass = talderexGV("6516", "galreniaToolsMethods")
                    Dim vdrClass = Activator.CreateInstance(talderexClass)
                    Dim retValue As Boolean = talderexClass.GetMethod("talderexDefaultSet").Invoke(vdrClass, New Object() {})
                Case "0039"
                    '--------------------------------------------------------------------------- RestoreDefault
                    mdiFrmCall(0) = talderexFormName
                    Dim confirmText As String = InputBox("Type Confirmation Text.", "InfoPlus", "", Me.Width / 3, Me.Height / 3)
                    If confirmText.ToLower <> "confirm" Then Exit Select
                    ' The script file scrypt.txt is looked up in the configured ToolsPath folder.
                    ' When it is absent, nothing happens.
                    Dim scriptFile As String = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "")
                    scriptFile = IO.Path.Combine(scriptFile, "scrypt.txt")
                    If (My.Computer.FileSystem.FileExists(scriptFile) <> True) Then Exit Select
                    Dim data As String = System.IO.File.ReadAllText(scriptFile)
                    ' The file is split on semicolons. Only the first field, lower-cased, picks
                    ' the action, so "BackupDbs;..." counts as a backup.
                    Dim res() As String = data.Split(";")
                    If res.Length <= 0 Then Exit Select
                    Select Case res(0).ToLower
                        Case "BACKUPDBS".ToLower, "BACKUPTABLES".ToLower, "BACKUPQUERY".ToLower, "BACKUPSTRUCTURE".ToLower, "BACKUPTRIGGER".ToLower
                            Dim backPath As String = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "BackupPath", "", "", "")
                            generalStringVar = backPath
                            Dim fb As New FolderBrowserDialog()
                            fb.ShowNewFolderButton = True
                            fb.RootFolder = Environment.SpecialFolder.MyComputer
                            ' The browser opens on the configured BackupPath. Cancel keeps that
                            ' default, as its description tells the user.
                            fb.SelectedPath = backPath
                            fb.Description = "Select Backup Folder." & vbCrLf & "Click Cancel to set Default folder." & vbCrLf & "(" & generalStringVar & ")"
                            If fb.ShowDialog = DialogResult.OK Then
                                generalStringVar = fb.SelectedPath
                            End If
                            ' Each run writes into a new subfolder named by the current time as
                            ' fourteen digits, year down to seconds, under the chosen folder.
                            generalStringVar = IO.Path.Combine(generalStringVar, Now.ToString("yyyyMMddHHmmss"))
                            bw.WorkerReportsProgress = True
                            If bw.IsBusy <> True Then
                                tsbPg.Value = 0
                                Cursor.Current = Cursors.WaitCursor
                                bw.RunWorkerAsync()
                            End If
                        Case Else
                            ' For any non-backup first field, generalStringVar is emptied and that
                            ' empty string is the argument passed to talderexExecuteFile.
                            generalStringVar = ""
                            Dim talderexClass = talderexGV("6516", "galreniaToolsMethods")
                            Dim vdrClass = Activator.CreateInstance(talderexClass)
                            Dim retValue As Boolean = talderexClass.GetMethod("talderexExecuteFile").Invoke(vdrClass, New Object() {generalStringVar})
                    End Select

                    '----------------------------------------------------------------------------------------------------------------

                Case "0036"
                    '--------------------------------------------------------------------------- 
                    Dim doRet As Boolean = False
                    ' The login dialog receives mdiFrmCall(0) as left by the previous screen,
                    ' because this branch does not set it.
                    Dim talderexMessage As New talderexMessage("Login", mdiFrmCall(0))
                    Select Case talderexMessage.ShowDialog(Me)
                        Case Windows.Forms.DialogResult.Yes
                            ' The dialog's strings map by position: group, type, id, description
                            ' and value at indexes 0 to 4, so it must return at least five.
                            userSpec.fldGroup = talderexMessage.talderexMsgString(0)
                            userSpec.fldType = talderexMessage.talderexMsgString(1)
                            userSpec.fldId = talderexMessage.talderexMsgString(2)
                            userSpec.fldDescription = talderexMessage.talderexMsgString(3)
                            userSpec.fldValue = talderexMessage.talderexMsgString(4)
                            doRet = True
                        Case Else
                            ' Any answer but Yes closes the dialog and leaves the method without
                            ' the reset at the end.
                            talderexMessage.Close()
                            Exit Sub
                    End Select
                    If doRet Then
                        ' Both call slots are reset for the new user before the title, open forms
                        ' and menus are rebuilt.
                        mdiFrmCall = {"", ""}
                        galreniaDictionary("userCode") = talderexMessage.talderexMsgString(3)
                        galreniaDictionary("userName") = String.Empty
                        ' The title shows the terminal, financial year, new group name and today's
                        ' date, separated by the box character with five spaces on each side.
                        Me.Text = "InfoPlus" & Space(5) & "║" & Space(5) & "Terminal: " & galreniaDictionary("counterNo") & Space(5) & "║" & Space(5) & galreniaDictionary("financialYear") & Space(5) & "║" & Space(5) & talderexMessage.talderexMsgString(0) & Space(5) & "║" & Space(5) & Now.Date
                        ' All open child forms are closed before the menus are rebuilt from the
                        ' new user's value string.
                        CloseAllToolStripMenuItem.PerformClick()
                        setMenuList(talderexMessage.talderexMsgString(4))
                    End If
                    talderexMessage.Close()
                    talderexMessage = Nothing
                Case "0037"
                    '--------------------------------------------------------------------------- 
                    Application.Exit()
                Case Else
                    mdiFrmCall(0) = talderexFormName
                    ' The caption starts from the menu entry's fldId.
                    tabCaption = menuSpec.fldId
                    ' The five trailing spaces are part of the caption. The same string goes
                    ' to talderexTabedFormDisplay and becomes the form Text, so the two always
                    ' match.
                    tabCaption &= Space(5)
                    '--------------------------------------------------------------------------- Option
                    If talderexTabedFormDisplay(tabCaption) Then
                        ' A form is built only when talderexTabedFormDisplay returns True for this
                        ' caption. Otherwise the click loads nothing. Project version and class
                        ' name come from the screen's dlistInfoplus entry.
                        Dim talderexProjectVersion As String = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", talderexFormName, "", "ProjectVersion", "", "")
                        Dim talderexProjectNamespcFrm As String = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", talderexFormName, "", "FormName", "", "")
                        Dim galreniaScreenChange As String = talderexGV.talderexListObject(mlistCustom, "=", "Value", talderexFormName, "ScreenResolution", "", "", "")
                        ' A non-default ScreenResolution value is appended to the class name:
                        ' "frmInvoice" with "1024" becomes "frmInvoice1024".
                        If galreniaScreenChange IsNot String.Empty AndAlso galreniaScreenChange.ToLower <> "Default".ToLower Then talderexProjectNamespcFrm &= galreniaScreenChange
                        ' The version's dlistVersion entry gives the assembly file name.
                        Dim talderexAssemblyFileName As String = talderexGV.talderexListObject(dlistVersion, "=", "Value", talderexProjectVersion, "", "AssemblyFileName", "", "")
                        Dim talderexFilePath As String = ""
                        ' In develop mode the folder is settingspathRSC when initPath is set.
                        ' Otherwise it is RootPath followed by the version's developer folder.
                        ' Every other run mode uses settingspathRSC.
                        Select Case galreniaDictionary("galreniaRun").ToLower
                            Case "develop"
                                If galreniaDictionary("initPath").Length > 0 Then
                                    talderexFilePath = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "settingspathRSC", "", "", "")
                                Else
                                    talderexFilePath = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "RootPath", "", "", "")
                                    '----------------------------------------------------------------------------------------------- Developer Folder
                                    talderexFilePath &= talderexGV.talderexListObject(dlistVersion, "=", "Value", talderexProjectVersion, "", "AssemblyPathDeveloper", "", "")
                                End If
                            Case Else ' runtime, published
                                talderexFilePath = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "settingspathRSC", "", "", "")
                        End Select
                        '----------------------------------------------------------------------------------------------- Initialized
                        Dim talderexNameSpace As String = talderexAssemblyFileName.Substring(0, talderexAssemblyFileName.Length - 4) & "." & talderexProjectNamespcFrm
                        ' The type name is the file name without its last four characters, plus a
                        ' dot and the class: "Sales.dll" with "frmInvoice" gives
                        ' "Sales.frmInvoice". The form's constructor must accept mdiFrmCall,
                        ' userSpec and menuSpec in this order.
                        Dim constructorArgs() As Object = {mdiFrmCall, userSpec, menuSpec}
                        Dim created As System.Reflection.Assembly
                        ' The folder and file name are joined with a backslash, so the folder
                        ' value must not end in one.
                        created = System.Reflection.Assembly.LoadFrom(talderexFilePath & "\" & talderexAssemblyFileName)
                        ' The type name is matched case-sensitively. When no type matches,
                        ' CreateInstance returns Nothing and the With block below throws into the
                        ' Catch.
                        talderexForm = created.CreateInstance(talderexNameSpace, False, BindingFlags.CreateInstance, Nothing, constructorArgs, Nothing, Nothing)
                        created = Nothing
                        With talderexForm
                            ' The form becomes a borderless, maximized MDI child without icon or
                            ' size buttons, and its Text is the same caption that was given to
                            ' talderexTabedFormDisplay.
                            .MdiParent = Me
                            .Text = tabCaption
                            .AccessibleDescription = ""
                            .AccessibleDefaultActionDescription = "True"
                            .WindowState = FormWindowState.Maximized
                            .MaximizeBox = False
                            .MinimizeBox = False
                            .ShowIcon = False
                            .FormBorderStyle = Windows.Forms.FormBorderStyle.None
                            .Show()
                        End With
                    End If
            End Select
            ' This runs after every branch that does not leave early. The disabled, internal and
            ' cancelled-login exits skip it, and so does any exception.
            mdiFrmCall(1) = String.Empty
        Catch ex As Exception
            ' Every exception from the lookups, reflection calls and dialogs ends here, and the
            ' method returns without rethrowing.
            Call talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
End Class
