' Stand-in for the master screens of the larger program's module assemblies (galreniaMasters.dll),
' which are not part of this source. A master menu entry's form code is its code type (01 customers,
' 02 suppliers, ...); the main window opens this form for it, and externalCall hands it the code that
' was right double-clicked in the lookup list. The form shows that code's record, read through the
' program's own masterDetails (products, as the program's own callers do, with "CodeListProduct").
Public Class galreniaMaster
    Inherits Form

    Private ReadOnly codeType As String
    Private ReadOnly recordGrid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

    Public Sub New(ByVal mdiFrmCall() As String, ByVal userSpec As talderexRAFiles, ByVal menuSpec As talderexRAFiles)
        codeType = menuSpec.fldValue.Split(",")(2)
        Controls.Add(recordGrid)
        showCode(mdiFrmCall(1))
    End Sub

    ''' <summary>
    ''' The main window brings an open screen forward with Select, the new code in
    ''' AccessibleDescription while it runs.
    ''' </summary>
    Protected Overrides Sub [Select](ByVal directed As Boolean, ByVal forward As Boolean)
        MyBase.Select(directed, forward)
        If AccessibleDescription <> "" Then showCode(AccessibleDescription)
    End Sub

    Private Sub showCode(ByVal code As String)
        If code = "" Then Exit Sub
        recordGrid.DataSource = New talderexDatabaseTools().masterDetails(code, False, codeType, "", True, If(codeType = "05", "CodeListProduct", "CodeList"))
    End Sub
End Class
