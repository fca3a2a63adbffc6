Imports System.ComponentModel

''' <summary>
''' A TabControl with a close button on the selected tab. The button turns DeepSkyBlue while the
''' pointer is over it, and a click raises CloseButtonClick with the button as sender.
''' </summary>
Public Class TabControlEx
    Inherits TabControl

    Public Event CloseButtonClick(ByVal sender As Object, ByVal e As CancelEventArgs)
    Private WithEvents closeButton As New Button

    Public Sub New()
        With closeButton
            .Text = "x"
            .Size = New Size(16, 16)
            .FlatStyle = FlatStyle.Flat
            .Font = New Font("Segoe UI", 6)
            .BackColor = SystemColors.Control
        End With
    End Sub

    ' A TabControl holds only TabPages, so the button sits on the control's parent, over the tab.
    Private Sub TabControlEx_ParentChanged(sender As Object, e As EventArgs) Handles Me.ParentChanged
        If Parent IsNot Nothing Then Parent.Controls.Add(closeButton)
    End Sub

    Private Sub placeCloseButton() Handles Me.SelectedIndexChanged, Me.Layout, Me.ControlAdded, Me.ControlRemoved, Me.LocationChanged
        If SelectedIndex < 0 OrElse SelectedIndex >= TabCount Then closeButton.Visible = False : Return
        Dim tabRect As Rectangle = GetTabRect(SelectedIndex)
        closeButton.Location = New Point(Left + tabRect.Right - closeButton.Width - 2, Top + tabRect.Top + (tabRect.Height - closeButton.Height) \ 2)
        closeButton.Visible = True
        closeButton.BringToFront()
    End Sub

    Private Sub closeButton_MouseEnter(sender As Object, e As EventArgs) Handles closeButton.MouseEnter
        closeButton.BackColor = Color.DeepSkyBlue
    End Sub

    Private Sub closeButton_MouseLeave(sender As Object, e As EventArgs) Handles closeButton.MouseLeave
        closeButton.BackColor = SystemColors.Control
    End Sub

    Private Sub closeButton_Click(sender As Object, e As EventArgs) Handles closeButton.Click
        RaiseEvent CloseButtonClick(closeButton, New CancelEventArgs())
    End Sub
End Class
