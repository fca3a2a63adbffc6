Imports System.Drawing.Drawing2D

''' <summary>
''' Keeps two gradient colours, set only through the write-only properties, and uses them whenever
''' control_paint runs as a Paint handler for the sending control.
''' </summary>
Public Class galreniaInterfaceStyle
    Dim _paintColor1 As Color
    Dim _paintColor2 As Color
    Sub control_paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Paint event handler that paints a diagonal gradient background
        Try
            Dim ctrl As Control = CType(sender, Control)
            ' A zero-size rectangle cannot build a LinearGradientBrush, so painting is skipped.
            If ctrl.Width <= 0 Or ctrl.Height <= 0 Then Exit Sub
            Dim rect As New Rectangle(0, 0, ctrl.Width, ctrl.Height)
            ' ForwardDiagonal blends from the first colour at top-left to the second at
            ' bottom-right, and Using frees the brush after each paint.
            Using brush As New LinearGradientBrush(rect, _paintColor1, _paintColor2, LinearGradientMode.ForwardDiagonal)
                e.Graphics.FillRectangle(brush, rect)
            End Using
        Catch ex As Exception
            ' Failures, such as a sender that is not a Control, go to the shared handler instead
            ' of leaving the paint event.
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    WriteOnly Property gradientColor1() As Color
        Set(ByVal value As Color)
            _paintColor1 = value
        End Set
    End Property
    WriteOnly Property gradientColor2() As Color
        Set(ByVal value As Color)
            _paintColor2 = value
        End Set
    End Property
End Class
