Public Delegate Sub VariableChangedEventHandler(ByVal varValue As Boolean)

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer
    Private mvarValue As Boolean
    Private allowCoolMove As Boolean = False
    Private myCoolPoint As Point = Nothing

    Public Sub New()
        InitializeComponent()
        talderexGV = New renriZaVariables
        talderexDbsTool = New talderexDatabaseTools
        dtpFormat = fromDate.Format
        AddHandler Me.MouseDown, AddressOf optionlist_MouseDown
        AddHandler Me.MouseMove, AddressOf optionlist_MouseMove
        AddHandler Me.MouseUp, AddressOf optionlist_MouseUp
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub optionlist_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            ' Starts the drag from the grab point; MouseMove follows it until MouseUp.
            allowCoolMove = True
            myCoolPoint = New Point(e.X, e.Y)
            Me.Cursor = Cursors.SizeAll
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub cmbCodeType_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbCodeType.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    bCode.Focus()
                Case Keys.F7
                    changeCodeType()
                Case CInt(e.Alt) And Keys.Left
                    dgvCurrent.Focus()
                Case CInt(e.Alt) And Keys.Right
                    bCode.Focus()
                Case Keys.Escape
                    dgvCurrent.Focus()
                    pnlMasterCode.Visible = False
            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub tsbReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbReset.Click
        Try
            ' Rebinds the grid to the values as they are held, dropping edits not yet set.
            Dim reloaded As Boolean = setDataSource
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbCaption = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbSet = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbdefault = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbReset = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbRetain = New System.Windows.Forms.ToolStripLabel()
        Me.tscbRetain = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbExit = New System.Windows.Forms.ToolStripButton()
        Me.dgvCurrent = New System.Windows.Forms.DataGridView()
        Me.dgvOptions = New System.Windows.Forms.DataGridView()
        Me.pnlMasterCode = New System.Windows.Forms.Panel()
        Me.pnlCodeType = New System.Windows.Forms.Panel()
        Me.lblCodeType = New System.Windows.Forms.Label()
        Me.cmbCodeType = New System.Windows.Forms.ComboBox()
        Me.bCode = New System.Windows.Forms.TextBox()
        Me.pnlId = New System.Windows.Forms.Panel()
        Me.lblmcode = New System.Windows.Forms.Label()
        Me.mcode = New System.Windows.Forms.TextBox()
        Me.mName = New System.Windows.Forms.TextBox()
        Me.pnlPeriod = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.fromDate = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.toDate = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbPeriod = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DateString = New System.Windows.Forms.TextBox()
        Me.pnlText = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.mText = New System.Windows.Forms.TextBox()
        Me.pnlDate = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'toolStrip1
        '
        Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbCaption, Me.ToolStripSeparator1, Me.tsbSet, Me.ToolStripSeparator2, Me.tsbdefault, Me.ToolStripSeparator3, Me.tsbReset, Me.ToolStripSeparator4, Me.tsbRetain, Me.tscbRetain, Me.ToolStripSeparator5, Me.tsbExit})
        Me.toolStrip1.Name = "toolStrip1"
        Me.tsbCaption.Name = "tsbCaption"
        Me.tsbSet.Name = "tsbSet"
        Me.tsbSet.Text = "Set"
        Me.tsbdefault.Name = "tsbdefault"
        Me.tsbdefault.Text = "Default"
        Me.tsbReset.Name = "tsbReset"
        Me.tsbReset.Text = "Reset"
        Me.tsbRetain.Name = "tsbRetain"
        Me.tsbRetain.Text = "Retain"
        Me.tscbRetain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscbRetain.Items.AddRange(New Object() {"Yes", "No"})
        Me.tscbRetain.Name = "tscbRetain"
        Me.tscbRetain.Size = New System.Drawing.Size(60, 25)
        Me.tsbExit.Name = "tsbExit"
        Me.tsbExit.Text = "Exit"
        '
        'grids
        '
        Me.dgvCurrent.AllowUserToAddRows = False
        Me.dgvCurrent.AllowUserToDeleteRows = False
        Me.dgvCurrent.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvCurrent.MultiSelect = False
        Me.dgvCurrent.Name = "dgvCurrent"
        Me.dgvOptions.AllowUserToAddRows = False
        Me.dgvOptions.AllowUserToDeleteRows = False
        Me.dgvOptions.ReadOnly = True
        Me.dgvOptions.MultiSelect = False
        Me.dgvOptions.Name = "dgvOptions"
        Me.dgvOptions.Visible = False
        '
        'pnlMasterCode: the code type row above the id row
        '
        Me.lblCodeType.Location = New System.Drawing.Point(10, 8)
        Me.lblCodeType.Size = New System.Drawing.Size(70, 20)
        Me.lblCodeType.Text = "Code Type"
        Me.cmbCodeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCodeType.Items.AddRange(New Object() {"PID", "UID"})
        Me.cmbCodeType.Location = New System.Drawing.Point(85, 5)
        Me.cmbCodeType.Name = "cmbCodeType"
        Me.cmbCodeType.Size = New System.Drawing.Size(80, 21)
        Me.bCode.Location = New System.Drawing.Point(175, 5)
        Me.bCode.Name = "bCode"
        Me.bCode.Size = New System.Drawing.Size(200, 20)
        Me.pnlCodeType.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCodeType, Me.cmbCodeType, Me.bCode})
        Me.pnlCodeType.Location = New System.Drawing.Point(0, 0)
        Me.pnlCodeType.Name = "pnlCodeType"
        Me.pnlCodeType.Size = New System.Drawing.Size(600, 30)
        Me.lblmcode.Location = New System.Drawing.Point(10, 8)
        Me.lblmcode.Size = New System.Drawing.Size(70, 20)
        Me.lblmcode.Text = "Code"
        Me.mcode.Location = New System.Drawing.Point(85, 5)
        Me.mcode.Name = "mcode"
        Me.mcode.Size = New System.Drawing.Size(120, 20)
        Me.mName.Location = New System.Drawing.Point(215, 5)
        Me.mName.Name = "mName"
        Me.mName.ReadOnly = True
        Me.mName.Size = New System.Drawing.Size(300, 20)
        Me.pnlId.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblmcode, Me.mcode, Me.mName})
        Me.pnlId.Location = New System.Drawing.Point(0, 0)
        Me.pnlId.Name = "pnlId"
        Me.pnlId.Size = New System.Drawing.Size(600, 30)
        Me.pnlMasterCode.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlCodeType, Me.pnlId})
        Me.pnlMasterCode.Name = "pnlMasterCode"
        Me.pnlMasterCode.Visible = False
        '
        'pnlPeriod: start and end pickers with the period choice
        '
        Me.Label3.Location = New System.Drawing.Point(10, 8)
        Me.Label3.Size = New System.Drawing.Size(45, 20)
        Me.Label3.Text = "Start"
        Me.fromDate.Location = New System.Drawing.Point(60, 5)
        Me.fromDate.Name = "fromDate"
        Me.fromDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.fromDate.Size = New System.Drawing.Size(150, 20)
        Me.Label4.Location = New System.Drawing.Point(220, 8)
        Me.Label4.Size = New System.Drawing.Size(35, 20)
        Me.Label4.Text = "End"
        Me.toDate.Location = New System.Drawing.Point(260, 5)
        Me.toDate.Name = "toDate"
        Me.toDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.toDate.Size = New System.Drawing.Size(150, 20)
        Me.Label1.Location = New System.Drawing.Point(420, 8)
        Me.Label1.Size = New System.Drawing.Size(45, 20)
        Me.Label1.Text = "Period"
        Me.cmbPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPeriod.Items.AddRange(New Object() {"Custom", "Today", "Week", "Month", "Year", "January", "February", "March", "April", "May", "June", "July", "August", "September", "October", "November", "December"})
        Me.cmbPeriod.Location = New System.Drawing.Point(470, 5)
        Me.cmbPeriod.Name = "cmbPeriod"
        Me.cmbPeriod.Size = New System.Drawing.Size(110, 21)
        Me.Label2.Location = New System.Drawing.Point(10, 35)
        Me.Label2.Size = New System.Drawing.Size(450, 20)
        Me.Label2.Text = "F11 steps through the periods."
        Me.DateString.Name = "DateString"
        Me.DateString.Visible = False
        Me.pnlPeriod.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label3, Me.fromDate, Me.Label4, Me.toDate, Me.Label1, Me.cmbPeriod, Me.Label2, Me.DateString})
        Me.pnlPeriod.Name = "pnlPeriod"
        Me.pnlPeriod.Visible = False
        '
        'pnlText and pnlDate
        '
        Me.Label6.Location = New System.Drawing.Point(10, 8)
        Me.Label6.Size = New System.Drawing.Size(45, 20)
        Me.Label6.Text = "Value"
        Me.mText.Location = New System.Drawing.Point(60, 5)
        Me.mText.Name = "mText"
        Me.mText.Size = New System.Drawing.Size(500, 20)
        Me.pnlText.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label6, Me.mText})
        Me.pnlText.Name = "pnlText"
        Me.pnlText.Visible = False
        Me.Label9.Location = New System.Drawing.Point(10, 8)
        Me.Label9.Size = New System.Drawing.Size(45, 20)
        Me.Label9.Text = "Date"
        Me.dtpDate.Location = New System.Drawing.Point(60, 5)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpDate.Size = New System.Drawing.Size(150, 20)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Visible = False
        Me.pnlDate.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label9, Me.dtpDate, Me.TextBox1})
        Me.pnlDate.Name = "pnlDate"
        Me.pnlDate.Visible = False
        '
        'optionlist
        '
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.dgvOptions, Me.pnlMasterCode, Me.pnlPeriod, Me.pnlText, Me.pnlDate, Me.dgvCurrent, Me.toolStrip1})
        Me.Name = "optionlist"
        Me.Size = New System.Drawing.Size(600, 600)
        Me.Visible = False
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
