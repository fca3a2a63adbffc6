' A user control that lets the user view and set options held in lists of talderexRAFiles records.
' The WriteOnly properties take the host's settings, and talderexFileofType uses them to pick
' which lists become mlist and dlist. talderexOptionList must be assigned before
' talderexFileofType for the "custom" case to use it. The two filter functions are predicates that
' test a record's group, and also its id, against a string array. varChanged raises
' VariableChanged, changeCodeType cycles cmbCodeType, and the mouse handlers drag the control
' while allowCoolMove is True.
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    Private WithEvents toolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents dgvOptions As System.Windows.Forms.DataGridView
    Friend WithEvents tsbdefault As System.Windows.Forms.ToolStripButton
    Friend WithEvents tscbRetain As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbCaption As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pnlMasterCode As System.Windows.Forms.Panel
    Friend WithEvents pnlPeriod As System.Windows.Forms.Panel
    Friend WithEvents DateString As System.Windows.Forms.TextBox
    Friend WithEvents toDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents fromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmbPeriod As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlText As System.Windows.Forms.Panel
    Friend WithEvents mText As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents tsbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRetain As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbSet As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbReset As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlDate As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Public WithEvents dgvCurrent As System.Windows.Forms.DataGridView
    Friend WithEvents pnlId As System.Windows.Forms.Panel
    Friend WithEvents mName As System.Windows.Forms.TextBox
    Friend WithEvents lblmcode As System.Windows.Forms.Label
    Friend WithEvents mcode As System.Windows.Forms.TextBox
    Friend WithEvents pnlCodeType As System.Windows.Forms.Panel
    Friend WithEvents bCode As System.Windows.Forms.TextBox
    Friend WithEvents lblCodeType As System.Windows.Forms.Label
    Friend WithEvents cmbCodeType As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' ByVal is used for a simpe temporary change of the VariableValue. ByRef is used for permanent change.
    '''  therefor varChanged runs for all change events.
    ''' </summary>
    ''' <remarks></remarks>
#Region "Property Definitions"
    ''' <summary>
    ''' Declared WithEvents, so events of the database tool can be handled in this class through
    ''' Handles clauses.
    ''' </summary>
    Private WithEvents talderexDbsTool As talderexDatabaseTools 'database tool
    ''' <summary>
    ''' Raised only from the varChanged setter, which passes the newly stored Boolean.
    ''' </summary>
    Public Event VariableChanged As VariableChangedEventHandler
#End Region

