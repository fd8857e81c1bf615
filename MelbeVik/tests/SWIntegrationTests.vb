''' <summary>
''' The add-in loaded into the host stand-in as the host program loads it.
''' </summary>
Public Class SWIntegrationTests

    <Fact>
    Public Sub MenuEntryBuildsThePaneAndDisconnectRemovesBoth()
        Dim app As New SldWorksClass
        Dim addin As New SWIntegration
        Assert.True(addin.ConnectToSW(app, 1))
        ' The entry is there with no document, then for a part, an assembly and a drawing.
        Dim entry As String = Assert.Single(app.GetMenuItems())
        For Each docType In {swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocDRAWING}
            app.NewDocument(docType)
            Assert.Equal(entry, Assert.Single(app.GetMenuItems()))
        Next

        Assert.True(app.ClickMenuItem(entry))
        Dim pane As SWTaskPane = addin.TaskPane
        Assert.Same(pane, Assert.Single(app.TaskpaneViews).Control)
        ' Welcome, Projects, Capture, Form, Rules, Run and Close.
        Dim bar = DirectCast(pane.CommandBarPlaceHolder.Controls(0), CommandBar)
        Assert.Equal(7, bar.Elements.OfType(Of ButtonElement)().Count())

        Assert.True(addin.DisconnectFromSW())
        Assert.Empty(app.GetMenuItems())
        Assert.Null(addin.TaskPane)
        Assert.True(pane.IsDisposed)
    End Sub

End Class
