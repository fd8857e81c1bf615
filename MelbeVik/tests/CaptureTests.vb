''' <summary>
''' Projects and capture, through the Projects and Capture pages as the task pane joins them,
''' on the host stand-in with the sample assembly Frame (Plate, Pin).
''' </summary>
Public Class CaptureTests

    Private Shared Function Page(Of T As Control)(group As WizardStepGroup) As T
        group.Activate()
        Return DirectCast(group.GetCurrentStep().GetStepUntyped(False), T)
    End Function

    ''' <summary>
    ''' The condition is passed through as the filter text of the count, so callers write it with
    ''' values quoted inline. The literal "1 = 1" counts every row of the table.
    ''' </summary>
    Private Shared Function Rows(f As PaneFixture, table As String, condition As String) As Integer
        Return f.Pane.Engine.Group.DbGetCount(table, condition)
    End Function

    ''' <summary>A new database, Projects, Use Current on the open Frame: the Capture page.</summary>
    Private Shared Function CaptureFrame(f As PaneFixture, Optional section As String = Nothing) As CapturePage
        ' The database has to exist before the Projects page can record the model.
        f.CreateDatabase()
        Page(Of CaptureSelectProjectPage)(f.Pane.mProjectGroup).btnCurrentOpenModel.PerformClick()
        ' The step is read from whatever group is current after the click, without activating
        ' anything. The cast therefore fails unless Use Current has moved the wizard on to the
        ' Capture page.
        Dim c = DirectCast(f.Pane.Wizard.GetCurrentGroup().GetCurrentStep().GetStepUntyped(False), CapturePage)
        ' A section names a group of SectionContainer by key, such as "CurrentModel" or
        ' "DimensionsAndFeatures". Nothing keeps the section the page opened with.
        If section IsNot Nothing Then c.SectionContainer.SelectedGroup = c.SectionContainer.Groups(section)
        Return c
    End Function

    Private Shared Sub Click(tree As TreeView, node As TreeNode)
        ' OnNodeMouseClick is protected, so it is invoked by reflection. Handlers of
        ' NodeMouseClick then run as they would for a single left click, with no real mouse event.
        GetType(TreeView).GetMethod("OnNodeMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(tree, {New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0)})
    End Sub

    <Fact>
    Public Sub TheOpenModelBecomesAListedProjectAndItsNameIsRefusedForAnotherFile()
        Using f As New PaneFixture("Frame.sldasm")
            CaptureFrame(f)
            Assert.Equal("Frame", f.Pane.ProjectModel)
            Dim p = Page(Of CaptureSelectProjectPage)(f.Pane.mProjectGroup)
            ' Only the open model is listed, by its title without the extension.
            Assert.Equal({"Frame"}, p.tvwModelList.Nodes.Select(Function(n) n.Text))

            ' Browsing to another file named Frame is refused and stays on Projects.
            Dim other = Path.Combine(f.Folder, "other", "Frame.sldasm")
            ' A copy in a subfolder gives a second file with the same title, Frame, but a
            ' different path.
            Directory.CreateDirectory(Path.GetDirectoryName(other))
            File.Copy(Path.Combine(f.Folder, "Frame.sldasm"), other)
            p.OpenModelDialog.FileName = other
            ' Both timers are armed before the click because the click shows modal dialogs and
            ' does not return until they close. The first timer accepts the file dialog with the
            ' preset FileName, and the second dismisses the message box that follows.
            PaneFixture.Answer("Open")
            Dim said = PaneFixture.Answer("OK")
            p.btnBrowseNewModel.PerformClick()
            ' said holds exactly one entry, the message text, formatted with the clashing title.
            Assert.Equal(String.Format(Strings.Generic_File_Title_Exists, "Frame"), Assert.Single(said))
            Assert.Same(f.Pane.mProjectGroup, f.Pane.Wizard.GetCurrentGroup())
        End Using
    End Sub

    <Fact>
    Public Sub AMovedProjectIsRelocatedWithItsComponents()
        Using f As New PaneFixture("Frame.sldasm")
            ' Capturing one component gives the project rows beyond its own, so the relocation
            ' below has to move those as well.
            CaptureFrame(f).CapturedAssyStructPane.ComponentTree.Nodes(0).Nodes(0).Checked = True
            f.Pane.CloseProjectState(True)
            Dim moved = Path.Combine(f.Folder, "moved")
            Directory.CreateDirectory(moved)
            ' All three files move, so every stored path now points at nothing.
            For Each name In {"Frame.sldasm", "Plate.sldprt", "Pin.sldprt"}
                File.Move(Path.Combine(f.Folder, name), Path.Combine(moved, name))
            Next

            ' Open the missing project, answer Yes to browse, and pick it in its new folder.
            Dim p = Page(Of CaptureSelectProjectPage)(f.Pane.mProjectGroup)
            p.OpenModelDialog.InitialDirectory = moved
            ' Yes answers the prompt raised because the stored file is missing. Open then accepts
            ' the browse dialog, which starts in the new folder.
            PaneFixture.Answer("Yes")
            PaneFixture.Answer("Open")
            p.btnOpen.PerformClick()
            ' Both the assembly and its captured component Plate have their stored path rewritten
            ' to the new folder.
            Assert.Equal(1, Rows(f, "AssemblyType", "[AssemblyFileName] = '" & Path.Combine(moved, "Frame.sldasm") & "'"))
            Assert.Equal(1, Rows(f, "AssemblyType", "[AssemblyFileName] = '" & Path.Combine(moved, "Plate.sldprt") & "'"))
            Assert.Equal("Frame", f.Pane.ProjectModel)
            ' Once the project is relocated, opening it goes on to the Capture page.
            Assert.Same(f.Pane.mCaptureGroup, f.Pane.Wizard.GetCurrentGroup())
        End Using
    End Sub

    <Fact>
    Public Sub CheckingAComponentCapturesItAndUncheckingTheRootDeletesTheProject()
        Using f As New PaneFixture("Frame.sldasm")
            Dim c = CaptureFrame(f, "CurrentModel")
            Dim root = c.CapturedAssyStructPane.ComponentTree.Nodes(0)
            ' The component tree lists the children under a single root node, in the order the
            ' assembly gives them.
            Assert.Equal({"Plate", "Pin"}, root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            ' Checking a component writes its ParentChild row and adds it under the root of the
            ' captured-models tree.
            root.Nodes(0).Checked = True
            Assert.Equal(1, Rows(f, "ParentChild", "[Parent] = 'Frame' AND [Child] = 'Plate'"))
            Assert.Equal("Plate", c.CapturedModelsPane.ComponentTree.Nodes(0).Nodes(0).Text)

            ' The root keeps its check while a component is captured.
            root.Checked = False
            ' The uncheck is reverted while any component is still captured.
            Assert.True(root.Checked)
            ' Yes answers the confirmation that unchecking a captured component raises. said
            ' receives that message text.
            Dim said = PaneFixture.Answer("Yes")
            root.Nodes(0).Checked = False
            Assert.Equal(Strings.XpressWizard_captureLogic_Model_Deletion_Description, Assert.Single(said))
            Assert.Equal(0, Rows(f, "ParentChild", "1 = 1"))

            ' With nothing captured, unchecking the root asks again, and Yes deletes the whole
            ' project. No AssemblyType rows remain and ProjectModel becomes Nothing.
            PaneFixture.Answer("Yes")
            root.Checked = False
            Assert.Equal(0, Rows(f, "AssemblyType", "1 = 1"))
            Assert.Null(f.Pane.ProjectModel)
        End Using
    End Sub

    <Fact>
    Public Sub DimensionsAndFeaturesSelectedInTheHostAreCapturedFixedAndRemoved()
        Using f As New PaneFixture("Frame.sldasm")
            Dim d = CaptureFrame(f, "DimensionsAndFeatures").DimsAndFeatsPane
            Dim doc As ModelDocClass = f.App.ActiveDoc
            ' UserSelect acts as a selection made in the model, and the pane copies the selected
            ' name into AddressText.
            doc.UserSelect("D1@Distance1")
            Assert.Equal("D1@Distance1", d.AddressText.Text)
            d.NameText.Text = "Gap?"
            ' A name holding "?" sets a validation error on the name box and disables Add until
            ' the name is valid.
            Assert.Equal(Strings.FeatureManager_Name_Has_Invalid_Characters, d.ValidationProvider.GetError(d.NameText))
            Assert.False(d.AddUpdateButton.Enabled)
            d.NameText.Text = "Gap"
            d.AddUpdateButton.PerformClick()
            ' Selecting a feature rather than a dimension stores the row with ParameterType
            ' Feature instead of Input.
            doc.UserSelect("Mates")
            d.NameText.Text = "Joints"
            d.AddUpdateButton.PerformClick()
            Assert.Equal(1, Rows(f, "tab_PartParams", "[PrettyName] = 'Gap' AND [Parameter] = 'D1@Distance1' AND [ParameterType] = 'Input'"))
            Assert.Equal(1, Rows(f, "tab_PartParams", "[PrettyName] = 'Joints' AND [Parameter] = 'Mates' AND [ParameterType] = 'Feature'"))

            ' A captured dimension the model lacks is shown red; picking another in the host fixes it.
            f.Pane.Engine.Group.AddDimension(f.Pane.Engine.Group.GetDrivePart("Frame", DrivePart.OpenStyle.None), "Old", "D9@Sketch9")
            Dim c = Page(Of CapturePage)(f.Pane.mCaptureGroup)
            c.SectionContainer.SelectedGroup = c.SectionContainer.Groups("DimensionsAndFeatures")
            c.ReloadSolidWorksState(False)
            ' Gap was captured first, so Old is the second node under Dimensions.
            Dim old = d.DimensionsNode.Nodes(1)
            Assert.Equal(Drawing.Color.Red, old.ForeColor)
            Assert.True(d.MissingDimsOrFeatsLink.Visible)
            ' Clicking the red node selects it. The Add/Update that follows then repoints Old at
            ' the new selection instead of adding a row, and the missing link hides because
            ' nothing captured is missing any more.
            Click(d.FeaturesAndDimensionsTree, old)
            doc.UserSelect("D1@Distance1")
            d.AddUpdateButton.PerformClick()
            Assert.Equal(1, Rows(f, "tab_PartParams", "[PrettyName] = 'Old' AND [Parameter] = 'D1@Distance1'"))
            Assert.False(d.MissingDimsOrFeatsLink.Visible)

            ' Remove takes the dimension's rule with it.
            Page(Of RuleSummaryPage)(f.Pane.mRulesGroup)
            ' This OutputData row for Gap is checked only after the Rules group has been shown,
            ' and Remove must delete it along with the capture.
            Assert.Equal(1, Rows(f, "OutputData", "[FieldName] = 'Gap'"))
            Page(Of CapturePage)(f.Pane.mCaptureGroup)
            ' The first dimension node is Gap. Yes answers the removal confirmation, which leaves
            ' Old as the only node.
            Click(d.FeaturesAndDimensionsTree, d.DimensionsNode.Nodes(0))
            PaneFixture.Answer("Yes")
            d.RemoveButton.PerformClick()
            Assert.Equal(0, Rows(f, "tab_PartParams", "[PrettyName] = 'Gap'"))
            Assert.Equal(0, Rows(f, "OutputData", "[FieldName] = 'Gap'"))
            Assert.Equal(1, d.DimensionsNode.Nodes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub CustomPropertiesAreListedAddedToTheModelCapturedAndUncaptured()
        Using f As New PaneFixture("Frame.sldasm")
            Dim cp = CaptureFrame(f, "CustomProperties").CustomPropsPane
            ' Find searches nested controls by name and returns an array. Its first element is
            ' assigned to a ListView without a cast.
            Dim list As ListView = cp.Controls.Find("PropertiesList", True)(0)
            ' Each item is rendered as its text plus "+" when checked and "-" when not, for
            ' example "Description-".
            Dim shown = Function() list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & If(i.Checked, "+", "-"))
            Assert.Equal({"Description-"}, shown())
            cp.AddText.Text = "Cost"
            cp.AddButton.PerformClick()
            ' Add writes the property into the active model with its own name as the value. The
            ' expected list at 157 shows the new property already checked, that is, captured.
            Assert.Equal("Cost", CType(f.App.ActiveDoc, ModelDoc2).CustomInfo2("", "Cost"))
            list.Items(0).Checked = True
            Assert.Equal({"Description+", "Cost+"}, shown())
            Assert.Equal(2, Rows(f, "tab_PartParams", "[ParameterType] = 'Custom'"))

            ' No keeps the tick and the property's rule.
            PaneFixture.Answer("No")
            list.Items(0).Checked = False
            Assert.Equal({"Description+", "Cost+"}, shown())
            Assert.Equal(2, Rows(f, "tab_PartParams", "[ParameterType] = 'Custom'"))
            Dim said = PaneFixture.Answer("Yes")
            list.Items(0).Checked = False
            ' With Yes, the confirmation text is recorded and only Description's row is deleted.
            Assert.Equal(Strings.ctlCaptureModel_UncapCPConfirmMessage, Assert.Single(said))
            Assert.Equal(0, Rows(f, "tab_PartParams", "[PrettyName] = 'Description'"))
        End Using
    End Sub

    <Fact>
    Public Sub ConfigurationDrivingAndTheDrawingAreSetAndCleared()
        Using f As New PaneFixture("Frame.sldasm")
            Dim dc = CaptureFrame(f, "DrawingAndConfiguration").DrawAndConfigPane
            ' The page opens with configuration driving off, and each option click adds or removes
            ' the single Configuration row for Frame.
            Assert.True(dc.optConfigDrivenNo.Checked)
            dc.optConfigDrivenYes.PerformClick()
            Assert.Equal(1, Rows(f, "tab_PartParams", "[ComponentName] = 'Frame' AND [ParameterType] = 'Configuration'"))
            dc.optConfigDrivenNo.PerformClick()
            Assert.Equal(0, Rows(f, "tab_PartParams", "[ParameterType] = 'Configuration'"))

            Dim drawing = Path.Combine(f.Folder, "Frame.slddrw")
            dc.OpenFileDialog.FileName = drawing
            ' Open accepts the dialog with the preset drawing, which is stored against the
            ' assembly type Frame with its full path.
            PaneFixture.Answer("Open")
            dc.btnAdd.PerformClick()
            Assert.Equal(1, Rows(f, "QuadeFenDrawings", "[AssemblyType] = 'Frame' AND [DrawingFileName] = '" & drawing & "'"))
            ' Delete removes the drawing without a confirmation.
            dc.btnDelete.PerformClick()
            Assert.Equal(0, Rows(f, "QuadeFenDrawings", "1 = 1"))
            ' Cancel in the dialog changes nothing.
            PaneFixture.Answer("Cancel")
            ' Cancel in the file dialog leaves the drawing table empty.
            dc.btnAdd.PerformClick()
            Assert.Equal(0, Rows(f, "QuadeFenDrawings", "1 = 1"))
        End Using
    End Sub

End Class
