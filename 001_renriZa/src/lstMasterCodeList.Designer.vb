<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class lstMasterCodeList
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(lstMasterCodeList))
        Me.btnExit = New System.Windows.Forms.Button()
        Me.codeListGrid = New System.Windows.Forms.DataGridView()
        Me.searchText = New System.Windows.Forms.TextBox()
        Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonToggle = New System.Windows.Forms.ToolStripButton()
        Me.tssBtnToggle = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonStock = New System.Windows.Forms.ToolStripButton()
        Me.tslLocate = New System.Windows.Forms.ToolStripLabel()
        Me.tscbLocate = New System.Windows.Forms.ToolStripComboBox()
        Me.lblLoading = New System.Windows.Forms.Label()
        Me.stockGrid = New System.Windows.Forms.DataGridView()
        CType(Me.codeListGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toolStrip1.SuspendLayout()
        CType(Me.stockGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(47, 28)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(20, 20)
        Me.btnExit.TabIndex = 80
        Me.btnExit.Text = "Button1"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'codeListGrid
        '
        Me.codeListGrid.AllowUserToAddRows = False
        Me.codeListGrid.AllowUserToDeleteRows = False
        Me.codeListGrid.AllowUserToOrderColumns = True
        Me.codeListGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.codeListGrid.Location = New System.Drawing.Point(16, 28)
        Me.codeListGrid.Name = "codeListGrid"
        Me.codeListGrid.ReadOnly = True
        Me.codeListGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.codeListGrid.Size = New System.Drawing.Size(10, 20)
        Me.codeListGrid.StandardTab = True
        Me.codeListGrid.TabIndex = 79
        '
        'searchText
        '
        Me.searchText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.searchText.Location = New System.Drawing.Point(32, 28)
        Me.searchText.Name = "searchText"
        Me.searchText.Size = New System.Drawing.Size(10, 20)
        Me.searchText.TabIndex = 78
        Me.searchText.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'toolStrip1
        '
        Me.toolStrip1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBox1, Me.ToolStripSeparator6, Me.ToolStripButtonToggle, Me.tssBtnToggle, Me.ToolStripButtonStock, Me.tslLocate, Me.tscbLocate})
        Me.toolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.toolStrip1.Name = "toolStrip1"
        Me.toolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.toolStrip1.Size = New System.Drawing.Size(392, 25)
        Me.toolStrip1.TabIndex = 81
        Me.toolStrip1.Text = "toolStrip1"
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.AutoSize = False
        Me.ToolStripComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.ToolStripComboBox1.Items.AddRange(New Object() {"Popup", "Listing"})
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(60, 23)
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonToggle
        '
        Me.ToolStripButtonToggle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonToggle.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripButtonToggle.Image = CType(resources.GetObject("ToolStripButtonToggle.Image"), System.Drawing.Image)
        Me.ToolStripButtonToggle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonToggle.Name = "ToolStripButtonToggle"
        Me.ToolStripButtonToggle.Size = New System.Drawing.Size(46, 22)
        Me.ToolStripButtonToggle.Text = "&Toggle"
        '
        'tssBtnToggle
        '
        Me.tssBtnToggle.Name = "tssBtnToggle"
        Me.tssBtnToggle.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonStock
        '
        Me.ToolStripButtonStock.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonStock.Image = CType(resources.GetObject("ToolStripButtonStock.Image"), System.Drawing.Image)
        Me.ToolStripButtonStock.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonStock.Name = "ToolStripButtonStock"
        Me.ToolStripButtonStock.Size = New System.Drawing.Size(40, 22)
        Me.ToolStripButtonStock.Text = "&Stock"
        Me.ToolStripButtonStock.Visible = False
        '
        'tslLocate
        '
        Me.tslLocate.Name = "tslLocate"
        Me.tslLocate.Size = New System.Drawing.Size(73, 22)
        Me.tslLocate.Text = "F7 Locate By"
        Me.tslLocate.Visible = False
        '
        'tscbLocate
        '
        Me.tscbLocate.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.tscbLocate.Items.AddRange(New Object() {"None", "Telephone", "Mobile", "Alias"})
        Me.tscbLocate.Name = "tscbLocate"
        Me.tscbLocate.Size = New System.Drawing.Size(121, 25)
        Me.tscbLocate.Text = "None"
        Me.tscbLocate.Visible = False
        '
        'lblLoading
        '
        Me.lblLoading.Location = New System.Drawing.Point(32, 51)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(30, 20)
        Me.lblLoading.TabIndex = 82
        Me.lblLoading.Text = "Loading......."
        Me.lblLoading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblLoading.Visible = False
        '
        'stockGrid
        '
        Me.stockGrid.AllowUserToAddRows = False
        Me.stockGrid.AllowUserToDeleteRows = False
        Me.stockGrid.AllowUserToOrderColumns = True
        Me.stockGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.stockGrid.Location = New System.Drawing.Point(73, 28)
        Me.stockGrid.Name = "stockGrid"
        Me.stockGrid.ReadOnly = True
        Me.stockGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.stockGrid.Size = New System.Drawing.Size(10, 20)
        Me.stockGrid.StandardTab = True
        Me.stockGrid.TabIndex = 83
        Me.stockGrid.Visible = False
        '
        'lstMasterCodeList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.stockGrid)
        Me.Controls.Add(Me.lblLoading)
        Me.Controls.Add(Me.toolStrip1)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.codeListGrid)
        Me.Controls.Add(Me.searchText)
        Me.Name = "lstMasterCodeList"
        Me.Size = New System.Drawing.Size(392, 103)
        CType(Me.codeListGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.toolStrip1.ResumeLayout(False)
        Me.toolStrip1.PerformLayout()
        CType(Me.stockGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents codeListGrid As System.Windows.Forms.DataGridView
    Friend WithEvents searchText As System.Windows.Forms.TextBox
    Private WithEvents toolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonToggle As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents tscbLocate As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tslLocate As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tssBtnToggle As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonStock As System.Windows.Forms.ToolStripButton
    Friend WithEvents stockGrid As System.Windows.Forms.DataGridView
End Class
