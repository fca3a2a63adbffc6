' Builds the navigation panels of an MDI parent form from the records in menulist: favourite and
' recent file areas, related-link panels, per-group panels and a main menu of group panels. Each
' record's comma-separated fldValue and '#'-separated fldDescription decide which panel it lands
' in and whether it is shown. Every panel gets a header Button styled by setButtonStyle followed
' by item labels. The header's name is "btn" plus the panel name without its "pnl" prefix, and
' setButtonStyle turns that name back into the panel name. All labels share the cmMenuLink context
' menu and the menuItem_Click and menuItem_MouseDown handlers. Exceptions go to
' renriZaVariables.talderexErrorHandler instead of propagating, so a failure leaves a panel partly
' built.
Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

#Region "Declaration"

#End Region


#Region "Method"

    ''' <summary>
    ''' listName picks which panel is rebuilt: "Recent" rebuilds only pnlRecent, "Favourite" only
    ''' pnlFavourite, and any other value, including the default "", rebuilds both. Items come from
    ''' the talderexGroupMenu group, matched case-insensitively, ordered by fldDescription
    ''' descending.
    ''' </summary>
    Private Sub setFavouriteMenuPnl(Optional ByVal listName As String = "")
        Try
            'Sorts the menu items 
            Dim listMenu = (From menuD In menulist
                            Where menuD.fldGroup.ToLower = talderexGroupMenu.ToLower
                            Order By menuD.fldDescription Descending)

            'Sets the favourite menu
            Dim tnumCtr As Integer = 0
            Dim favColumn As Integer = 0
            Dim yOffset As Integer = 5

            'add favourite button
            Select Case listName
                Case "Recent"
                Case Else
                    ' Disposing a child removes it from the panel's Controls collection, which is
                    ' what lets the count fall to zero and ends this loop.
                    Do While pnlFavourite.Controls.Count > 0 : pnlFavourite.Controls(0).Dispose() : Loop
                    Dim favButton As New Button
                    With favButton
                        .Text = "Favourite Files"
                        ' Stripping the three-letter "pnl" prefix gives "btnFavourite", which
                        ' setButtonStyle recognises so that it skips the expand image.
                        .Name = "btn" & pnlFavourite.Name.Substring(3)
                    End With
                    setButtonStyle(favButton, False)
                    pnlFavourite.Controls.Add(favButton)
            End Select

            'Sets the recent menu
            Dim xnumCtr As Integer = 0
            Dim recentColumn As Integer = 0
            Dim xyOffset As Integer = 5

            'add recent button
            Select Case listName
                Case "Favourite"
                Case Else
                    Do While pnlRecent.Controls.Count > 0 : pnlRecent.Controls(0).Dispose() : Loop
                    Dim recentButton As New Button
                    With recentButton
                        .Text = "Recent Files"
                        .Name = "btn" & pnlRecent.Name.Substring(3)
                    End With
                    setButtonStyle(recentButton, False)
                    pnlRecent.Controls.Add(recentButton)
            End Select

            For Each menuItem As talderexRAFiles In listMenu
                'Checks and ensures that no recent item is included in the favourite panel
                Select Case listName
                    Case "Recent"
                    Case Else
                        ' An item counts as a favourite when the text before its first '#'
                        ' contains a ':'. For example, "a:b#x" gives "a:b", which splits into two
                        ' parts.
                        If menuItem.fldDescription.Split("#"c)(0).Split(":"c).Length > 1 Then
                            ' The cap of 28 fills four rows of seven. The height is reset for each
                            ' label to cover the current row: at yOffset 5 the labels sit at y 40
                            ' and the panel is 95 high, and after the first row yOffset is 65,
                            ' labels sit at y 100 and the height is 155.
                            If tnumCtr < 28 Then
                                pnlFavourite.Height = yOffset + 90
                                Dim favLabel As New Label
                                With favLabel
                                    .Text = menuItem.fldId
                                    .Name = "lbl" & menuItem.fldId
                                    .Tag = menuItem
                                    .AutoSize = False
                                    .TextAlign = ContentAlignment.MiddleCenter
                                    .BorderStyle = BorderStyle.FixedSingle
                                    .BackColor = Color.Transparent
                                    .Size = New Size(100, 50)
                                    .Location = New Point(favColumn * 110 + 10, yOffset + 35)
                                    .ContextMenuStrip = cmMenuLink
                                    AddHandler .Click, AddressOf menuItem_Click
                                    AddHandler .MouseDown, AddressOf menuItem_MouseDown
                                End With
                                pnlFavourite.Controls.Add(favLabel)

                                tnumCtr = tnumCtr + 1
                                favColumn = favColumn + 1
                                ' favColumn runs from 0 to 6, so each row holds seven 100-wide labels
                                ' spaced 110 apart; the seventh sits at x=670. Each new row moves
                                ' down 60.
                                If favColumn > 6 Then
                                    favColumn = 0
                                    yOffset = yOffset + 60
                                End If
                            End If
                        End If
                End Select
                'Checks and ensures that no favourite item is included in the Recent panel
                Select Case listName
                    Case "Favourite"
                    Case Else
                        ' An item goes to the recent list when the text before its first '#' is
                        ' longer than one character. A record can meet both this test and the
                        ' favourite test, and it is then shown in both panels.
                        If menuItem.fldDescription.Split("#"c)(0).Length > 1 Then
                            ' Up to 20 recent links are placed four per row, 210 apart, giving
                            ' five rows. With xyOffset 5 a link sits at y 35 with height 15, and
                            ' the panel height of 50 ends exactly at its bottom edge.
                            If xnumCtr < 20 Then
                                pnlRecent.Height = xyOffset + 45
                                Dim recentLabel As New Label
                                With recentLabel
                                    .Text = menuItem.fldId
                                    .Name = "lbl" & menuItem.fldId
                                    .Tag = menuItem
                                    .AutoSize = False
                                    .TextAlign = ContentAlignment.MiddleLeft
                                    .BorderStyle = BorderStyle.None
                                    .BackColor = Color.Transparent
                                    .ForeColor = Color.Blue
                                    .Size = New Size(200, 15)
                                    .Location = New Point(recentColumn * 210 + 10, xyOffset + 30)
                                    .ContextMenuStrip = cmMenuLink
                                    AddHandler .Click, AddressOf menuItem_Click
                                    AddHandler .MouseDown, AddressOf menuItem_MouseDown
                                End With
                                pnlRecent.Controls.Add(recentLabel)

                                xnumCtr = xnumCtr + 1
                                recentColumn = recentColumn + 1
                                If recentColumn > 3 Then
                                    recentColumn = 0
                                    xyOffset = xyOffset + 25
                                End If
                            End If
                        End If
                End Select
            Next

        Catch ex As Exception
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The second '#' segment of fldDescription lists link keys for pnlRL, and the third segment
    ''' lists keys for pnlMAR. A key matches any menulist item whose third comma field of fldValue
    ''' equals it. For example, "text#A,B#C" sends items keyed A or B to pnlRL and items keyed C to
    ''' pnlMAR. Nothing is done unless pnlRL is empty.
    ''' </summary>
    Public Sub setActiveMenuPnl(ByRef menuItem As talderexRAFiles, ByVal pnlRL As Panel, ByVal pnlMAR As Panel)
        Try
            If pnlRL.Controls.Count = 0 Then
                If menuItem.fldDescription.Split("#"c).Count > 1 Then
                    Dim newLinks As String() = menuItem.fldDescription.Split("#"c)(1).Split(","c)
                    If newLinks.Count > 0 Then
                        For Each item In menulist
                            ' Items with fewer than three fldValue fields have no key and are
                            ' skipped. A key listed twice adds the matching item twice.
                            If item.fldValue.Split(","c).Count > 2 Then
                                For Each link In newLinks
                                    If link = item.fldValue.Split(","c)(2) Then
                                        setRRMenuPnl(item, pnlRL)
                                    End If
                                Next link
                            End If
                        Next item
                    End If
                End If

                ' This check is nested inside the pnlRL check, so pnlMAR is filled only when pnlRL
                ' was empty on entry, and then only if pnlMAR is empty too.
                If pnlMAR.Controls.Count = 0 Then
                    If menuItem.fldDescription.Split("#"c).Length > 2 Then
                        Dim newLinks As String() = menuItem.fldDescription.Split("#"c)(2).Split(","c)
                        If newLinks.Count > 0 Then
                            For Each item In menulist
                                If item.fldValue.Split(","c).Count > 2 Then
                                    For Each link In newLinks
                                        If link = item.fldValue.Split(","c)(2) Then
                                            setRRMenuPnl(item, pnlMAR)
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Adds one link label to dispPanel when the item is visible. Items in the Support or Develop
    ''' group always show, and others show only when the second comma field of fldValue is "Enable",
    ''' compared case-insensitively. A fldValue with a single field raises an index error, which the
    ''' Catch block hands to the error handler.
    ''' </summary>
    Private Sub setRRMenuPnl(ByRef menuItem As talderexRAFiles, ByRef dispPanel As Panel)
        Try
            Dim condOK As Boolean = False

            Select Case menuItem.fldGroup.ToLower
                Case "Support".ToLower, "Develop".ToLower
                    condOK = True
                Case Else
                    If menuItem.fldValue.Split(","c)(1).ToLower = "Enable".ToLower Then
                        condOK = True
                    End If
            End Select

            If condOK = True Then
                ' A header is added only to an empty pnlSearch or pnlFavourite. Other panels, such
                ' as those filled from setActiveMenuPnl, get labels with no header.
                If dispPanel.Controls.Count = 0 Then
                    Select Case dispPanel.Name
                        Case "pnlSearch", "pnlFavourite"
                            Dim headButton As New Button
                            With headButton
                                Select Case dispPanel.Name
                                    Case "pnlSearch"
                                        .Text = "Matching '" & txtSearch.Text & "'"
                                    Case "pnlFavourite"
                                        .Text = "Favourite Files"
                                End Select
                                .Name = "btn" & dispPanel.Name.Substring(3)
                            End With
                            setButtonStyle(headButton, False)
                            dispPanel.Controls.Add(headButton)
                    End Select
                End If

                Dim menuLabel As New LinkLabel
                With menuLabel
                    .Text = menuItem.fldId
                    .Name = "lbl" & menuItem.fldId
                    .Tag = menuItem
                End With
                ' setLabelStyle reads the control count before this label is added, so each label
                ' sits just below the ones already in the panel.
                setLabelStyle(menuLabel, dispPanel)
                dispPanel.Controls.Add(menuLabel)
                ' For example, a header plus three labels makes four controls, giving a height of
                ' 100.
                dispPanel.Height = dispPanel.Controls.Count * 20 + 20
            End If

        Catch ex As Exception
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The fourth comma field of fldValue names the target panel as "pnl" plus that suffix. The
    ''' search runs through all nested controls, and the first match is used. Empty suffixes and
    ''' unknown panels add nothing. A match that is not a Panel fails the cast and goes to the error
    ''' handler.
    ''' </summary>
    Private Sub setGroupMenuPnl(ByRef menuItem As talderexRAFiles)
        Try
            'Sets the group menu
            If menuItem.fldValue.Split(","c).Count > 3 Then
                Dim pnlSuffix As String = menuItem.fldValue.Split(","c)(3)
                If pnlSuffix.Length > 0 Then
                    If Me.Controls.Find("pnl" & pnlSuffix, True).Count > 0 Then
                        Dim dispPanel As Panel = CType(Me.Controls.Find("pnl" & pnlSuffix, True)(0), Panel)

                        If dispPanel.Controls.Count = 0 Then
                            Dim groupButton As New Button
                            With groupButton
                                ' Underscores in the suffix become spaces in the header text, so
                                ' "Report_Tools" shows as "Report Tools".
                                .Text = pnlSuffix.Replace("_", " ")
                                .Name = "btn" & pnlSuffix
                            End With
                            setButtonStyle(groupButton, False)
                            dispPanel.Controls.Add(groupButton)
                        End If

                        Dim menuLabel As New LinkLabel
                        With menuLabel
                            .Text = menuItem.fldId
                            .Name = "lbl" & menuItem.fldId
                            .Tag = menuItem
                        End With
                        setLabelStyle(menuLabel, dispPanel)
                        dispPanel.Controls.Add(menuLabel)
                        ' Each call adds another label without checking for duplicates.
                        dispPanel.Height = dispPanel.Controls.Count * 20 + 25
                        ' This overwrites the height just computed, leaving only the 35-high
                        ' header visible; the labels lie below that edge.
                        dispPanel.Height = 35
                    End If
                End If
            End If

        Catch ex As Exception
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The panel name is rebuilt from the button name by replacing "btn" with "pnl". The favourite
    ''' and recent headers get no image, and every other header loads expand.gif from the folder
    ''' that talderexListObject returns. btnExpand chooses which click handler is attached.
    ''' </summary>
    Private Sub setButtonStyle(ByRef curButton As Button, ByVal btnExpand As Boolean)
        Try
            With curButton
                .Height = 35
                .FlatStyle = FlatStyle.Flat

                ' This assumes the button name has at least three characters, which holds for
                ' every name built in this class.
                Dim curPanel As String = "pnl" & curButton.Name.Substring(3)
                Select Case curPanel.ToLower
                    Case "pnlFavourite".ToLower, "pnlRecent".ToLower

                    Case Else
                        ' If the image file cannot be loaded, the exception skips the docking,
                        ' font, colour and handler steps below, so the button stays partly styled.
                        .Image = Image.FromFile(IO.Path.Combine(talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", ""), "expand.gif"))
                        .ImageAlign = ContentAlignment.MiddleLeft
                End Select

                .Dock = DockStyle.Top
                .Font = New Font("Segoe UI Semibold", 10, FontStyle.Regular)
                .ForeColor = Color.White
                .BackColor = Color.SteelBlue

                ' Each call adds one more handler, so styling the same button twice makes one
                ' click run its handler twice.
                If btnExpand Then AddHandler .Click, AddressOf expandButtonClick_Click Else AddHandler .Click, AddressOf menuHeadClick_Click

            End With

        Catch ex As Exception
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Places the label at y = control count × 20 + 25 before it is added. An empty panel puts it
    ''' at 25, and a panel holding only its 35-high header puts it at 45. The label gets the three
    ''' shared mouse handlers plus menuItem_Clicked for LinkClicked.
    ''' </summary>
    Public Sub setLabelStyle(ByRef curlabel As LinkLabel, ByRef curPanel As Panel)
        Try
            With curlabel
                .AutoSize = True
                .LinkBehavior = LinkBehavior.NeverUnderline
                .Location = New Point(0, curPanel.Controls.Count * 20 + 25)
                .BackColor = Color.Transparent
                .LinkColor = Color.Black
                .ActiveLinkColor = Color.Red
                .VisitedLinkColor = Color.Purple
                .ContextMenuStrip = cmMenuLink

                AddHandler .Click, AddressOf menuItem_Click
                AddHandler .LinkClicked, AddressOf menuItem_Clicked
                AddHandler .MouseDown, AddressOf menuItem_MouseDown

            End With

        Catch ex As Exception
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds pnlExpandMainMenu from scratch. One docked panel is created per visible main-menu
    ''' item, holding a header button and a link label for each visible child. All panels share a
    ''' single style object as their paint handler, with a white-to-azure gradient.
    ''' </summary>
    Private Sub setMainMenuPnl()
        Try
            Dim styleObj As New galreniaInterfaceStyle
            With styleObj
                .gradientColor1 = Color.White
                .gradientColor2 = Color.Azure
            End With

            'Set Defaults for the Button
            setButtonStyle(btnExpandGroupMenu, True)
            setButtonStyle(btnExpandMainMenu, True)
            setButtonStyle(btnExpandMenuSide, True)

            Do While pnlExpandMainMenu.Controls.Count > 0 : pnlExpandMainMenu.Controls(0).Dispose() : Loop

            'Sorts the menu items 
            Dim listMenu = (From menuD In menulist
                            Where menuD.fldGroup = talderexMainMenu
                            Order By menuD.fldDescription Descending)

            'Sets the maim menu Option
            For Each menuItem As talderexRAFiles In listMenu
                ' Same visibility rule as setRRMenuPnl: the Support and Develop groups always
                ' show, and others show only when the second fldValue field is "Enable".
                Dim condOK As Boolean = False
                Select Case menuItem.fldGroup.ToLower
                    Case "Support".ToLower, "Develop".ToLower
                        condOK = True
                    Case Else
                        If menuItem.fldValue.Split(","c)(1).ToLower = "Enable".ToLower Then
                            condOK = True
                        End If
                End Select

                If condOK = True Then
                    Dim menuHead As New Panel
                    With menuHead
                        'add options to the group
                        .BorderStyle = BorderStyle.None
                        ' Naming the panel "pnl" plus fldId and its header "btn" plus fldId keeps
                        ' the pair mappable through setButtonStyle's prefix swap.
                        .Name = "pnl" & menuItem.fldId
                        .Dock = DockStyle.Top
                        AddHandler .Paint, AddressOf styleObj.control_paint
                    End With
                    pnlExpandMainMenu.Controls.Add(menuHead)

                    'add menu option title
                    Dim menuBtn As Button = New Button
                    With menuBtn
                        .Text = menuItem.fldId
                        .Name = "btn" & menuItem.fldId
                    End With
                    setButtonStyle(menuBtn, False)
                    menuHead.Controls.Add(menuBtn)

                    'add options to the menu head       
                    Dim groupMenu As List(Of talderexRAFiles) = CType(talderexGV.talderexListObject(menulist, "=", "List", "", "", "", "", menuItem.fldId), List(Of talderexRAFiles))
                    For Each menuRA As talderexRAFiles In groupMenu
                        Dim condOK2 As Boolean = False
                        Select Case menuRA.fldGroup.ToLower
                            Case "Support".ToLower, "Develop".ToLower
                                condOK2 = True
                            Case Else
                                If menuRA.fldValue.Split(","c)(1).ToLower = "Enable".ToLower Then
                                    condOK2 = True
                                End If
                        End Select

                        If condOK2 = True Then
                            Dim menuLabel As New LinkLabel
                            With menuLabel
                                .Text = menuRA.fldId
                                ' These labels are named from fldValue, while labels built
                                ' elsewhere in this class are named from fldId.
                                .Name = "lbl" & menuRA.fldValue
                                .Tag = menuRA
                            End With
                            setLabelStyle(menuLabel, menuHead)
                            menuHead.Controls.Add(menuLabel)
                        End If
                    Next

                    menuHead.Dock = DockStyle.Top
                    menuHead.Height = menuHead.Controls.Count * 20 + 25
                    ' As in setGroupMenuPnl, the computed height is replaced by 35, so each group
                    ' starts showing only its header button.
                    menuHead.Height = 35

                End If
            Next

        Catch ex As Exception
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

#End Region

End Class
