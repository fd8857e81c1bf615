''' <summary>
''' A project captured from the sample assembly is run from the run pages, its models are
''' generated on the host stand-in, and the report is shown.
''' </summary>
Public Class RunTests

    ' Frame with Plate and Pin, captured through Group as the capture page calls it; two inputs
    ' and the rules the rules tree asks for, stored as the rules page stores them.
    Private Shared Sub CaptureFrame(f As PaneFixture)
        ' The fixture gets a fresh database before Group is read from the engine.
        f.CreateDatabase()
        Dim g As Group = f.Pane.Engine.Group
        f.Pane.OpenModelInSolidWorks(Path.Combine(f.Folder, "Frame.sldasm"))
        ' ProjectModel is set directly instead of through the capture page's button.
        f.Pane.ProjectModel = "Frame"
        For Each child In {"Plate", "Pin"}
            g.AddDrivePart(Path.Combine(f.Folder, child & ".sldprt"), child)
            ' Each child is linked under Frame's drive part, which is fetched again on every pass.
            g.AddParentChildRelationShip(g.GetDrivePart("Frame", DrivePart.OpenStyle.All), "Frame", child)
        Next
        Dim frame As DrivePart = g.GetDrivePart("Frame", DrivePart.OpenStyle.All)
        g.AddDimension(frame, "Gap", "D1@Distance1")
        g.AddCustomProperty(frame, "Description", "Frame")
        g.AddDrawing(frame, Path.Combine(f.Folder, "Frame.slddrw"))
        ' The drawing is added and then saved, so a Frame drawing is generated with the assembly.
        g.SaveDrawing(frame)
        Dim plate As DrivePart = g.GetDrivePart("Plate", DrivePart.OpenStyle.All)
        g.AddDimension(plate, "Width", "D1@Sketch1")
        g.AddFeature(plate, "Round", "Fillet1")
        g.AddFeature(plate, "Body", "Boss-Extrude1")
        g.AddCustomProperty(plate, "Material", "Plate")
        ' Marks Plate as configuration driven, which the Frame.Plate.Configuration rule relies on
        ' when it picks Long or Default.
        g.UpdateConfigDriven(plate, True)
        g.AddFeature(g.GetDrivePart("Pin", DrivePart.OpenStyle.All), "Boss", "Boss-Extrude1")
        ' Order 1 and 2 put Length before Code on the run form.
        AddInput(g, "Frame", "Length", 1, "80", XpressInputTypes.Numeric_Text_Box)
        AddInput(g, "Frame", "Code", 2, "A1", XpressInputTypes.Text_Box)
        ' After the project name, the arguments alternate between rule path and formula. With
        ' Length 150, Gap is 150/10 = 15, and Plate's configuration is Long because 150 > 100.
        StoreRules(f, "Frame",
            "Frame", "=Code", "Frame.Gap", "=Length/10", "Frame.Description", "=""Frame ""&Code",
            "Frame.Plate", "=Code", "Frame.Plate.Configuration", "=IF(Length>100,""Long"",""Default"")",
            "Frame.Plate.Width", "=Length", "Frame.Plate.Round", "=IF(Length>100,""s"",""u"")",
            "Frame.Plate.Body", "=""u""", "Frame.Plate.Material", "=""Brass""",
            "Frame.Pin", "=Code", "Frame.Pin.Boss", "=""delete""")
    End Sub

    ' Pin captured as a second project of its own, with one input.
    Private Shared Sub CapturePin(f As PaneFixture)
        AddInput(f.Pane.Engine.Group, "Pin", "Size", 1, "S", XpressInputTypes.Text_Box)
        ' Pin's rules are stored while Pin is the project, and then Frame is made the project
        ' again, so the tests start on Frame.
        f.Pane.ProjectModel = "Pin"
        StoreRules(f, "Pin", "Pin", "=Size", "Pin.Boss", "=""u""")
        f.Pane.ProjectModel = "Frame"
    End Sub

    Private Shared Sub AddInput(g As Group, project As String, name As String, order As Integer, value As String, type As XpressInputTypes)
        Dim input As XpressInput = g(project).CreateInput(name, order)
        input.InputType = type
        ' Required is set as the string True; DefaultValue is what the run form first shows, as
        ' the Pin test's S shows.
        input.Required = "True"
        input.DefaultValue = value
        g(project).Save(input, name)
    End Sub

    Private Shared Sub StoreRules(f As PaneFixture, project As String, ParamArray pathsAndFormulas As String())
        f.Pane.mRulesListStep.GetStep(True).PopulateTree(f.Pane.Engine, project, OutputRuleType.RuleType.All)
        ' Reads the arguments in pairs; an odd count makes pathsAndFormulas(i + 1) run past the
        ' end and throw IndexOutOfRangeException.
        For i = 0 To pathsAndFormulas.Length - 1 Step 2
            f.Pane.Engine.Group.StoreFormula(project, pathsAndFormulas(i), pathsAndFormulas(i + 1), "")
        Next
        ' Readiness is recounted after storing, so the project shows as ready to run.
        f.Pane.UpdateRuleState()
    End Sub

    Private Shared Function Inputs(f As PaneFixture) As Dictionary(Of String, InputControl)
        ' Keyed by InputName, so ToDictionary throws if two input controls share a name.
        Return f.Current(Of RunPage)().FormRunnerRunning.pnlInputContainer.Controls.OfType(Of InputControl)().ToDictionary(Function(c) c.InputName)
    End Function

    ' Fills the run form as the user types and presses Create; the report page comes up.
    Private Shared Function Create(f As PaneFixture, length As String, code As String) As ReportPage
        ' Inputs is read again for each field from the current run page.
        Inputs(f)("Length").CurrentValue = length
        Inputs(f)("Code").CurrentValue = code
        f.Current(Of RunPage)().FormRunnerRunning.btnRun.PerformClick()
        Return f.Current(Of ReportPage)()
    End Function

    Private Shared Function Lines(node As TreeNode) As IEnumerable(Of TreeNode)
        ' Flattens the report tree depth first: the node itself, then each child's subtree in
        ' order.
        Return {node}.Concat(node.Nodes.Cast(Of TreeNode)().SelectMany(AddressOf Lines))
    End Function

    <Fact>
    Public Sub RunListShowsTheRunnableProjectsAndOpensTheChosenForm()
        Using f As New PaneFixture("Frame.sldasm")
            CaptureFrame(f)
            CapturePin(f)

            ' With two runnable projects, Welcome's run link shows a list instead of opening a
            ' form.
            f.Current(Of WelcomePage)().btnRunModels.PerformClick()
            Dim list As RunSelectProjectPage = f.Current(Of RunSelectProjectPage)()
            Assert.Equal({"Frame", "Pin"}, list.lsvModelList.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
            ' The items come in the order Frame, Pin, so selecting index 1 runs Pin.
            list.lsvModelList.Items(1).Selected = True
            list.btnRun.PerformClick()

            Assert.Equal("Pin", f.Current(Of RunPage)().FormRunnerRunning.ProjectName)
            ' Pin's single input shows its default value, S.
            Assert.Equal("S", Assert.Single(Inputs(f)).Value.CurrentValue)
        End Using
    End Sub

    <Fact>
    Public Sub CreateGeneratesTheModelsTheRulesComputeFromTheInputs()
        Using f As New PaneFixture("Frame.sldasm")
            CaptureFrame(f)
            ' One runnable project: Welcome's run link opens its form at once.
            f.Current(Of WelcomePage)().btnRunModels.PerformClick()

            ' With Length 150 and Code B2, file names gain " B2", Gap is 15, Width is 150, Plate's
            ' configuration is Long, and Fillet1 is suppressed because the Round rule gives s.
            Create(f, "150", "B2")

            Dim read = Function(name As String) File.ReadAllLines(Path.Combine(f.Folder, name))
            Assert.Subset(read("Frame B2.sldasm").ToHashSet(), {"property: Description | Frame B2", "dimension: D1@Distance1 | 15",
                "component: Plate B2.sldprt | Long", "component: Pin B2.sldprt | Default"}.ToHashSet())
            Assert.Subset(read("Plate B2.sldprt").ToHashSet(), {"configuration: Long | active", "property: Material | Brass",
                "dimension: D1@Sketch1 | 150 | tolerance 2 -0.1 0.2", "feature: Fillet1 | Fillet | suppressed", "feature: Boss-Extrude1 | Extrusion"}.ToHashSet())
            ' The deleted feature goes with its sketch.
            Assert.DoesNotContain(read("Pin B2.sldprt"), Function(l) l.Contains("Boss-Extrude1") OrElse l.Contains("Sketch1"))
            Assert.Contains("reference: Frame B2.sldasm", read("Frame B2.slddrw"))
            ' The generated assembly is left as the host's active document.
            Assert.Equal(Path.Combine(f.Folder, "Frame B2.sldasm"), f.App.IActiveDoc2.GetPathName())
            ' The run stores the entered Code back as the input's CurrentValue.
            Assert.Equal("B2", f.Pane.Engine.Group("Frame").GetInput("Code").CurrentValue)

            ' The same values again open the existing assembly.
            f.Current(Of ReportPage)().btnEdit.PerformClick()
            ' Running with the same inputs again reports the existing assembly's path in the top
            ' node, with a single child.
            Dim again As TreeNode = Create(f, "150", "B2").tvwReporting.Nodes(0)
            Assert.StartsWith(Path.Combine(f.Folder, "Frame B2.sldasm"), again.Text)
            Assert.Equal(1, again.Nodes.Count)

            ' A part whose file is already there is not made again, and its step ends there.
            File.Copy(Path.Combine(f.Folder, "Pin.sldprt"), Path.Combine(f.Folder, "Pin B3.sldprt"))
            f.Current(Of ReportPage)().btnEdit.PerformClick()
            Dim frame As TreeNode = Create(f, "150", "B3").tvwReporting.Nodes(0)
            ' Frame's own steps still run, so Gap is still set to 15.
            Assert.Contains(frame.Nodes.Cast(Of TreeNode)(), Function(n) n.Text = "Dimension Gap (D1@Distance1) set to 15")
        End Using
    End Sub

    <Fact>
    Public Sub ReportShowsEachStepAndEditAndFinishLeadBack()
        Using f As New PaneFixture("Frame.sldasm")
            CaptureFrame(f)
            CapturePin(f)
            f.Current(Of WelcomePage)().btnRunModels.PerformClick()
            ' The open model's project is the one chosen.
            f.Current(Of RunSelectProjectPage)().btnRun.PerformClick()

            Dim report As ReportPage = Create(f, "150", "B2")
            Dim steps = Lines(report.tvwReporting.Nodes(0)).ToList()
            ' ImageIndex 0 marks a step that went through; the Body rule gives u, and a feature
            ' that is already unsuppressed is reported as such.
            Assert.Contains(steps, Function(n) n.Text = "Dimension Width (D1@Sketch1) set to 150" AndAlso n.ImageIndex = 0)
            Assert.Contains(steps, Function(n) n.Text = "Feature Boss-Extrude1 already unsuppressed")
            Assert.True(report.btnEdit.Enabled AndAlso report.btnFinish.Enabled)

            report.btnEdit.PerformClick()
            ' Edit goes back to the form with the last values kept.
            Assert.Equal("150", Inputs(f)("Length").CurrentValue)
            ' A file name the host refuses stops the run before anything is generated.
            report = Create(f, "150", "C/3")
            ' All four report lines carry ImageIndex 1, unlike the 0 of a step that went through.
            Assert.Equal({1, 1, 1, 1}, Lines(report.tvwReporting.Nodes(0)).Select(Function(n) n.ImageIndex))
            ' No file with 3 in its name exists, so nothing was generated.
            Assert.False(Directory.GetFiles(f.Folder, "*3*").Any())
            ' The capture page listens to the host again.
            Assert.False(DirectCast(f.Pane.mCaptureGroup.GetCurrentStep().GetStepUntyped(False), CapturePage).IsDisabled)

            report.btnFinish.PerformClick()
            ' Finish goes back to the run list, which still shows both projects.
            Assert.Equal(2, f.Current(Of RunSelectProjectPage)().lsvModelList.Items.Count)
        End Using
    End Sub

End Class
