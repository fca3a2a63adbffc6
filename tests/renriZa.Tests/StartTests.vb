''' <summary>
''' With only freshly copied shipped settings, the started window must not report ServerOk, must
''' open just the galreniaActivate form in a second tab, and must build no menus or menu list.
''' </summary>
<Collection("window")>
Public Class StartTests
    <Fact>
    Public Sub withoutActivationFilesOnlyTheActivationPanelOpens()
        freshSettings()
        Dim window = startMainWindow()
        Try
            Assert.NotEqual("ServerOk", renriZaVariables.galreniaDictionary("startupString"))
            Assert.Equal(2, window.TabForms.TabPages.Count)
            Assert.Equal("galreniaActivate", window.TabForms.TabPages(1).Tag.GetType.Name)
            Assert.Empty(window.MenuStrip1.Items)
            Assert.Empty(CType(field(window, "menulist"), List(Of talderexRAFiles)))
        Finally
            window.Close()
        End Try
    End Sub
End Class
