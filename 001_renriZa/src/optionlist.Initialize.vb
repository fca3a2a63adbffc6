' Sets up this option-list user control when its initializeMCL property is read. It lays out the
' master-code panel, then binds a grid of current values built from mlist for groupString and
' idString. It then binds a hidden grid of optional values built from dlist for the id of the
' selected or first current row. The code-type combo box gets BNO and PNO only when the client's
' Inventory settings for Barcode and PartNumber are not "ENABLE". talderexGV, mlist, dlist,
' groupString and idString are read but never set here, so they must be assigned before the
' property is read.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    Private talderexGV As renriZaVariables
    ''' <summary>
    ''' mlist feeds the current-values grid and dlist feeds the optional-values grid.
    ''' </summary>
    Private mlist, dlist As List(Of talderexRAFiles)
    Private groupString, idString As String

    ''' <summary>
    ''' The getter does the whole setup; it returns setDataSource's result on success and False
    ''' after any exception.
    ''' </summary>
    Public ReadOnly Property initializeMCL() As Boolean
        Get
            'Setup Property Defaults
            Try
                tsbCaption.Text = "Ralviria"

                'Setup Panel
                pnlMasterCode.Location = New Point(0, Me.Height - 170)
                ' Both offsets follow the control's height; for a height of 600 the panel starts
                ' at y 430 and is 140 high, across the full width.
                pnlMasterCode.Size = New Point(Me.Width, Me.Height - 460)

                'Load Current List Grid
                Dim clist As List(Of talderexRAFiles)
                clist = talderexGV.talderexListObject(mlist, "=", "List", groupString, idString)
                With dgvCurrent
                    .Location = New Point(0, 26)
                    ' The grid starts below a 26-pixel strip at the top; with a height of 600 it
                    ' is 500 high.
                    .Size = New Point(Me.Width, Me.Height - 100)
                    .CurrentCell = Nothing
                    .DataSource = clist
                    .BackColor = Me.BackColor
                    .ForeColor = Color.Black
                    .Font = New Font("Segoe UI", 8, FontStyle.Regular)
                    .BackgroundColor = Color.White
                    .RowsDefaultCellStyle.BackColor = Color.FromArgb(191, 205, 219)
                    .AlternatingRowsDefaultCellStyle.BackColor = Color.White
                    .RowTemplate.Height = 20
                    .Columns("fldDescription").DisplayIndex = 0
                    .Columns("fldDescription").HeaderText = "Description"
                    .Columns("fldDescription").Width = 150
                    .Columns("fldValue").DisplayIndex = 1
                    .Columns("fldValue").HeaderText = "Current Values"
                    .Columns("fldValue").Width = 350

                    ' Hidden columns stay bound, so fldId can still be read from the cells further
                    ' down.
                    .Columns("fldGroup").Visible = False
                    .Columns("fldType").Visible = False
                    .Columns("fldId").Visible = False

                End With


                'Load Options LIst grid
                Dim oList As List(Of talderexRAFiles)
                Dim tempId As String = String.Empty
                If dgvCurrent.SelectedRows.Count > 0 Then
                    ' The cell's Value object is converted to String on assignment.
                    tempId = dgvCurrent.Rows(dgvCurrent.SelectedRows(0).Index).Cells("fldId").Value
                ElseIf dgvCurrent.Rows.Count > 0 Then
                    ' With no selected row the first row's id is used; an empty list keeps it empty.
                    tempId = dgvCurrent.Rows(0).Cells("fldId").Value
                End If

                ' This uses the same group, but the id comes from the current row instead of
                ' idString, so the options belong to that row.
                oList = talderexGV.talderexListObject(dlist, "=", "List", groupString, tempId)


                With dgvOptions
                    .Location = New Point(40, Me.Height - 170)
                    .Size = New Point(480, Me.Height - 460)
                    .DataSource = oList
                    .BackColor = Me.BackColor
                    .ForeColor = Color.Black
                    .Font = New Font("Segoe UI", 8, FontStyle.Regular)
                    .BackgroundColor = Color.White
                    .RowsDefaultCellStyle.BackColor = Color.FromArgb(191, 205, 219)
                    .AlternatingRowsDefaultCellStyle.BackColor = Color.White

                    .RowTemplate.Height = 20
                    .Columns("fldValue").DisplayIndex = 0
                    .Columns("fldValue").HeaderText = "Optional Values"
                    ' The value column leaves 70 pixels of the 480-pixel grid, so it is 410 wide.
                    .Columns("fldValue").Width = .Width - 70

                    .Columns("fldGroup").Visible = False
                    .Columns("fldType").Visible = False
                    .Columns("fldId").Visible = False
                    .Columns("fldDescription").Visible = False
                    ' The options grid is bound but starts hidden.
                    .Visible = False

                End With


                ' This overload's result is compared as text, and BNO is added when the Barcode
                ' setting is anything other than "ENABLE".
                If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", "", "", "", "Barcode") <> "ENABLE" Then
                    cmbCodeType.Items.Add("BNO")
                End If
                If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", "", "", "", "PartNumber") <> "ENABLE" Then
                    cmbCodeType.Items.Add("PNO")
                End If
                cmbCodeType.SelectedItem = "PID"

                Me.Visible = True

                ' The count check avoids indexing an empty list; populateList receives the type of
                ' the first current entry.
                If clist.Count > 0 Then
                    populateList(clist(0).fldType)
                End If
                dgvCurrent.Focus()

                Return setDataSource

            Catch ex As Exception
                ' Failures go to the shared error handler, and any layout and bindings already
                ' applied stay in place.
                renriZaVariables.talderexErrorHandler(ex)
                Return False
            Finally

            End Try
        End Get
    End Property

End Class
