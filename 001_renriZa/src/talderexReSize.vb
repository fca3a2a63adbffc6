Public Class talderexReSize
    Private CtlArray As New ArrayList 'declare an arraylist variable to hold controls that are to be resized
    Dim intX As Integer 'hold screen width
    Dim intY As Integer 'hold screen height
    Dim Xratio As Single 'hold width multiplier
    Dim Yratio As Single 'hold height multiplier
    Dim WForm As Form 'hold the calling form object

    Sub resize_Form(ByVal callingform As Form)
        Try
            WForm = callingform
            intX = Screen.PrimaryScreen.Bounds.Width 'get screen width
            intY = Screen.PrimaryScreen.Bounds.Height 'get screen height
            Xratio = intX / callingform.Width 'get width ratio
            Yratio = intY / callingform.Height 'get height ratio

            For Each ctl As Control In WForm.Controls 'iterate thru Form controls
                CtlArray.Add(ctl) 'add ctls on the Form to CtlArray
            Next

            GetTheChildren() ' look for controls with children
            MsgBox("Resize")
            ResizeThem() 'call the sub
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub


    Public Function GetAllControls(ByVal container As Control) As Control()
        Try
            Dim al As New ArrayList

            For Each subcont As Control In container.Controls
                Me.GetControlsWithChildren(subcont, al)
            Next

            Return DirectCast(al.ToArray(GetType(Control)), Control())
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        End Try
    End Function

    Public Sub GetControlsWithChildren(ByVal container As Control, ByVal al As ArrayList)
        Try
            al.Add(container) 'add the control itself to the arraylist
            ' add its children...this is recursive
            For Each subcont As Control In container.Controls
                Me.GetControlsWithChildren(subcont, al)
            Next
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub GetTheChildren()
        'This will loop thru all the descendents of the form, adding them 
        'to the ctlArray.  This is the funtion that actually does the addng
        'of the Children to the arraylist. The other just helps in recursion.
     Try
      Dim cntrls() As Control = GetAllControls(WForm)
      For c As Integer = 0 To cntrls.Length - 1
       With cntrls(c)
        If Not .Parent Is WForm Then
         If TypeOf .Parent Is TabPage Then 'special case, parent is tabpage
          If .Name = "" Then 'control has no name
           CtlArray.Add(cntrls(c))
          Else
           CtlArray.Add(cntrls(c)) 'control has a name
          End If
         ElseIf Not TypeOf cntrls(c) Is TabPage Then
          If .Name = "" Then 'contro has no name
           CtlArray.Add(cntrls(c))
          Else
           CtlArray.Add(cntrls(c)) 'control has a name
          End If
         End If
        End If
       End With
      Next

     Catch ex As Exception
      renriZa.renriZaVariables.talderexErrorHandler(ex)
     Finally
     End Try
    End Sub

    Private Sub ResizeThem()
        'this is where the work is done
        Try

            For i As Integer = 0 To CtlArray.Count - 1 'iterate thru all the controls


                If TypeOf (CtlArray.Item(i)) Is MenuStrip Then
                ElseIf TypeOf (CtlArray.Item(i)) Is Panel And CtlArray.Item(i).parent IsNot WForm And CtlArray.Item(i) IsNot WForm Then
                Else

                    With CtlArray.Item(i)
                        .autosize = False
                        .dock = DockStyle.None  'set dock to none to facilitate size change
                        .width *= Xratio
                        .left *= Xratio
                        .height *= Yratio
                        .top *= Yratio

                    End With
                End If

            Next
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

End Class
