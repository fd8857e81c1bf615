''' <summary>
''' The form and the rules of a project made from the open Frame assembly on the Projects
''' page, through the pages as the pane joins them. Its captured items are added through Group, as
''' the capture page stores them.
''' </summary>
Public Class FormAndRulesTests

    ''' <summary>
    ''' The fixture is returned undisposed for the caller's Using. After Use Current, input
    ''' collections are read through Group("Frame").
    ''' </summary>
    Private Shared Function Captured() As PaneFixture
        Dim f As New PaneFixture("Frame.sldasm")
        f.CreateDatabase()
        f.Pane.mProjectGroup.Activate()
        DirectCast(f.Pane.mProjectGroup.GetCurrentStep().GetStepUntyped(False), CaptureSelectProjectPage).btnCurrentOpenModel.PerformClick()
        Return f
    End Function

    ' Form page, Add, the fields as given, Create.
    Private Shared Sub AddInput(f As PaneFixture, name As String, type As String, Optional min As String = "", Optional max As String = "", Optional increment As String = "", Optional items As String = "")
        ' Activating the list step makes Add open FormAddInputPage as the current step. Empty
        ' strings stand for the settings a type does not use.
        f.Pane.mListInputsStep.Activate(True)
        f.Pane.mListInputsStep.GetStep(False).btnAdd.PerformClick()
        Dim page = f.Current(Of FormAddInputPage)()
        page.txtItemName.Text = name
        page.cboItemType.Text = type
        page.txtItemMinimumValue.Text = min
        page.txtItemMaximumValue.Text = max
        page.txtItemIncrement.Text = increment
        page.txtItemOptions.Text = items
        page.btnCreate.PerformClick()
    End Sub

    ''' <summary>
    ''' Each input is joined as its name followed by its Order, for example "Width1,Note2,Colour3".
    ''' Orders run from 1 in list order.
    ''' </summary>
    Private Shared Function Names(f As PaneFixture) As String
        Return String.Join(",", f.Pane.Engine.Group("Frame").GetInputs(True).Select(Function(i) i.InputName & i.Order))
    End Function

    ' Runs act on the dialog of type T once its own modal loop shows it.
    Private Shared Sub WhenShown(Of T As Form)(act As Action(Of T))
        ' The timer polls every 20 ms because the click that shows T blocks in the dialog's modal
        ' loop. It must therefore be armed before that click. It is disposed before act runs, so
        ' act runs once even if act itself shows more forms.
        Dim timer As New Timer With {.Interval = 20}
        AddHandler timer.Tick, Sub()
                                   Dim shown As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   If shown Is Nothing Then Return
                                   timer.Dispose()
                                   act(shown)
                               End Sub
        timer.Start()
    End Sub

    <Fact>
    Public Sub InputListIsReorderedDeletedAndEdited()
        Using f = Captured()
            AddInput(f, "Width", Strings.InputType_TextBox)
            AddInput(f, "Colour", Strings.InputType_DropDown, items:="Red" & Environment.NewLine & "Blue")
            AddInput(f, "Note", Strings.InputType_TextBox)
            Dim list = f.Pane.mListInputsStep.GetStep(False)
            Assert.Equal({"Width", "Colour", "Note"}, list.lvwFormItems.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))

            ' Moving the third item up swaps it with Colour. Moving it down again restores the
            ' first order before Width is deleted, and the remaining orders close up to 1 and 2.
            list.lvwFormItems.Items(2).Selected = True
            list.btnMoveUp.PerformClick()
            Assert.Equal("Width1,Note2,Colour3", Names(f))
            list.btnMoveDown.PerformClick()
            list.lvwFormItems.SelectedItems.Clear()
            list.lvwFormItems.Items(0).Selected = True
            list.btnDelete.PerformClick()
            Assert.Equal("Colour1,Note2", Names(f))

            list.lvwFormItems.SelectedItems.Clear()
            list.lvwFormItems.Items(0).Selected = True
            ' Edit reopens the add page filled from the selected input, and Create saves it again.
            list.btnEdit.PerformClick()
            Dim page = f.Current(Of FormAddInputPage)()
            Assert.Equal({"Colour", Strings.InputType_DropDown}, {page.txtItemName.Text, page.cboItemType.Text})
            page.btnCreate.PerformClick()
            ' The items come back one a line and are stored unchanged.
            Assert.Equal("Red|Blue", f.Pane.Engine.Group("Frame").GetInput("Colour").ListData)
        End Using
    End Sub

    <Fact>
    Public Sub EachInputTypeIsAddedWithItsSettingsAndBadNamesAreRefused()
        Using f = Captured()
            AddInput(f, "Width", Strings.InputType_NumericTextBox, "10", "200")
            AddInput(f, "Colour", Strings.InputType_DropDown, items:="Red" & Environment.NewLine & "Blue")
            AddInput(f, "Note", Strings.InputType_TextBox)
            AddInput(f, "Count", Strings.InputType_SpinButton, "1", "9", "2")
            AddInput(f, "Painted", Strings.InputType_CheckBox)
            Dim stored = f.Pane.Engine.Group("Frame").GetInputs(True)
            ' Each type is stored by its own type name. Unused numbers are stored as 0 and an
            ' unused item list as empty, which leaves the trailing space after the last join.
            Assert.Equal({"Numeric_Text_Box 10 200 0 ", "Drop_Down 0 0 0 Red|Blue", "Text_Box 0 0 0 ", "Spin_Button 1 9 2 ", "Check_Box 0 0 0 "},
                         stored.Select(Function(i) String.Join(" ", i.InputType, i.MinimumValue, i.MaximumValue, i.Increment, i.ListData)))

            f.Pane.mListInputsStep.GetStep(False).btnAdd.PerformClick()
            Dim page = f.Current(Of FormAddInputPage)()
            ' An empty name disables Create and sets the too-short error on the name box.
            Assert.False(page.btnCreate.Enabled)
            Assert.Equal(Strings.ctlForm_InputTooShort, page.Errors.GetError(page.txtItemName))
            ' This timer waits for the duplicate-name message raised at 335, since Enter at 330
            ' shows no message box.
            Dim said = PaneFixture.Answer("OK")
            ' Enter in the Name box does what Create does: one save, back to the list.
            page.txtItemName.Text = "Depth"
            ' OnKeyDown is protected, so it is invoked by reflection to raise KeyDown for Enter on
            ' the name box.
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(page.txtItemName, {New KeyEventArgs(Keys.Enter)})
            Assert.IsType(Of FormPage)(f.Current(Of Control)())
            f.Pane.mListInputsStep.GetStep(False).btnAdd.PerformClick()
            page = f.Current(Of FormAddInputPage)()
            ' "width" differs from Width only by case and is refused. The count of 6 is the five
            ' earlier inputs plus Depth.
            page.txtItemName.Text = "width"
            page.btnCreate.PerformClick()
            Assert.Equal(Strings.ctlForm_InputAlreadyExists, Assert.Single(said))
            Assert.Equal(6, f.Pane.Engine.Group("Frame").GetInputs(True).Length)
        End Using
    End Sub

    <Fact>
    Public Sub TestModeChecksInputsClearsAndSetsDefaults()
        Using f = Captured()
            AddInput(f, "Width", Strings.InputType_NumericTextBox, "10", "200")
            AddInput(f, "Count", Strings.InputType_SpinButton, "1", "9", "2")
            Dim list = f.Pane.mListInputsStep.GetStep(False)
            list.btnTest.PerformClick()
            ' Test shows one FormRunner in the list page, with an InputControl per input.
            Dim shown = list.TableLayoutPanel1.Controls.OfType(Of FormRunner)().Single().pnlInputContainer.Controls.OfType(Of InputControl)()
            Dim width = shown.Single(Function(i) i.InputName = "Width")
            ' An empty Width is not a valid result.
            Assert.False(width.ResultOK)
            width.txtConfig.Text = "5"
            ' 5 is below the minimum of 10, so the message names the input and its range, 10 to
            ' 200.
            Assert.Equal(String.Format(Strings.ctlInputControl_InputTypes_NumericTextBox_Tooltip, "Width", 10, 200), width.ResultMessage)
            width.txtConfig.Text = "50"
            ' 5 lies inside the spin range of 1 to 9.
            shown.Single(Function(i) i.InputName = "Count").spnConfig.Value = 5

            ' Set Defaults stores the values shown as each input's DefaultValue, in list order.
            list.btnSetDefaults.PerformClick()
            Assert.Equal({"50", "5"}, f.Pane.Engine.Group("Frame").GetInputs(True).Select(Function(i) i.DefaultValue))
            list.btnClear.PerformClick()
            ' Clear rebuilds the runner's controls, so they are looked up again before reading.
            shown = list.TableLayoutPanel1.Controls.OfType(Of FormRunner)().Single().pnlInputContainer.Controls.OfType(Of InputControl)()
            Assert.Equal("", shown.Single(Function(i) i.InputName = "Width").CurrentValue)
        End Using
    End Sub

    <Fact>
    Public Sub RuleSummaryCountsTheRulesOfEachCapturedItem()
        Using f = Captured()
            Dim group As Group = f.Pane.Engine.Group
            ' The items are added through Group as the capture page stores them: one file name,
            ' one configuration, one custom property, one dimension and one feature.
            Dim part = group.GetDrivePart("Frame", DrivePart.OpenStyle.All)
            group.AddDimension(part, "Gap", "D1@Distance1")
            group.AddFeature(part, "Mates", "Mates")
            group.AddCustomProperty(part, "Description", "Frame")
            group.UpdateConfigDriven(part, True)

            f.Pane.mRulesGroup.Activate()
            Dim summary = f.Current(Of RuleSummaryPage)()
            ' Five captured items give five rules in total, none of them written yet, so all five
            ' are incomplete.
            Assert.Equal({"5", "5", "1", "1", "1", "1", "1"}, {summary.lblTotalTotal.Text, summary.lblIncompleteTotal.Text, summary.lblTotalFileName.Text,
                         summary.lblTotalConfiguration.Text, summary.lblTotalCustomProperty.Text, summary.lblTotalDimension.Text, summary.lblTotalFeature.Text})
            ' With only dimension rules ticked, Edit lists Gap's rule alone, and column 6 holds
            ' its "Frame.Gap" key.
            summary.chkDimensionRules.Checked = True
            summary.btnEdit.PerformClick()
            Dim rows = f.Current(Of RulesPage)().tvwCapture.lvwOutputRules.Items
            Assert.Equal("Frame.Gap", Assert.Single(rows.Cast(Of ListViewItem)()).SubItems(6).Text)
        End Using
    End Sub

    <Fact>
    Public Sub RulesAreBuiltCheckedAndStoredUntilTheProjectRuns()
        Using f = Captured()
            AddInput(f, "Width", Strings.InputType_NumericTextBox, "0", "100")
            Dim width = f.Pane.Engine.Group("Frame").GetInput("Width")
            width.DefaultValue = "21"
            ' Width's default of 21 is saved, so a formula using Width evaluates to a number in
            ' the dialog.
            f.Pane.Engine.Group("Frame").Save(width, "Width", "")
            f.Pane.mRulesGroup.Activate()
            Dim summary = f.Current(Of RuleSummaryPage)()
            summary.chkAllRules.Checked = True
            summary.btnEdit.PerformClick()
            Dim rules = f.Current(Of RulesPage)()
            ' The rules page opens with only missing rules shown.
            Assert.True(rules.chkMissingRulesOnly.Checked)
            rules.tvwCapture.lvwOutputRules.Items(0).Selected = True

            Dim seen As New List(Of String)
            ' RulesDialog is shown modally by Build, so the handler is armed before the click.
            WhenShown(Of RulesDialog)(
                Sub(dialog)
                    For Each formula In {"=Foo", "=Nope(1)", "=Sqrt(-1)", "=""a""*2", "=1+"}
                        dialog.Rule = formula
                        ' Each bad formula gives an error marker on the result label and a Salmon
                        ' result box, recorded as a trailing "!".
                        seen.Add(dialog.lblResult.Text & If(dialog.txtFormulaResult.BackColor = Drawing.Color.Salmon, "!", ""))
                    Next
                    dialog.Rule = ""
                    ' The first entry of the inputs menu, the multiply button and a typed "2"
                    ' build a formula on Width. With the default of 21 it gives 42, and OK stores
                    ' it.
                    dialog.tsInputs.DropDownItems(0).PerformClick()
                    dialog.tsMultiply.PerformClick()
                    dialog.txtFormulaResult.AppendText("2")
                    seen.Add(dialog.lblResult.Text)
                    dialog.btnOK.PerformClick()
                End Sub)
            rules.btnBuild.PerformClick()

            Assert.Equal({"[NAME]!", "[FUNCTION]!", "[ARGUMENTS]!", "[VALUE]!", Strings.InvalidFormula & "!", "42"},
                         seen.Select(Function(s) s.Replace(String.Format(Strings.ctlRulesBuilder_lblResult_Text, ""), "")))
            ' The stored rule is no longer missing, so the filtered list is empty until the filter
            ' is cleared.
            Assert.Empty(rules.tvwCapture.lvwOutputRules.Items)
            rules.chkMissingRulesOnly.Checked = False
            Assert.Equal("=Width * 2", rules.tvwCapture.lvwOutputRules.Items(0).SubItems(4).Text)
            ' With its only rule written, the assembly type becomes runnable.
            Assert.True(f.Pane.Engine.Group.GetAllAssemblyTypes()("Frame").IsRunnable)
        End Using
    End Sub

    <Fact>
    Public Sub QuickTextIsKeptInTheSettingsAndOfferedInTheRulesDialog()
        ' QuickText lives in the process-wide settings, so it is restored in Finally whatever the
        ' test does.
        Dim before = Settings.CurrentInstance.General.QuickText
        Try
            Using f = Captured()
                Dim dialog As New RulesDialog(f.Pane)
                ' Each pass opens the QuickText editor through Modify. The second set replaces the
                ' first rather than adding to it.
                For Each snippets In {"Max(" & Environment.NewLine & "Round(", "Round(" & Environment.NewLine & "Min("}
                    WhenShown(Of QuickText)(Sub(editor)
                                                editor.QText = snippets
                                                editor.btnFinish.PerformClick()
                                            End Sub)
                    dialog.tsModify.PerformClick()
                Next
                Assert.Equal({"Round(", "Min("}, Settings.CurrentInstance.General.QuickText)
                dialog.tsQuickText.DropDownItems(3).PerformClick()
                ' The chosen menu entry puts its snippet, followed by a space, into the formula
                ' box.
                Assert.Equal("Min( ", dialog.txtFormulaResult.Text)
            End Using
        Finally
            Settings.CurrentInstance.General.QuickText = before
        End Try
    End Sub
End Class
