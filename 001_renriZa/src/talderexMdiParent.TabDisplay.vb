' Partial form class holding status-strip, error-provider and tooltip controls, plus a routine
' that decides whether a named form needs a new tab. If a tab with that caption already exists,
' the routine selects it and sets the tab's form AccessibleDescription from mdiFrmCall while
' selecting it, then clears it. Otherwise it reports that a new tab may be opened, unless more
' than seven tabs are open.
Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

    Public WithEvents StatusStrip1 As StatusStrip
    Public WithEvents tsbDateTime As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents tslCancel As ToolStripStatusLabel
    Public WithEvents ep1 As System.Windows.Forms.ErrorProvider
    Public WithEvents ToolTipMdi As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Returns True only when no tab has this caption and at most seven tabs exist.
    ''' </summary>
    Private Function talderexTabedFormDisplay(ByVal talderexFormName As String) As Boolean

        Dim talderexResult As Boolean = False

        Try
            Dim talderexNameExist As Boolean = False

            For i As Integer = 0 To TabForms.TabPages.Count - 1
                If TabForms.TabPages(i).Text = talderexFormName Then
                    talderexNameExist = True
                    Exit For
                End If
            Next
            If talderexNameExist = True Then
                ' Every tab whose caption matches is selected in turn, so with duplicate captions
                ' the last match ends up selected.
                For i As Integer = 0 To TabForms.TabPages.Count - 1
                    If TabForms.TabPages(i).Text = talderexFormName Then
                        TabForms.SelectedIndex = i

                        Dim talderexObjForm As Form
                        talderexObjForm = CType(TabForms.SelectedTab.Tag, Form)

                        ' The name comparison ignores case. For jobCard, all mdiFrmCall values are
                        ' joined and the trailing ", " is cut off; for example, {"A","B"} gives
                        ' "A, B".
                        If talderexObjForm.Name.ToLower = "jobCard".ToLower Then
                            talderexObjForm.AccessibleDescription = String.Empty

                            For Each sVal As String In mdiFrmCall
                                talderexObjForm.AccessibleDescription &= sVal & ", "
                            Next

                            talderexObjForm.AccessibleDescription = talderexObjForm.AccessibleDescription.Remove(talderexObjForm.AccessibleDescription.Length - 2, 2)
                        Else
                            ' Other forms get only the element at index 1.
                            talderexObjForm.AccessibleDescription = mdiFrmCall(1)
                        End If
                        talderexObjForm.Select()
                        ' Cleared right after Select, so the value is set only while the form is
                        ' being selected.
                        talderexObjForm.AccessibleDescription = ""
                        talderexObjForm.Refresh()

                    End If
                Next
            Else
                talderexResult = True
            End If

            ' This check runs after both branches, so with eight or more tabs the result is False
            ' even for a new name.
            If TabForms.TabPages.Count > 7 Then
                talderexResult = False
            End If

            Return talderexResult

        Catch ex As Exception
            ' The result stays as it was set before the exception.
            talderexErrorHandler(ex)
            Return talderexResult
        Finally


        End Try

    End Function
End Class