#Region "Functions"
    ''' <summary>
    ''' Matches a record only when fldGroup equals argument(0) and fldId equals argument(1). For
    ''' example, {"EA.00","7"} matches group "EA.00" with id "7". Any failure, such as a one-element
    ''' array whose group matches, goes to the error handler and returns False.
    ''' </summary>
    Public Function talderexFindFilters(ByVal item As talderexRAFiles, ByVal argument() As String) As Boolean

        'returns true with the passed group and identity
        Dim Result As Boolean = False

        Try

            ' argument(1) is read only after the group matches, so a short array fails only for
            ' records in the requested group.
            If item.fldGroup = argument(0) Then
                If item.fldId = argument(1) Then
                    Result = True
                End If
            Else
                Result = False
            End If

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try

        Return Result

    End Function

    ''' <summary>
    ''' Matches on group alone, either against the first four characters of argument(0) or against
    ''' the whole string. With "EA.00", groups "EA.0" and "EA.00" both match. An empty argument
    ''' returns False at once. A non-empty argument shorter than four characters makes Substring
    ''' throw, which is logged and gives False.
    ''' </summary>
    Public Function talderexFindFiltersList _
        (ByVal item As talderexRAFiles, ByVal argument() As String) As Boolean

        'returns true with the passed group string
        'compares string variable of 4 chars to the group - if code is activated for EA then
        'argument(0) will be 'EA.00'
        Dim Result As Boolean = False

        Try

            If argument(0).Length = 0 Then
                Result = False
                Exit Function
            End If

            ' Or, not OrElse, evaluates both sides, so Substring runs even when the full-string
            ' comparison would already match.
            If (item.fldGroup = argument(0).Substring(0, 4) _
            Or item.fldGroup = argument(0)) Then
                Result = True
            Else
                Result = False
            End If

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Result = False
        Finally

        End Try

        Return Result

    End Function

    ''' <summary>
    ''' The setter raises VariableChanged on every assignment, even when the new value equals the
    ''' stored one.
    ''' </summary>
    Property varChanged() As Boolean
        Get

            'Returns the variable value.
            varChanged = mvarValue
        End Get
        Set(ByVal Value As Boolean)

            'Assigns a value to the variable.
            mvarValue = Value

            'Raise the VariableChanged event.
            RaiseEvent VariableChanged(mvarValue)
        End Set
    End Property

    WriteOnly Property talderexActiveControl() As Object
        Set(ByVal value As Object)
            mActiveControl = value
        End Set
    End Property

    ''' <summary>
    ''' Only stored here; it is read when talderexFileofType is set to "custom", so it must be
    ''' assigned first.
    ''' </summary>
    WriteOnly Property talderexOptionList() As List(Of talderexRAFiles)
        Set(ByVal value As List(Of talderexRAFiles))
            optionListOf = value
        End Set
    End Property

    ''' <summary>
    ''' The type string is compared in lower case, so "Custom" and "CUSTOM" behave alike. A value
    ''' matching no case leaves mlist and dlist as they were. A Nothing value makes ToLower throw,
    ''' and this setter has no handler for that.
    ''' </summary>
    WriteOnly Property talderexFileofType() As String
        Set(ByVal value As String)

            'use this to pass custom or initialize
            Ftype = value

            Select Case Ftype.ToLower
                Case "custom"
                    ' talderexOptionList must be set before this property for the passed list to be
                    ' used. Otherwise the list comes from renriZaVariables.mlistCustom through
                    ' talderexStreamCopy.
                    If optionListOf Is Nothing Then
                        mlist = talderexRAFiles.talderexStreamCopy(Of talderexRAFiles)(renriZaVariables.mlistCustom)
                    Else
                        mlist = optionListOf
                    End If

                    ' In the custom case, dlist always comes from the shared dlistCustom,
                    ' whichever list fed mlist.
                    dlist = renriZaVariables.dlistCustom
                Case "initialize"
                    mlist = renriZaVariables.mlistInitialize
                    ' mlist and dlist end up holding the same list reference, so a change through
                    ' one is seen through the other.
                    dlist = mlist
                Case "pathsetup"
                    ' The pathsetup list is read from the file named by talderexFileName, and
                    ' dlist shares the result.
                    mlist = talderexRAFiles.talderexStreamRead( _
                                talderexGV.talderexFileName("pathsetup", 1, 2, "", ""))
                    dlist = mlist
            End Select

        End Set
    End Property

    WriteOnly Property talderexGroupString() As String
        Set(ByVal value As String)
            groupString = value
        End Set
    End Property

    WriteOnly Property talderexIdString() As String
        Set(ByVal value As String)
            idString = value
        End Set
    End Property

    WriteOnly Property talderexMenuSpec() As String
        Set(ByVal value As String)
            menuSpecOf = value
        End Set
    End Property

    WriteOnly Property talderexSaveValue() As Integer
        Set(ByVal value As Integer)
            SaveValue = value
        End Set
    End Property

    ''' <summary>
    ''' Advances the selection and wraps from the last item back to the first. With three items,
    ''' index 2 becomes 0 and index 0 becomes 1. With no selection (-1), the first item is selected.
    ''' A single selected item stays at 0. An empty list makes the assignment of 0 throw, which goes
    ''' to the error handler.
    ''' </summary>
    Public Sub changeCodeType()

        Try

            With cmbCodeType
                If .SelectedIndex < .Items.Count - 1 Then
                    .SelectedIndex += 1
                Else
                    .SelectedIndex = 0
                End If
            End With

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try

    End Sub

#End Region

#Region "Subs"

    ''' <summary>
    ''' e.X and e.Y are relative to the control, so the offset from myCoolPoint moves the control by
    ''' exactly the pointer's travel. With Location (100,50), myCoolPoint (10,10) and the pointer at
    ''' (15,12), the control moves to (105,52).
    ''' </summary>
    Private Sub optionlist_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Try

            If (allowCoolMove = True) Then
                Me.Location = _
                    New System.Drawing.Point( _
                        Me.Location.X + e.X - myCoolPoint.X, _
                        Me.Location.Y + e.Y - myCoolPoint.Y)
            End If

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try

    End Sub

    Private Sub optionlist_MouseUp(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs)

        'allows you to move the window.The form must handle the following mouse events

        Try
            ' Clearing the flag stops MouseMove from moving the control until a drag is started
            ' again.
            allowCoolMove = False
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try

    End Sub

#End Region


#Region "List Properites"

    ''' <summary>
    ''' This is used with the Tabs for the SubLevels.
    ''' </summary>
    ''' <remarks>
    ''' to hide the panel that holds the combe
    ''' when submit details
    ''' </remarks>
    Public ReadOnly Property loadSelectCombo() As Boolean
        Get
            ' The property has no condition, so callers always get True.
            Return True
        End Get
    End Property


#End Region

End Class
