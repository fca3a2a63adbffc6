' A multi-purpose modal dialog whose constructor stores the caller's arguments, and whose Load
' handler picks a builder by the mode name in the first argument. Each builder adds its own
' controls to pnlComponents and sizes the result array m_talderexMsgString. Handlers on those
' controls then write the user's choices into fixed slots of that array. FormClosing checks the
' slots for the BackUp, Login and page-range cases and can cancel the close. The caller reads
' talderexMsgString after the dialog returns, so the order is: constructor, Load and builder,
' control events, then FormClosing.
Imports renriZa.renriZaVariables
Imports MySql.Data.MySqlClient

''' <summary>
''' Modal dialog whose controls and results depend on the mode name in m_parString(0). Errors in
''' every handler are passed to talderexErrorHandler and not rethrown here.
''' </summary>
Public Class talderexMessage
    ''' <summary>
    ''' Input arguments. Index 0 is always the mode name; the other indexes mean different things
    ''' per mode. For example, ListingPrint uses 2 as a report kind, 3 and 4 as start and end page
    ''' and 5 as page count, while SelectScrypt uses 1 as a grid data source.
    ''' </summary>
    Private m_parString() As Object = {""}
    ''' <summary>
    ''' Output slots, left as Nothing until a builder runs. The length depends on the mode: Login
    ''' and FootNote use 5, ListingPrint 4, BackUp 3, Index and WebStyle 2, and the remaining modes
    ''' 1.
    ''' </summary>
    Private m_talderexMsgString() As String
    Private talderexGV As New renriZaVariables
    ''' <summary>
    ''' Runs the SELECT queries for the Login check and for the BackUp year list.
    ''' </summary>
    Private WithEvents talderexDbsTool As New talderexDatabaseTools

    ''' <summary>
    ''' Returns the array reference itself rather than a copy, so the caller sees every slot the
    ''' handlers and FormClosing wrote, including values restored or overwritten at close.
    ''' </summary>
    Public ReadOnly Property talderexMsgString() As String()
        Get
            Return m_talderexMsgString
        End Get
    End Property

    ''' <summary>
    ''' Only stores the arguments here; the mode's controls are built later by setControlLayouts
    ''' from the Load event, after InitializeComponent has created pnlComponents and the buttons.
    ''' </summary>
    Sub New(ByVal ParamArray parString() As Object)
        Try
            m_parString = parString
            InitializeComponent()
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Nothing becomes an empty string. Any other value goes through MySqlHelper.EscapeString,
    ''' which backslash-escapes quote and backslash characters so the text can sit inside a
    ''' single-quoted SQL literal.
    ''' </summary>
    Private Function sqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return MySqlHelper.EscapeString(value)
    End Function

    ''' <summary>
    ''' Runs on every close, including the Cancel button. The first Select is keyed on result slot 0
    ''' and the second on the mode. Setting e.Cancel keeps the dialog open with its current slot
    ''' values.
    ''' </summary>
    Private Sub talderexMessage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' When no builder ran, the array is Nothing, this call throws, and the exception goes
            ' to the handler before either Select can cancel the close.
            Select Case m_talderexMsgString(0).ToLower
                ' In ListingPrint mode, slot 0 becomes "Pages" when the second radio button is
                ' clicked, because prnRButton_Click copies that button's Tag, which equals its
                ' caption.
                Case "Pages".ToLower
                    ' Statement kinds accept any range without asking; every other report kind is
                    ' checked against the range it was opened with.
                    Select Case m_parString(2).ToLower
                        Case "Statement".ToLower, "StatementValueDate".ToLower

                        Case Else
                            ' The prompt appears only when the chosen range reaches past the
                            ' original one on either side. For example, opened with 3..5, a choice
                            ' of 2..5 prompts because 2 < 3. A choice of 4..5 does not prompt and
                            ' leaves DialogResult unchanged.
                            Dim pageBefore As Boolean = False
                            If Val(m_talderexMsgString(1)) < Val(m_parString(3)) Then
                                pageBefore = True
                            End If
                            If Val(m_talderexMsgString(2)) > Val(m_parString(4)) Then
                                pageBefore = True
                            End If

                            If pageBefore Then
                                ' Cancel keeps the dialog open. No closes with the original range
                                ' put back into slots 1 and 2. Yes closes and keeps the new range.
                                Dim pgRangeDR As DialogResult = MsgBox("New Range selected, generate data?", MsgBoxStyle.YesNoCancel)
                                Select Case pgRangeDR
                                    Case Is = Windows.Forms.DialogResult.Cancel
                                        e.Cancel = True
                                    Case Is = Windows.Forms.DialogResult.No
                                        Me.DialogResult = pgRangeDR
                                        m_talderexMsgString(1) = m_parString(3)
                                        m_talderexMsgString(2) = m_parString(4)
                                    Case Is = Windows.Forms.DialogResult.Yes
                                        Me.DialogResult = pgRangeDR
                                End Select
                            End If
                    End Select

            End Select

            Select Case m_parString(0).ToLower
                Case "BackUp".ToLower
                    ' Validation only runs when btnYes is the active control. Closing through
                    ' Cancel, or through the title bar while another control has focus, skips
                    ' these checks.
                    Select Case Me.ActiveControl.Name.ToLower
                        Case "btnYes".ToLower
                            ' Slot 0 is cleared first, then set to the Tag of the checked type
                            ' button ("DUMP", "ENCRYPT" or "SECURE"). The cast holds because
                            ' backupControls puts only radio buttons in that panel.
                            m_talderexMsgString(0) = ""
                            For Each iCtrl As Control In Me.pnlComponents.Controls("backTypePnl_Highlight").Controls
                                If CType(iCtrl, RadioButton).Checked Then
                                    m_talderexMsgString(0) = iCtrl.Tag
                                    Exit For
                                End If
                            Next

                            If m_talderexMsgString(0) = "" Then
                                ' Each failed check shows its message on btnYes and cancels the
                                ' close. Each passed check sets the text back to empty, which
                                ' clears a message left by an earlier attempt.
                                mdiParentForm.ep1.SetError(btnYes, "Invalid BackUp Type!")
                                e.Cancel = True

                                Exit Sub
                            Else
                                mdiParentForm.ep1.SetError(btnYes, "")
                            End If

                            m_talderexMsgString(1) = ""
                            ' A SECURE (Clone) backup takes no years, matching backTypRBtn_Click,
                            ' which hides the year panel for that type.
                            Select Case m_talderexMsgString(0)
                                Case Is = "SECURE"

                                Case Else
                                    For Each iCtrl As Control In Me.pnlComponents.Controls("backYearPnl_Highlight").Controls
                                        If CType(iCtrl, CheckBox).Checked Then
                                            ' Year Tags are joined with ";". For example, checked
                                            ' years with Tags 7 and 9 give "7;9;", which is
                                            ' trimmed to "7;9" below.
                                            m_talderexMsgString(1) &= iCtrl.Tag & ";"
                                        End If
                                    Next

                                    If m_talderexMsgString(1) = "" Then
                                        mdiParentForm.ep1.SetError(btnYes, "Select Year to BackUp!")
                                        e.Cancel = True

                                        Exit Sub
                                    Else
                                        m_talderexMsgString(1) = m_talderexMsgString(1).TrimEnd(";")
                                        mdiParentForm.ep1.SetError(btnYes, "")
                                    End If
                            End Select

                            ' The path comes only from the text box, which the "..." button fills.
                            ' Text typed by hand is accepted as it stands.
                            m_talderexMsgString(2) = Me.pnlComponents.Controls("backPathTxt_Border").Text
                            If m_talderexMsgString(2) = "" Then
                                mdiParentForm.ep1.SetError(btnYes, "Select Location to BackUp!")
                                e.Cancel = True

                                Exit Sub
                            Else
                                mdiParentForm.ep1.SetError(btnYes, "")
                            End If
                    End Select
                ' Slot 0 keeps m_parString(2) and slot 4 keeps the print flag written by
                ' noteCBox_Click; only slots 1 to 3 are refreshed here.
                Case "FootNote".ToLower
                    ' The notes are read here, as noteTxt_LostFocus skips this mode.
                    For i As Integer = 1 To 3
                        m_talderexMsgString(i) = Me.pnlComponents.Controls("noteTxt_" & i).Text
                    Next
                Case "Login".ToLower
                    Select Case Me.ActiveControl.Name.ToLower
                        Case "btnYes".ToLower
                            ' The user id and password in slots 0 and 1 are encrypted before the
                            ' query and the row fields are decrypted after it. The stored columns
                            ' therefore have to hold text encrypted with the same key object, and
                            ' the match happens on ciphertext.
                            Dim talderexCKValue As New talderexCrypt(talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "0000", "Internal", "CKValue", "", ""))

                            Dim isValid As Boolean = False
                            Dim dbTable As New DataTable
                            ' The schema-qualified user table name comes from a database-name
                            ' lookup joined to a table name taken from dlistInfoplus.
                            Dim tableUser As String = talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "0043", "UserManage", "TableUser", "", "")

                            dbTable = talderexDbsTool.GetListTable("SELECT * FROM " & tableUser & " WHERE fldgroup = '" & sqlText(talderexCKValue.EncryptData(m_talderexMsgString(0))) & "' AND fldid = '" & sqlText(talderexCKValue.EncryptData(m_talderexMsgString(1))) & "'", 1, False)

                            ' On a match, all five slots are overwritten with the decrypted user
                            ' row, and the caller reads them from talderexMsgString.
                            If Not dbTable Is Nothing AndAlso dbTable.Rows.Count > 0 Then
                                m_talderexMsgString(0) = talderexCKValue.DecryptData(dbTable.Rows(0)("fldGroup").ToString)
                                m_talderexMsgString(1) = talderexCKValue.DecryptData(dbTable.Rows(0)("fldId").ToString)
                                m_talderexMsgString(2) = talderexCKValue.DecryptData(dbTable.Rows(0)("fldType").ToString)
                                m_talderexMsgString(3) = talderexCKValue.DecryptData(dbTable.Rows(0)("fldDescription").ToString)
                                m_talderexMsgString(4) = talderexCKValue.DecryptData(dbTable.Rows(0)("fldValue").ToString)

                                isValid = True
                            End If

                            ' A failed login shows an error box and cancels the close, so the user
                            ' can correct the fields and press Login again.
                            If Not isValid Then
                                MessageBox.Show("Invalid User Id / Password", galreniaDictionary("messageTitle"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                e.Cancel = True
                            End If
                    End Select
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Controls are built at Load, once m_parString is already set by the constructor.
    ''' </summary>
    Private Sub talderexMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            setControlLayouts()
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Modes that do not set btnYes.Text here either set it inside their builder (PrintStyle,
    ''' WebStyle) or keep the designer caption (SelectScrypt).
    ''' </summary>
    Public Sub setControlLayouts()
        Try
            ' Modes are matched case-insensitively. An unknown mode adds no controls and leaves
            ' m_talderexMsgString as Nothing.
            Select Case m_parString(0).ToLower
                Case "BackUp".ToLower
                    btnYes.Text = "&Proceed"
                    backupControls()

                Case "FootNote".ToLower
                    btnYes.Text = "&Save"
                    footNoteControls()

                Case "Index".ToLower
                    btnYes.Text = "&Index"
                    indexControls()

                Case "Login".ToLower
                    btnYes.Text = "&Login"
                    loginControls()

                Case "ListingPrint".ToLower
                    btnYes.Text = "&Print"
                    ListingPrintControls()

                Case "PrintStyle".ToLower
                    printStyleControls()

                Case "SelectScrypt".ToLower
                    scryptRunControls()

                Case "WebStyle".ToLower
                    webStyleControls()

                Case "WebStyleNext".ToLower
                    btnYes.Text = "&Next"
                    webStyleNextControls()
            End Select

            ' Runs for every mode, including unknown ones, once the mode's builder has finished.
            talderexGV.setFormStyleOf(Me)
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The dialog is stretched to the parent window's size and shows a read-only grid bound to
    ''' m_parString(1); it collects no input.
    ''' </summary>
    Public Sub scryptRunControls()
        Try
            Me.Left = 0
            Me.Top = 0
            Me.Width = mdiParentForm.Width
            Me.Height = mdiParentForm.Height

            Dim dgvResult As New DataGridView
            With dgvResult
                ' The grid is parented to the form itself rather than pnlComponents. BringToFront
                ' puts it above the form's other controls.
                .Parent = Me
                .Dock = DockStyle.Fill

                .BackColor = Me.BackColor

                .ForeColor = Color.Black
                .Font = New Font("Segoe UI", 8, FontStyle.Regular)

                .BackgroundColor = Color.White

                .RowsDefaultCellStyle.BackColor = Color.FromArgb(191, 205, 219)
                .AlternatingRowsDefaultCellStyle.BackColor = Color.White

                .RowTemplate.Height = 20
                .ReadOnly = True

                .BringToFront()

                .DataSource = m_parString(1)
            End With

            ' A single empty slot gives FormClosing an element 0 to read.
            m_talderexMsgString = New String() {""}
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Public Sub footNoteControls()
        Try
            ' Splitting four commas yields five empty strings. Slot 0 takes m_parString(2), slots
            ' 1 to 3 the three notes, and slot 4 the print flag.
            m_talderexMsgString = ",,,,".Split(",")
            m_talderexMsgString(0) = m_parString(2)
            m_talderexMsgString(1) = m_parString(3)
            m_talderexMsgString(2) = m_parString(4)
            m_talderexMsgString(3) = m_parString(5)
            m_talderexMsgString(4) = m_parString(6)

            For i As Integer = 1 To 3
                Dim ctrlLabel As New Label
                ctrlLabel.Name = "noteLbl_" & i
                ctrlLabel.Left = 30
                ' Rows sit at 30, 60 and 90, so the check box at 120 comes right below the third
                ' note.
                ctrlLabel.Top = i * 30
                ctrlLabel.Text = "Note " & i
                ctrlLabel.AutoSize = True
                Me.pnlComponents.Controls.Add(ctrlLabel)

                Dim ctrlTextbox As New TextBox
                ctrlTextbox.Name = "noteTxt_" & i
                ctrlTextbox.Size = New Size(300, 30)
                ctrlTextbox.Left = 80
                ctrlTextbox.Top = i * 30
                ' Text box i shows m_parString(i + 2), the same value placed in slot i above.
                ' FormClosing later copies box i back into slot i.
                ctrlTextbox.Text = m_parString(i + 2)
                ' In FootNote mode this handler does nothing; the texts are collected at close
                ' instead.
                AddHandler ctrlTextbox.LostFocus, AddressOf noteTxt_LostFocus
                Me.pnlComponents.Controls.Add(ctrlTextbox)
            Next

            Dim notePrnYN As New CheckBox
            notePrnYN.Name = "notePrintYN"
            notePrnYN.Size = New Size(500, 30)
            notePrnYN.Left = 30
            notePrnYN.Top = 120
            notePrnYN.Text = "Use for Document Print"
            ' Any value whose Val is non-zero checks the box. For example, "1" checks it, while ""
            ' or "0" leaves it unchecked.
            notePrnYN.Checked = IIf(Val(m_parString(6)) = 0, False, True)
            AddHandler notePrnYN.Click, AddressOf noteCBox_Click

            Me.pnlComponents.Controls.Add(notePrnYN)
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' A CheckBox toggles Checked before raising Click, so this reads the new state and stores "1"
    ''' or "0" in slot 4.
    ''' </summary>
    Private Sub noteCBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If CType(sender, CheckBox).Checked Then
                m_talderexMsgString(4) = "1"
            Else
                m_talderexMsgString(4) = "0"
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Used by the Login text boxes. The slot is the number after "_" minus one: loginTxt_1 goes to
    ''' slot 0 (user id) and loginTxt_2 to slot 1 (password).
    ''' </summary>
    Private Sub noteTxt_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Select Case m_parString(0).ToLower
                Case "FootNote".ToLower

                Case Else
                    m_talderexMsgString(Val(CType(sender, TextBox).Name.Split("_")(1) - 1)) = CType(sender, TextBox).Text
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Three upload choices and an image option are placed on an inner panel filling pnlComponents.
    ''' Slot 0 holds the chosen upload Tag and slot 1 holds "Upload Images" once that box is
    ''' checked.
    ''' </summary>
    Public Sub webStyleControls()
        Dim i As Integer
        Try
            btnYes.Text = "&Next"

            m_talderexMsgString = New String() {"", ""}

            Dim tPanel As New Panel
            With tPanel
                .Dock = DockStyle.Fill
                pnlComponents.Controls.Add(tPanel)
            End With

            i = 0

            i += 1
            Dim repButton As New RadioButton
            With repButton
                .Size = New Size(500, 30)
                .Name = "repButton" & i
                .Tag = "Upload Current"
                .Left = 30
                .Top = i * 30
                .Text = "Upload Current"
                .Checked = True
                ' Slot 0 starts with the default choice, so closing without a click still returns
                ' "Upload Current".
                m_talderexMsgString(0) = .Tag

                .UseVisualStyleBackColor = True

                ' Click stores the Tag in slot 0. KeyDown maps Enter and Escape to the dialog
                ' buttons and handles moving between repButton1 to repButton3.
                AddHandler .Click, AddressOf prnRButton_Click
                AddHandler .KeyDown, AddressOf prnRButton_KeyDown

                tPanel.Controls.Add(repButton)
            End With

            i += 1
            repButton = New RadioButton
            With repButton
                .Size = New Size(500, 30)
                .Name = "repButton" & i
                .Tag = "Upload Pending"
                .Left = 30
                .Top = i * 30
                .Text = "Upload Pending"
                .Checked = False

                .UseVisualStyleBackColor = True

                AddHandler .Click, AddressOf prnRButton_Click
                AddHandler .KeyDown, AddressOf prnRButton_KeyDown

                tPanel.Controls.Add(repButton)
            End With

            i += 1
            repButton = New RadioButton
            With repButton
                .Size = New Size(500, 30)
                .Name = "repButton" & i
                .Tag = "Upload All"
                .Left = 30
                .Top = i * 30
                .Text = "Upload All"
                .Checked = False

                .UseVisualStyleBackColor = True

                AddHandler .Click, AddressOf prnRButton_Click
                AddHandler .KeyDown, AddressOf prnRButton_KeyDown

                tPanel.Controls.Add(repButton)
            End With

            Dim cBoxDefault As New CheckBox
            With cBoxDefault
                .Size = New Size(500, 30)
                .Name = "cBoxDefault"
                .Tag = "Upload Images"
                .Left = 30
                ' Placed one row below the last radio button: i is 3 here, so Top is 120.
                .Top = (i + 1) * 30
                .Text = "Upload Images"
                AddHandler .Click, AddressOf imgCBox_Click

                tPanel.Controls.Add(cBoxDefault)
            End With

            ' Selecting and focusing the checked button lets keyboard input reach
            ' prnRButton_KeyDown straight away.
            tPanel.Controls.OfType(Of RadioButton).FirstOrDefault(Function(rdoButton) rdoButton.Checked = True).Select()
            tPanel.Controls.OfType(Of RadioButton).FirstOrDefault(Function(rdoButton) rdoButton.Checked = True).Focus()
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Shows the message in m_parString(2) with a Next button. The result is one empty slot, so the
    ''' caller relies on DialogResult.
    ''' </summary>
    Public Sub webStyleNextControls()
        Try
            btnYes.Text = "&Next"

            m_talderexMsgString = New String() {""}

            Dim riMsgLabel As New Label
            With riMsgLabel
                .Name = "noteLbl"
                .Text = m_parString(2)
                .AutoSize = True
                ' Centred on the form's width. For example, a form 400 wide with a label 100 wide
                ' gives Left 150.
                .Left = (Me.Width - .Width) / 2
                .Top = 50

                Me.pnlComponents.Controls.Add(riMsgLabel)
            End With

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Public Sub printStyleControls()
        Try
            ' "SelectOnly" in m_parString(3), in any case, only changes the button caption; the
            ' result in slot 0 is the same either way.
            If m_parString(3).ToString.ToLower = "SelectOnly".ToLower Then
                btnYes.Text = "&Select"
            Else
                btnYes.Text = "&Print"
            End If

            ' The style list name is looked up under the group in m_parString(1) and the key in
            ' m_parString(2). The entries of that list become the radio buttons.
            Dim tableName As String = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", m_parString(1), "", m_parString(2), "", "")
            Dim styleList As List(Of talderexRAFiles) = talderexGV.talderexListObject(dlistClient, "=", "List", tableName, "", "", "", "1")

            m_talderexMsgString = New String() {""}

            Dim i As Integer = 0
            For Each styleFile As talderexRAFiles In styleList
                i += 1
                Dim repButton As New RadioButton

                With repButton
                    .Size = New Size(500, 30)
                    .Name = "repButton" & i
                    .Tag = styleFile.fldValue
                    .Left = 30
                    .Top = i * 30
                    .Text = styleFile.fldDescription

                    ' Each style value is comma-separated, and its third field is the default
                    ' flag. For example, "x,y,1" starts checked and puts "x,y,1" in slot 0. When
                    ' several entries are flagged, slot 0 ends with the last one. A value with
                    ' fewer than three fields throws here.
                    If Val(styleFile.fldValue.Split(",")(2)) = 1 Then
                        .Checked = True
                        m_talderexMsgString(0) = styleFile.fldValue
                    End If

                    .UseVisualStyleBackColor = True

                    AddHandler .Click, AddressOf prnRButton_Click
                    AddHandler .KeyDown, AddressOf prnRButton_KeyDown

                    Me.pnlComponents.Controls.Add(repButton)
                End With
            Next

            Dim cBoxDefault As New CheckBox
            With cBoxDefault
                .Size = New Size(500, 30)
                .Name = "cBoxDefault"
                .Left = 30
                ' i is the number of styles added, so the check box lands one row below the last
                ' button.
                .Top = (i + 1) * 30
                .Text = "Set as default"
                AddHandler .Click, AddressOf prnCBox_Click

                Me.pnlComponents.Controls.Add(cBoxDefault)
            End With

            ' When no style carries the flag, no button is checked, FirstOrDefault returns
            ' Nothing, and the exception goes to the handler after all controls are already added.
            pnlComponents.Controls.OfType(Of RadioButton).FirstOrDefault(Function(rdoButton) rdoButton.Checked = True).Select()
            pnlComponents.Controls.OfType(Of RadioButton).FirstOrDefault(Function(rdoButton) rdoButton.Checked = True).Focus()
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Shared by PrintStyle, WebStyle and ListingPrint; slot 0 always takes the Tag of the clicked
    ''' button.
    ''' </summary>
    Private Sub prnRButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            m_talderexMsgString(0) = CType(sender, RadioButton).Tag
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub prnRButton_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            Dim rdoButton As RadioButton = CType(sender, RadioButton)

            Select Case e.KeyCode
                Case Keys.Enter
                    btnYes.PerformClick()
                Case Keys.Escape
                    btnCancel.PerformClick()
                Case Keys.Up And e.Alt
                    ' The neighbour is found by name in the button's own parent, so this works
                    ' both on pnlComponents and on WebStyle's inner panel.
                    Dim nControl As String = nextControl(rdoButton.Name, "Up")
                    rdoButton.Parent.Controls(nControl).Select()
                    rdoButton.Parent.Controls(nControl).Focus()
                Case Keys.Down And e.Alt
                    Dim nControl As String = nextControl(rdoButton.Name, "Down")
                    rdoButton.Parent.Controls(nControl).Select()
                    rdoButton.Parent.Controls(nControl).Focus()
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Moves through a fixed cycle of three names: Up from repButton1 wraps to repButton3, and Down
    ''' from repButton3 wraps to repButton1. Any other name or direction returns String.Empty. The
    ''' Finally block sets the return value even after an exception.
    ''' </summary>
    Public Function nextControl(ByVal currControl As String, ByVal moveDirection As String) As String
        Dim retValue As String = String.Empty
        Try
            Select Case moveDirection
                Case "Up"
                    Select Case currControl
                        Case "repButton1"
                            retValue = "repButton3"
                        Case "repButton2"
                            retValue = "repButton1"
                        Case "repButton3"
                            retValue = "repButton2"
                    End Select
                Case "Down"
                    Select Case currControl
                        Case "repButton1"
                            retValue = "repButton2"
                        Case "repButton2"
                            retValue = "repButton3"
                        Case "repButton3"
                            retValue = "repButton1"
                    End Select
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
            nextControl = retValue
        End Try

    End Function

    ''' <summary>
    ''' Runs only when the box becomes checked. It marks the selected style as the default and
    ''' persists it: first in the ReportGroup list, then in ChequeGroup if no ReportGroup entry
    ''' matched.
    ''' </summary>
    Private Sub prnCBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If CType(sender, CheckBox).Checked Then
                Dim prnStyleFound As Boolean = False
                ' Taken before the loop: the first checked radio button, whose Tag still holds the
                ' style value with its old flag, for comparison with each entry.
                Dim prnRButton As RadioButton = Me.pnlComponents.Controls.OfType(Of RadioButton).FirstOrDefault(Function(rdoButton) rdoButton.Checked = True)

                Dim tableName As String = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", m_parString(1), "", "ReportGroup", "", "")
                Dim styleList As List(Of talderexRAFiles) = talderexGV.talderexListObject(dlistClient, "=", "List", tableName, "", "", "", "1")
                Dim styleCount As Integer = talderexGV.talderexListObject(dlistClient, "-", "List", tableName, "", "", "", "1")
                Dim styleString() As String

                For Each styleFile As talderexRAFiles In styleList
                    ' The value is split, its third field is set to "1" for the match and "0" for
                    ' the others, then it is rejoined. For example, "rep,Title,0" chosen becomes
                    ' "rep,Title,1".
                    styleString = styleFile.fldValue.Split(",")

                    If prnRButton.Tag.ToString = styleFile.fldValue Then
                        styleString(2) = "1"
                        prnStyleFound = True
                    Else
                        styleString(2) = "0"
                    End If

                    styleFile.fldValue = ""
                    For sc As Integer = 0 To styleString.Length - 1
                        styleFile.fldValue &= "," & styleString(sc)
                    Next
                    ' Each field is prefixed with a comma while rebuilding, so the leading commas
                    ' are trimmed off here.
                    styleFile.fldValue = styleFile.fldValue.TrimStart(",")

                    dlistClient.Add(styleFile)
                Next

                ' dlistClient is written to the client file after each group pass, so ReportGroup
                ' changes are saved before ChequeGroup is searched.
                talderexRAFiles.talderexStreamWrite(talderexGV.talderexFileName("Client", 1, 2, "", ""), dlistClient)

                If Not prnStyleFound Then
                    ' The same rewrite repeats for the ChequeGroup list, which is reached only
                    ' when the selected value was not in the ReportGroup list.
                    tableName = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", m_parString(1), "", "ChequeGroup", "", "")
                    styleList = talderexGV.talderexListObject(dlistClient, "=", "List", tableName, "", "", "", "1")
                    styleCount = talderexGV.talderexListObject(dlistClient, "-", "List", tableName, "", "", "", "1")

                    For Each styleFile As talderexRAFiles In styleList
                        styleString = styleFile.fldValue.Split(",")

                        If prnRButton.Tag.ToString = styleFile.fldValue Then
                            styleString(2) = "1"
                            prnStyleFound = True
                        Else
                            styleString(2) = "0"
                        End If

                        styleFile.fldValue = ""
                        For sc As Integer = 0 To styleString.Length - 1
                            styleFile.fldValue &= "," & styleString(sc)
                        Next
                        styleFile.fldValue = styleFile.fldValue.TrimStart(",")

                        dlistClient.Add(styleFile)
                    Next

                    talderexRAFiles.talderexStreamWrite(talderexGV.talderexFileName("Client", 1, 2, "", ""), dlistClient)
                End If
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Only the checked state writes; there is no branch for unchecking, so slot 1 keeps the last
    ''' value written.
    ''' </summary>
    Private Sub imgCBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If CType(sender, CheckBox).Checked Then
                m_talderexMsgString(1) = CType(sender, CheckBox).Tag
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Slot 0 holds "Current Page" (the default) or "Pages", slots 1 and 2 the start and end page,
    ''' and slot 3 the page count from m_parString(5).
    ''' </summary>
    Public Sub ListingPrintControls()
        Try
            m_talderexMsgString = ",,,".Split(",")

            For r As Integer = 1 To 2
                Dim repButton As New RadioButton

                With repButton
                    .Size = New Size(500, 30)
                    .Name = "repButton" & r
                    .Left = 30
                    .Top = r * 30

                    Select Case r
                        Case 1
                            .Text = "Current Page"
                            .Checked = True
                            m_talderexMsgString(0) = .Text
                        Case 2
                            .Text = "Pages"
                    End Select

                    ' Tag equals the caption, so slot 0 receives the visible text that FormClosing
                    ' compares with "Pages".
                    .Tag = .Text
                    .UseVisualStyleBackColor = True

                    ' These buttons get no KeyDown handler, unlike the other radio-button modes.
                    AddHandler .Click, AddressOf prnRButton_Click

                    Me.pnlComponents.Controls.Add(repButton)
                End With

                Dim pgText As New TextBox
                With pgText
                    .Size = New Size(30, 30)
                    ' Both boxes share Top 90. For r = 1, (1*30)*3 gives Left 90 for pgStart; for
                    ' r = 2 it gives 180 for pgEnd, with the "TO" label at 135 between them.
                    .Left = (r * 30) * 3
                    .Top = 90

                    Select Case r
                        Case 1
                            .Name = "pgStart"
                            .Text = m_parString(3)
                        Case 2
                            .Name = "pgEnd"
                            .Text = m_parString(4)
                    End Select

                    AddHandler .LostFocus, AddressOf pageTxt_LostFocus

                    Me.pnlComponents.Controls.Add(pgText)
                End With
            Next

            Dim pgLabel As New Label
            With pgLabel
                .Name = "pageLbl"
                .Size = New Size(30, 30)
                .Left = 135
                .Top = 90
                .Text = "TO"

                Me.pnlComponents.Controls.Add(pgLabel)
            End With

            m_talderexMsgString(1) = m_parString(3)
            m_talderexMsgString(2) = m_parString(4)
            m_talderexMsgString(3) = m_parString(5)
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Clamps the typed page on leaving the box. Negative becomes 1, and anything over the page
    ''' count in m_parString(5) becomes that count. The start is lowered to the current end, and the
    ''' end is raised to the current start. For example, with 10 pages and end 6, a start of 8
    ''' becomes 6. A typed 0 is not changed by the first rule.
    ''' </summary>
    Private Sub pageTxt_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim pgTxt As String = CType(sender, TextBox).Text

            If Val(pgTxt) < 0 Then
                pgTxt = 1
            End If

            If Val(pgTxt) > Val(m_parString(5)) Then
                pgTxt = Val(m_parString(5))
            End If

            Select Case CType(sender, TextBox).Name
                Case Is = "pgStart"
                    If Val(pgTxt) > m_talderexMsgString(2) Then
                        pgTxt = m_talderexMsgString(2)
                    End If

                    m_talderexMsgString(1) = pgTxt
                Case Is = "pgEnd"
                    If Val(pgTxt) < m_talderexMsgString(1) Then
                        pgTxt = m_talderexMsgString(1)
                    End If

                    m_talderexMsgString(2) = pgTxt
            End Select

            ' The clamped value is written back so the box shows what the slot holds.
            CType(sender, TextBox).Text = pgTxt
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Two independent choices sit in separate group boxes at x 30 and 230. Each radio button's Tag
    ''' is a Boolean, so slots 0 and 1 receive "True" or "False" as text, and both start as "True".
    ''' </summary>
    Public Sub indexControls()
        Try
            m_talderexMsgString = New String() {"", ""}

            For s As Integer = 0 To 1
                Dim panelControl As New GroupBox
                With panelControl
                    .Size = New Size(200, 100)
                    .Location = New Point((200 * s) + 30, 30)
                    .Text = String.Empty

                    Select Case s
                        Case 0
                            .Name = "cashGroupBox"

                            For r As Integer = 1 To 2
                                Dim cashRBtn As New RadioButton
                                With cashRBtn
                                    .Size = New Size(160, 30)
                                    .Location = New Point(30, r * 30)
                                    .Name = "cashButton" & r
                                    Select Case r
                                        Case 1
                                            .Text = "Cash"
                                            .Tag = True
                                            .Checked = True
                                            m_talderexMsgString(0) = True
                                        Case 2
                                            .Text = "Control Accounts"
                                            .Tag = False
                                    End Select

                                    .UseVisualStyleBackColor = True

                                    ' Radio buttons in different containers do not clear each
                                    ' other, so each group box keeps its own single choice.
                                    AddHandler .Click, AddressOf cashRButton_Click
                                    AddHandler .KeyDown, AddressOf cashRButton_KeyDown
                                End With

                                .Controls.Add(cashRBtn)
                            Next
                        Case 1
                            .Name = "postGroupBox"

                            For r As Integer = 1 To 2
                                Dim postRBtn As New RadioButton
                                With postRBtn
                                    .Size = New Size(160, 30)
                                    .Location = New Point(30, r * 30)
                                    .Name = "postButton" & r
                                    Select Case r
                                        Case 1
                                            .Text = "Incremental"
                                            .Tag = True
                                            .Checked = True
                                            m_talderexMsgString(1) = True
                                        Case 2
                                            .Text = "Regenerate"
                                            .Tag = False
                                    End Select

                                    .UseVisualStyleBackColor = True

                                    AddHandler .Click, AddressOf postRButton_Click
                                    AddHandler .KeyDown, AddressOf postRButton_KeyDown
                                End With

                                .Controls.Add(postRBtn)
                            Next

                    End Select

                    Me.pnlComponents.Controls.Add(panelControl)
                End With
            Next

            ' Focus starts on the Index button, so Enter accepts the defaults.
            btnYes.Select()
            btnYes.Focus()
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Slot 0 takes the backup type Tag, slot 1 the chosen year ids and slot 2 the folder, all
    ''' filled at close. The two panels sit side by side, each half the panel width minus 30. For
    ''' example, with a width of 600 each is 270 wide, at x 30 and 300.
    ''' </summary>
    Public Sub backupControls()
        Try
            m_talderexMsgString = New String() {"", "", ""}

            For s As Integer = 0 To 1
                Dim bkpPanel As New Panel
                With bkpPanel
                    .Size = New Size((pnlComponents.Width / 2) - 30, 120)
                    .Location = New Point(((pnlComponents.Width / 2) - 30) * s + 30, pnlComponents.Top)
                    .Text = String.Empty
                    .AutoScroll = True

                    Select Case s
                        Case 0
                            .Name = "backTypePnl_Highlight"

                            For r As Integer = 1 To 3
                                Dim bkpTypBtn As New RadioButton
                                With bkpTypBtn
                                    .Size = New Size(160, 25)
                                    .Name = "backupTypeButton" & r
                                    Select Case r
                                        Case 1
                                            ' Each button is placed 25 below the previous one
                                            ' found by name, so the buttons must be added in
                                            ' order. The hidden Encrypted button still takes its
                                            ' row, leaving Clone one row lower.
                                            .Location = New Point(30, bkpPanel.Top + 25)
                                            .Text = "BackUp"
                                            .Tag = "DUMP"
                                            .Checked = True
                                        Case 2
                                            .Location = New Point(30, bkpPanel.Controls("backupTypeButton1").Top + 25)
                                            .Text = "Encrypted"
                                            .Tag = "ENCRYPT"
                                            ' Hidden, so only BackUp (DUMP, the default) and Clone
                                            ' (SECURE) can be chosen by the user.
                                            .Visible = False
                                        Case 3
                                            .Location = New Point(30, bkpPanel.Controls("backupTypeButton2").Top + 25)
                                            .Text = "Clone"
                                            .Tag = "SECURE"
                                    End Select

                                    .UseVisualStyleBackColor = True

                                    AddHandler .Click, AddressOf backTypRBtn_Click
                                End With

                                .Controls.Add(bkpTypBtn)
                            Next

                        Case 1
                            .Name = "backYearPnl_Highlight"
                            .Visible = True

                            Dim dbTable As DataTable = Nothing
                            ' Loads the financial years of the current company, in mautono order.
                            ' Each row becomes a check box with fldvalue as caption and fldid as
                            ' Tag.
                            dbTable = talderexDbsTool.GetListTable("SELECT fldid, fldvalue " &
                                                              "FROM `" & talderexGV.talderexDatabaseName("talderex", False, "") & "`.`" & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "0011", "", "TableFinancialYear", "", "") & "` " &
                                                              "WHERE fldtype = '" & sqlText(galreniaDictionary("companyId")) & "' " &
                                                              "ORDER BY mautono", 1, False)

                            ' With no rows, the panel stays empty, and FormClosing then asks for a
                            ' year unless Clone is chosen.
                            If Not dbTable Is Nothing AndAlso dbTable.Rows.Count > 0 Then
                                Dim r As Integer = 0
                                For Each dbRow As DataRow In dbTable.Rows
                                    r += 1
                                    Dim yearCBox As New CheckBox
                                    With yearCBox
                                        .Size = New Size(150, 20)
                                        .Location = New Point(30, r * 20)
                                        .Name = "backYearCBox" & r
                                        .Text = dbRow("fldvalue")

                                        ' The row named "Current Year", compared
                                        ' case-insensitively, starts checked, so the default
                                        ' backup covers it without a click.
                                        If dbRow("fldvalue").ToLower = "Current Year".ToLower Then
                                            .Checked = True
                                        Else
                                            .Checked = False
                                        End If
                                        .Tag = dbRow("fldid")

                                        .UseVisualStyleBackColor = True

                                    End With

                                    .Controls.Add(yearCBox)
                                Next

                            End If
                    End Select

                    Me.pnlComponents.Controls.Add(bkpPanel)
                End With
            Next

            Dim pathLbl As New Label
            With pathLbl
                .Name = "backPathLbl"
                ' The path row is laid out from the type panel's bottom edge, so it moves with
                ' that panel's position and height.
                .Location = New Point(15, Me.pnlComponents.Controls("backTypePnl_Highlight").Top + Me.pnlComponents.Controls("backTypePnl_Highlight").Height + 10)
                .Text = "BackUp Path"
                .AutoSize = True

                Me.pnlComponents.Controls.Add(pathLbl)
            End With

            Dim pathTxtBx As New TextBox
            With pathTxtBx
                .Name = "backPathTxt_Border"
                .Size = New Size(pnlComponents.Width - 75, 30)
                .Location = New Point(15, pnlComponents.Controls("backPathLbl").Top + pnlComponents.Controls("backPathLbl").Height + 5)
                .BackColor = Color.LightCyan
                .Font = New Font("Segoe UI", 8, FontStyle.Regular)
                .Text = String.Empty

                Me.pnlComponents.Controls.Add(pathTxtBx)
            End With

            Dim selectBtn As New Button
            With selectBtn
                .Name = "backPathSelectBtn"
                .Size = New Size(30, pnlComponents.Controls("backPathTxt_Border").Height)
                ' The "..." button sits just right of the path box, at the same Top and height.
                .Location = New Point(pnlComponents.Controls("backPathTxt_Border").Width + 30, pnlComponents.Controls("backPathTxt_Border").Top)
                .Text = "..."
                AddHandler .Click, AddressOf backPathSelectBtn_Click

                Me.pnlComponents.Controls.Add(selectBtn)
            End With

            btnYes.Select()
            btnYes.Focus()
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Only reacts to clicks. The panel starts visible, which matches the default DUMP selection.
    ''' </summary>
    Private Sub backTypRBtn_Click(sender As System.Object, e As System.EventArgs)
        Try
            Select Case CType(sender, RadioButton).Tag.ToString.ToLower
                Case Is = "SECURE".ToLower
                    pnlComponents.Controls("backYearPnl_Highlight").Visible = False
                Case Else
                    pnlComponents.Controls("backYearPnl_Highlight").Visible = True
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub backPathSelectBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim brZipSelect As New FolderBrowserDialog
            With brZipSelect
                .Description = "Select Backup Folder"
            End With

            ' Only an OK result writes the path; a cancelled browse leaves the box as it was.
            If brZipSelect.ShowDialog = Windows.Forms.DialogResult.OK Then
                pnlComponents.Controls("backPathTxt_Border").Text = brZipSelect.SelectedPath
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The Tag is a Boolean, so slot 0 becomes "True" for Cash or "False" for Control Accounts.
    ''' </summary>
    Private Sub cashRButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            m_talderexMsgString(0) = CType(sender, RadioButton).Tag
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Slot 1 becomes "True" for Incremental or "False" for Regenerate.
    ''' </summary>
    Private Sub postRButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            m_talderexMsgString(1) = CType(sender, RadioButton).Tag
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Enter and Escape act as the dialog buttons, so the Index choice can be made from the
    ''' keyboard.
    ''' </summary>
    Private Sub cashRButton_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    btnYes.PerformClick()
                Case Keys.Escape
                    btnCancel.PerformClick()
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub postRButton_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    btnYes.PerformClick()
                Case Keys.Escape
                    btnCancel.PerformClick()
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Slots 0 and 1 receive the user id and password only through noteTxt_LostFocus. Slots 2 to 4
    ''' stay empty unless FormClosing finds a matching user row.
    ''' </summary>
    Public Sub loginControls()
        Try
            m_talderexMsgString = New String() {"", "", "", "", ""}

            For r As Integer = 1 To 2
                Dim loginLabel As New Label
                loginLabel.Name = "loginLbl_" & r
                loginLabel.Left = 30
                loginLabel.Top = r * 30

                Select Case r
                    Case 1
                        loginLabel.Text = "UserID"
                    Case 2
                        loginLabel.Text = "Password"
                End Select

                loginLabel.AutoSize = True

                Me.pnlComponents.Controls.Add(loginLabel)

                Dim loginText As New TextBox
                loginText.Name = "loginTxt_" & r
                loginText.Size = New Size(150, 30)
                loginText.Left = 100
                loginText.Top = r * 30

                Select Case r
                    Case 2
                        ' The password box masks its text with "*"; the masking does not change
                        ' the value that LostFocus stores in slot 1.
                        loginText.PasswordChar = "*"
                End Select

                loginText.Text = String.Empty
                AddHandler loginText.LostFocus, AddressOf noteTxt_LostFocus

                Me.pnlComponents.Controls.Add(loginText)
            Next

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
End Class
