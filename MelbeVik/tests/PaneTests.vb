''' <summary>
''' The task pane's command bar, Welcome and its databases, Close, Help, and the
''' pane following the host's documents, through the pane as SWIntegration builds it.
''' </summary>
Public Class PaneTests

    ''' <summary>Welcome, Projects, Capture, Form, Rules, Run, Close and, from its own bar, Help.</summary>
    Private Shared Function Bar(f As PaneFixture) As ButtonElement()
        ' Each placeholder's first control is cast to CommandBar, and the main bar's buttons come
        ' before the Help bar's, so indexes 0 to 6 are the main bar and index 7 is Help, as the
        ' tests below use them.
        Return {f.Pane.CommandBarPlaceHolder, f.Pane.HelpCommandBarPlaceHolder}.SelectMany(
            Function(holder) DirectCast(holder.Controls(0), CommandBar).Elements.OfType(Of ButtonElement)()).ToArray()
    End Function

    Private Shared Function Enabled(f As PaneFixture) As Boolean()
        ' Take(6) leaves out Close and Help, so each array reads Welcome through Run; for example
        ' {True, False, False, False, False, False} means only Welcome can be clicked.
        Return Bar(f).Take(6).Select(Function(b) b.IsEnabled).ToArray()
    End Function

    Private Shared Sub Click(button As ButtonElement)
        ' Raises the button's click as a single left mouse click at 0,0 would, since these command
        ' bar elements are clicked through their mouse notification here.
        button.NotifyClick(New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    ''' <summary>
    ''' Welcome's create/open button, with the file typed into its dialog. The dialog starts in the
    ''' file's folder: Mono's would start in the last one used, maybe a deleted test folder, and
    ''' stop on a message saying so.
    ''' </summary>
    Private Shared Sub ChooseDatabase(f As PaneFixture, file As String)
        ' Clicking Welcome first makes the Welcome page current whatever step the pane was on, so
        ' Current(Of WelcomePage) finds it.
        Click(Bar(f)(0))
        Dim page = f.Current(Of WelcomePage)()
        page.ofdOpendatabase.InitialDirectory = f.Folder
        page.ofdOpendatabase.FileName = file
        ' The answer is registered before the click, because the dialog is shown during
        ' PerformClick and has to find its answer ready.
        PaneFixture.Answer("Open")
        page.btnCreateModify.PerformClick()
    End Sub

    Private Shared Sub UseActiveModel(f As PaneFixture)
        ' Makes the host's active model the pane's project; the tests call this only after a
        ' database is open.
        f.Current(Of CaptureSelectProjectPage)().btnCurrentOpenModel.PerformClick()
    End Sub

    <Fact>
    Public Sub CommandBarSwitchesGroupsOnceThereIsADatabaseAndAProject()
        Using f As New PaneFixture("Frame.sldasm")
            ' With no database yet, only Welcome is enabled.
            Assert.Equal({True, False, False, False, False, False}, Enabled(f))
            ' Capture is still disabled here, so clicking it leaves the Welcome page current.
            Click(Bar(f)(2))
            f.Current(Of WelcomePage)()
            ChooseDatabase(f, Path.Combine(f.Folder, "Projects.mdb"))
            ' With a database but no project, Projects opens up and is the checked step, the page
            ' the pane moved to.
            Assert.Equal({True, True, False, False, False, False}, Enabled(f))
            Assert.True(Bar(f)(1).IsChecked)
            UseActiveModel(f)
            ' With a project, Capture, Form and Rules open up too; Run stays off until the project
            ' has rules ready, which WelcomeCountsProjectsAndReadyModels sets up.
            Assert.Equal({True, True, True, True, True, False}, Enabled(f))
            Click(Bar(f)(3))
            f.Current(Of FormPage)()
            ' Only the current step is checked: after Form is clicked, index 3 alone is True.
            Assert.Equal({False, False, False, True, False, False}, Bar(f).Take(6).Select(Function(b) b.IsChecked))
            Click(Bar(f)(4))
            f.Current(Of RuleSummaryPage)()
            ' Clicking back through Capture, Projects and Welcome shows that each enabled step can
            ' be reached again in any order.
            Click(Bar(f)(2))
            f.Current(Of CapturePage)()
            Click(Bar(f)(1))
            f.Current(Of CaptureSelectProjectPage)()
            Click(Bar(f)(0))
            f.Current(Of WelcomePage)()
            Assert.True(Bar(f)(0).IsChecked)
        End Using
    End Sub

    <Fact>
    Public Sub WelcomeCountsProjectsAndReadyModels()
        Using f As New PaneFixture("Frame.sldasm")
            ChooseDatabase(f, Path.Combine(f.Folder, "Projects.mdb"))
            UseActiveModel(f)
            Click(Bar(f)(0))
            Dim page = f.Current(Of WelcomePage)()
            ' One project gives the singular text, not the formatted count.
            Assert.Equal(Strings.ctlWelcome_lblNumberOfProjects_Text_1_Ready, page.lblNumberOfProjects.Text)
            ' No rules are stored yet, so the ready count formats as 0.
            Assert.Equal(String.Format(Strings.ctlWelcome_lblNumberOfReadyModels_Text, 0), page.lblNumberOfReadyModels.Text)
            ' An input and a rule for each of the project's rule rows make it ready to run.
            Dim inputs = f.Pane.Engine.Group("Frame")
            inputs.Save(inputs.CreateInput("Code", 1), "Code", "")
            ' The rules tree is filled for Frame before the formula is stored against the Frame
            ' rule row, in the same order the rules page uses.
            f.Pane.mRulesListStep.GetStep(True).PopulateTree(f.Pane.Engine, "Frame", OutputRuleType.RuleType.All)
            f.Pane.Engine.Group.StoreFormula("Frame", "Frame", "=Code", "")
            ' Readiness is recounted only here, and Welcome's labels show the new count only after
            ' Welcome is clicked again.
            f.Pane.UpdateRuleState()
            Click(Bar(f)(0))
            ' With one ready model, Welcome's run button and the Run step both open up.
            Assert.Equal(Strings.ctlWelcome_lblNumberOfReadyModels_Text_1_Ready, page.lblNumberOfReadyModels.Text)
            Assert.True(page.btnRunModels.Enabled)
            Assert.True(Bar(f)(5).IsEnabled)
        End Using
    End Sub

    <Fact>
    Public Sub WelcomeCreatesAndOpensDatabasesAndTheNextStartOpensTheLast()
        Using f As New PaneFixture("Frame.sldasm")
            Dim first = Path.Combine(f.Folder, "First.mdb")
            ChooseDatabase(f, first)
            UseActiveModel(f)
            ' A new, second database takes the first one's place; it holds no project, so the
            ' count is formatted with 0.
            ChooseDatabase(f, Path.Combine(f.Folder, "Second.mdb"))
            Click(Bar(f)(0))
            Assert.Equal(String.Format(Strings.ctlWelcome_lblNumberOfProjects_Text, 0), f.Current(Of WelcomePage)().lblNumberOfProjects.Text)
            ChooseDatabase(f, first)
            ' The active database label shows the file name without its folder or extension:
            ' First.
            Assert.Equal(String.Format(Strings.SWTaskPane_lblActiveDatabase, "First"), f.Pane.lblActiveDabase.Text)
            ' The last database's full path is kept in a settings file under LocalApplicationData,
            ' and the next start reads it from there.
            Assert.Contains(first, File.ReadAllText(Path.Combine(Environment.GetFolderPath(
                Environment.SpecialFolder.LocalApplicationData), "QuadeFen Ltd", "QuadeFenXpress2008", "Settings.xml")))
            ' A fixture with no model stands for the add-in's next start: it reopens the last
            ' database by itself, so Projects is enabled and the one project is counted.
            Using nextStart As New PaneFixture()
                Dim page = nextStart.Current(Of WelcomePage)()
                Assert.Equal(first, page.DatabasePath)
                Assert.Equal({True, True, False, False, False, False}, Enabled(nextStart))
                Assert.Equal(Strings.ctlWelcome_lblNumberOfProjects_Text_1_Ready, page.lblNumberOfProjects.Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AFileThatIsNotADatabaseGivesTheMessageAndThePaneGoesOn()
        Using f As New PaneFixture("Frame.sldasm")
            Dim projects = Path.Combine(f.Folder, "Projects.mdb"), notes = Path.Combine(f.Folder, "Notes.mdb")
            ChooseDatabase(f, projects)
            UseActiveModel(f)
            ' A file with the .mdb name but text inside, so opening it fails.
            File.WriteAllText(notes, "not a database")
            ' Answer returns the messages shown, each closed with OK.
            Dim said = PaneFixture.Answer("OK")
            ChooseDatabase(f, notes)
            ' There is exactly one message: the database error text followed by the exception
            ' detail in parentheses.
            Assert.StartsWith(Strings.XpressEngine_DatabaseException & " (", Assert.Single(said))
            ' The failed open leaves no database and no project, and the bar goes back to Welcome
            ' only.
            Assert.Equal(Strings.SWTaskPane_lblActiveDatabase_NoDatabase, f.Pane.lblActiveDabase.Text)
            Assert.Equal(Strings.SWTaskPane_lblActiveProject_NoProject, f.Pane.lblActiveProject.Text)
            Assert.Equal({True, False, False, False, False, False}, Enabled(f))
            ' Choosing the good database again shows that the pane still works after the failure.
            ChooseDatabase(f, projects)
            UseActiveModel(f)
            Assert.Equal("Frame", f.Pane.ProjectModel)
        End Using
    End Sub

    <Fact>
    Public Sub CloseClosesProjectAndPaneAndTheMenuEntryOpensItAgain()
        Using f As New PaneFixture("Frame.sldasm")
            Dim projects = Path.Combine(f.Folder, "Projects.mdb")
            ChooseDatabase(f, projects)
            UseActiveModel(f)
            Dim pane = f.Pane
            ' Index 6 is Close.
            Click(Bar(f)(6))
            ' Close disposes the pane, the add-in drops its pane, and the engine's Group is
            ' cleared.
            Assert.True(pane.IsDisposed)
            Assert.Null(f.Addin.TaskPane)
            Assert.Null(f.Addin.Engine.Group)
            ' The add-in's single menu entry builds a fresh pane, which reopens the same database
            ' but not the project.
            Assert.True(f.App.ClickMenuItem(Assert.Single(f.App.GetMenuItems())))
            Assert.Equal(projects, f.Current(Of WelcomePage)().DatabasePath)
            Assert.Equal(Strings.SWTaskPane_lblActiveProject_NoProject, f.Pane.lblActiveProject.Text)
        End Using
    End Sub

    ''' <summary>What the host stand-in prints while action runs: it prints its help calls.</summary>
    Private Shared Function HostOutput(action As Action) As String
        ' Console.Out is restored in Finally, so an exception inside action still leaves the
        ' console as it was for the tests that run after this one.
        Dim console As TextWriter = System.Console.Out
        Dim writer As New StringWriter
        System.Console.SetOut(writer)
        Try
            action()
        Finally
            System.Console.SetOut(console)
        End Try
        Return writer.ToString()
    End Function

    <Fact>
    Public Sub HelpAsksTheHostForTheCurrentStepsTopic()
        Using f As New PaneFixture("Frame.sldasm")
            ' Each Help click is captured on its own: the first is checked for the host command,
            ' the second for the help file and topic.
            Assert.Contains("Command 7001: ", HostOutput(Sub() Click(Bar(f)(7))))
            ' Before any database, Welcome's overview topic is asked for.
            Assert.Contains("quadefenxpress.chm " & CInt(HelpTopicId.IDD_QUADEFEN_OVERVIEW), HostOutput(Sub() Click(Bar(f)(7))))
            ChooseDatabase(f, Path.Combine(f.Folder, "Projects.mdb"))
            UseActiveModel(f)
            Click(Bar(f)(3))
            ' On the Form step the topic changes to the form's, so help follows the current step.
            Assert.Contains("quadefenxpress.chm " & CInt(HelpTopicId.IDD_QUADEFEN_CREATE_FORM), HostOutput(Sub() Click(Bar(f)(7))))
            ' The rules dialog has its own help button, which asks for the rule builder topic.
            Using dialog As New RulesDialog(f.Pane)
                Assert.Contains("quadefenxpress.chm " & CInt(HelpTopicId.IDD_QUADEFEN_RULE_BUILDER), HostOutput(Sub() dialog.tsHelp.PerformClick()))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ThePaneFollowsTheHostsDocuments()
        Using f As New PaneFixture("Frame.sldasm")
            ChooseDatabase(f, Path.Combine(f.Folder, "Projects.mdb"))
            ' Opening a part makes it active, and the pane records its full path.
            Dim plate = f.Open("Plate.sldprt")
            Assert.Equal(plate.GetPathName(), f.Pane.mModelOpenFileName)
            Dim errors As Integer
            f.App.ActivateDoc2("Frame.sldasm", True, errors)
            Assert.Equal(Path.Combine(f.Folder, "Frame.sldasm"), f.Pane.mModelOpenFileName)
            ' A new, unsaved document has no path yet, so the pane holds an empty string.
            Dim bracket = f.App.NewDocument(swDocumentTypes_e.swDocPART)
            Assert.Equal("", f.Pane.mModelOpenFileName)
            Dim warnings As Integer
            ' Saving the document gives it a path, and the pane picks that path up.
            bracket.SaveAs4(Path.Combine(f.Folder, "Bracket.sldprt"), 0, 0, errors, warnings)
            Assert.Equal(Path.Combine(f.Folder, "Bracket.sldprt"), f.Pane.mModelOpenFileName)
            f.App.ActivateDoc2("Plate.sldprt", True, errors)
            UseActiveModel(f)
            Assert.Equal("Plate", f.Pane.ProjectModel)
            ' Closing the project's document clears the project, and the pane moves to the
            ' document left active, Bracket.
            f.App.CloseDoc(plate.GetPathName())
            Assert.Null(f.Pane.ProjectModel)
            Assert.Equal(Strings.SWTaskPane_lblActiveProject_NoProject, f.Pane.lblActiveProject.Text)
            Assert.Equal(Path.Combine(f.Folder, "Bracket.sldprt"), f.Pane.mModelOpenFileName)
        End Using
    End Sub

End Class
