''' <summary>
''' A dialog for writing one formula rule. The user builds the formula in a text box by typing or by
''' picking operators, quick-text entries and input names from toolbar menus. Each edit is evaluated
''' through the calculation engine of the task pane given to the constructor, and the result label
''' and box colour show whether the formula is valid. RuleType and RuleName set the title,
''' description and helper text, and Rule reads the formula back starting with a single equals sign.
''' OK or Ctrl+Enter sets DialogResult to OK before closing, while Cancel only closes the form.
''' </summary>
Public Class RulesDialog

    Private mTaskPane As SWTaskPane

    Sub New(ByVal taskPane As SWTaskPane)

        ' This call is required by the designer.
        InitializeComponent()
        ' The task pane must be stored before Rule is assigned or the formula text changes,
        ' because SetRuleResult and PopulateInputs both read the engine through it.
        mTaskPane = taskPane

        ' Fills the quick-text menu from the current settings so its entries are ready before the
        ' dialog is shown.
        PopulateQuickText()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Starts at None, which matches no case in UpdateRuleDescription, so the description gets an
    ''' empty type name until RuleType is set.
    ''' </summary>
    Private mRuleType As XpressOutputTypes = XpressOutputTypes.None
    Private mRuleName As String = String.Empty

    Public Property Rule() As String
        Get
            ' Trims the text and prefixes "=". It then collapses every "==" so a formula typed
            ' with its own leading "=" is not doubled: "A+1" and "=A+1" both give "=A+1". The
            ' replace also affects any "==" inside the formula.
            Dim lRule As String = txtFormulaResult.Text.Trim

            lRule = ("=" & lRule)
            lRule = lRule.Replace("==", "=")

            ' An empty box yields just "=", which is returned as an empty string so callers can
            ' tell there is no rule.
            If lRule = "=" Then
                lRule = String.Empty
            End If

            Return lRule

        End Get
        Set(ByVal value As String)
            ' The value is stored as given, with or without a leading "=", and SetRuleResult is
            ' called directly so the result label and colour match the new text.
            txtFormulaResult.Text = value
            SetRuleResult()
        End Set
    End Property

    Public Property RuleType() As XpressOutputTypes
        Get
            Return mRuleType
        End Get
        Set(ByVal value As XpressOutputTypes)
            mRuleType = value
            ' Refreshes the title and description before the helper text is built, so they always
            ' reflect the new type.
            UpdateRuleDescription()

            ' Six slots, indexes 0 to 5, one per helper-line resource for the chosen type.
            Dim lHelperLines(5) As String

            Select Case value

                Case XpressOutputTypes.File_Name
                    lHelperLines(0) = Strings.ctlRulesBuilder_FileName_HelperLines_0
                    lHelperLines(1) = Strings.ctlRulesBuilder_FileName_HelperLines_1
                    lHelperLines(2) = Strings.ctlRulesBuilder_FileName_HelperLines_2
                    lHelperLines(3) = Strings.ctlRulesBuilder_FileName_HelperLines_3
                    lHelperLines(4) = Strings.ctlRulesBuilder_FileName_HelperLines_4
                    lHelperLines(5) = Strings.ctlRulesBuilder_FileName_HelperLines_5

                Case XpressOutputTypes.Custom_Property
                    lHelperLines(0) = Strings.ctlRulesBuilder_CustomProperty_HelperLines_0
                    lHelperLines(1) = Strings.ctlRulesBuilder_CustomProperty_HelperLines_1
                    lHelperLines(2) = Strings.ctlRulesBuilder_CustomProperty_HelperLines_2
                    lHelperLines(3) = Strings.ctlRulesBuilder_CustomProperty_HelperLines_3
                    lHelperLines(4) = Strings.ctlRulesBuilder_CustomProperty_HelperLines_4
                    lHelperLines(5) = Strings.ctlRulesBuilder_CustomProperty_HelperLines_5

                Case XpressOutputTypes.Configuration
                    lHelperLines(0) = Strings.ctlRulesBuilder_Configuration_HelperLines_0
                    lHelperLines(1) = Strings.ctlRulesBuilder_Configuration_HelperLines_1
                    lHelperLines(2) = Strings.ctlRulesBuilder_Configuration_HelperLines_2
                    lHelperLines(3) = Strings.ctlRulesBuilder_Configuration_HelperLines_3
                    lHelperLines(4) = Strings.ctlRulesBuilder_Configuration_HelperLines_4
                    lHelperLines(5) = Strings.ctlRulesBuilder_Configuration_HelperLines_5

                Case XpressOutputTypes.Dimension
                    lHelperLines(0) = Strings.ctlRulesBuilder_Dimension_HelperLines_0
                    lHelperLines(1) = Strings.ctlRulesBuilder_Dimension_HelperLines_1
                    lHelperLines(2) = Strings.ctlRulesBuilder_Dimension_HelperLines_2
                    lHelperLines(3) = Strings.ctlRulesBuilder_Dimension_HelperLines_3
                    lHelperLines(4) = Strings.ctlRulesBuilder_Dimension_HelperLines_4
                    lHelperLines(5) = Strings.ctlRulesBuilder_Dimension_HelperLines_5

                Case XpressOutputTypes.Feature
                    lHelperLines(0) = Strings.ctlRulesBuilder_Feature_HelperLines_0
                    lHelperLines(1) = Strings.ctlRulesBuilder_Feature_HelperLines_1
                    lHelperLines(2) = Strings.ctlRulesBuilder_Feature_HelperLines_2
                    lHelperLines(3) = Strings.ctlRulesBuilder_Feature_HelperLines_3
                    lHelperLines(4) = Strings.ctlRulesBuilder_Feature_HelperLines_4
                    lHelperLines(5) = Strings.ctlRulesBuilder_Feature_HelperLines_5

            End Select

            ' Blank helper lines are dropped before joining, so a type whose resources leave some
            ' of the six lines empty shows no gaps.
            rtbRuleHelper.Text = String.Join(Environment.NewLine, lHelperLines.Where(Function(line) Not String.IsNullOrEmpty(line.Trim)).ToArray)

        End Set
    End Property

    Private Sub UpdateRuleDescription()
        ' Both the RuleName and RuleType setters call this, so the two labels are correct
        ' whichever property is set first.
        lblTitle.Text = String.Format(Strings.ctlRulesBuilder_lblTitle_Text, mRuleName)

        Dim lDisp As String = ""

        Select Case mRuleType
            Case XpressOutputTypes.Configuration : lDisp = Strings.Rule_Type_Configuration
            Case XpressOutputTypes.Custom_Property : lDisp = Strings.Rule_Type_CustomProperty
            Case XpressOutputTypes.Dimension : lDisp = Strings.Rule_Type_Dimension
            Case XpressOutputTypes.Feature : lDisp = Strings.Rule_Type_Feature
            Case XpressOutputTypes.File_Name : lDisp = Strings.Rule_Type_FileName
            ' Any other type leaves the display name empty, so the description is formatted with
            ' "".
            Case Else
        End Select
        lblDescription.Text = String.Format(Strings.ctlRulesBuilder_lblDescription_Text, lDisp)
    End Sub

    Public Property RuleName() As String
        Get
            Return mRuleName
        End Get
        Set(ByVal value As String)
            mRuleName = value
            UpdateRuleDescription()
        End Set
    End Property

    ''' <summary>
    ''' Inserts TextToAdd, a space and MoreText at the caret, replacing any selection. The caret
    ''' then lands just after TextToAdd and its space, so the placeholder tail stays to the right.
    ''' Example: text "A" with the caret at 1 and "+" added gives "A+ " with the caret at 3. The
    ''' function returns False only when there is no formula box.
    ''' </summary>
    Public Function AddTextToFunction(ByVal TextToAdd As String, Optional ByVal MoreText As String = "") As Boolean

        Dim lFormula As TextBoxBase = Nothing

        lFormula = txtFormulaResult

        If lFormula Is Nothing Then
            Return False
        End If

        ' The caret position is captured before the selection is removed, because assigning Text
        ' changes the box's selection.
        Dim lLoc As Integer = lFormula.SelectionStart

        ' Selected text is cut first so the inserted token replaces it, starting where the
        ' selection began.
        If String.IsNullOrEmpty(lFormula.SelectedText) = False Then
            lFormula.Text = lFormula.Text.Remove(lFormula.SelectionStart, lFormula.SelectionLength)
        End If

        ' Assigning Text raises TextChanged, so the formula is re-evaluated after every insertion.
        lFormula.Text = lFormula.Text.Insert(lLoc, TextToAdd & " " & MoreText)
        lFormula.SelectionStart = lLoc + TextToAdd.Length + 1

        ' Focus goes back to the formula box so the user can keep typing after clicking a toolbar
        ' item.
        lFormula.Focus()

        Return True

    End Function

#Region "Operator Selections"
    Private Sub tsAddition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsAddition.Click
        ' Each operator button inserts its token through AddTextToFunction, which adds a trailing
        ' space after it.
        AddTextToFunction("+")
    End Sub
    'Subtraction
    Private Sub tsSubtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsSubtract.Click
        AddTextToFunction("-")
    End Sub
    'Division 
    Private Sub tsDivision_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsDivision.Click
        AddTextToFunction("/")
    End Sub
    'Multiplication
    Private Sub tsMultiply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsMultiply.Click
        AddTextToFunction("*")
    End Sub
    'Ampersand
    Private Sub tsAmpersand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsAmpersand.Click
        AddTextToFunction("&")
    End Sub
    'OpenBrace
    Private Sub tsOpenBrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsOpenBrace.Click
        AddTextToFunction("(")
    End Sub
    'CloseBrace
    Private Sub tsCloseBrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsCloseBrace.Click
        AddTextToFunction(")")
    End Sub
    'Smaller 
    Private Sub tsSmaller_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsSmaller.Click
        AddTextToFunction("<")
    End Sub
    'Greater 
    Private Sub tsGreater_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsGreater.Click
        AddTextToFunction(">")
    End Sub
    'Equals 
    Private Sub tsEquals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsEquals.Click
        AddTextToFunction("=")
    End Sub
    'NotEquals 
    Private Sub tsNotEquals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsNotEquals.Click
        AddTextToFunction("<>")
    End Sub
    'SmallerEquals
    Private Sub tsSmallerEquals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsSmallerEquals.Click
        AddTextToFunction("<=")
    End Sub
    'GreaterEquals
    Private Sub tsGreaterEquals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsGreaterEquals.Click
        AddTextToFunction(">=")
    End Sub
    'Not
    Private Sub tsNot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsNot.Click
        ' Function buttons insert the opening call and a placeholder tail. The caret stops inside
        ' the parentheses, e.g. after "IF( ", ready for the first argument.
        AddTextToFunction("NOT(", " )")
    End Sub
    'And
    Private Sub tsAnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsAnd.Click
        AddTextToFunction("AND(", "  ,  )")
    End Sub
    'Or
    Private Sub tsOr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsOr.Click
        AddTextToFunction("OR(", "  ,  )")
    End Sub
    'If
    Private Sub tsIf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsIf.Click
        AddTextToFunction("IF(", "  ,  ,  )")
    End Sub

#End Region

#Region "Option Selections"

    Private Sub tsClearRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsClearRule.Click
        ' Clearing raises TextChanged, so the formula "=" alone is evaluated and the result label
        ' refreshes.
        txtFormulaResult.Text = String.Empty
    End Sub

    Private Sub tsIncreaseTextSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsIncreaseTextSize.Click

        ' Grows in steps of 4 while the size is at most 50, so the largest size reached is 54 when
        ' starting from an even size.
        If txtFormulaResult.Font.Size <= 50 Then
            txtFormulaResult.Font = New Font(txtFormulaResult.Font.Name, txtFormulaResult.Font.Size + 4)
        End If

    End Sub

    Private Sub tsDecreaseTextSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsDecreaseTextSize.Click
        ' Shrinks in steps of 4 while the size is at least 8, so it cannot go below 4.
        If txtFormulaResult.Font.Size >= 8 Then
            txtFormulaResult.Font = New Font(txtFormulaResult.Font.Name, txtFormulaResult.Font.Size - 4)
        End If
    End Sub

#End Region

#Region "QuickText"

    Private Sub tsQuick_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsModify.Click
        Dim frmQuick As New QuickText

        ' The editor works on one string, with the stored entries joined by CRLF.
        frmQuick.QText = String.Join(vbCrLf, Settings.CurrentInstance.General.QuickText)
        Dim res As System.Windows.Forms.DialogResult
        res = frmQuick.ShowDialog
        If res = System.Windows.Forms.DialogResult.OK Then
            ' Only on OK are the settings replaced, with the edited text split at each carriage
            ' return, and the menu is then rebuilt from them.
            Settings.CurrentInstance.General.QuickText = frmQuick.QText.Split(vbCr)
            PopulateQuickText()
        End If

    End Sub

    Public Sub PopulateQuickText()
        Dim ToolItem As System.Windows.Forms.ToolStripItem

        ' The drop-down is cleared and the designer items are added back in a fixed order: the
        ' modify item and its separator at the top, one item per stored entry, then the trailing
        ' separator.
        tsQuickText.DropDownItems.Clear()
        tsQuickText.DropDownItems.Add(tsModify)
        tsQuickText.DropDownItems.Add(tsQuickSplit)

        For Each menu As String In Settings.CurrentInstance.General.QuickText
            ToolItem = tsQuickText.DropDownItems.Add(menu)
            ' Each entry inserts its own caption into the formula when clicked.
            AddHandler ToolItem.Click, AddressOf QuickText_AddRequest
        Next
        tsQuickText.DropDownItems.Add(tsRecentSplit)

    End Sub

    Public Sub PopulateInputs()
        Dim vtaskinputs() As XpressInput
        Dim ToolItem As System.Windows.Forms.ToolStripItem

        tsInputs.DropDownItems.Clear()

        ' The inputs come from the engine group for the task pane's project model, and the menu is
        ' rebuilt from scratch each time.
        vtaskinputs = mTaskPane.Engine.Group(mTaskPane.ProjectModel).GetInputs(True)

        For i = 0 To vtaskinputs.Length - 1
            With vtaskinputs(i)
                ' Spaces are stripped from the caption because that caption is exactly the text
                ' QuickText_AddRequest inserts into the formula.
                ToolItem = tsInputs.DropDownItems.Add(.InputName.Replace(" ", ""))
                ' Input types not listed here get an item with no icon.
                Select Case .InputType
                    Case XpressInputTypes.Text_Box
                        ToolItem.Image = My.Resources.TextBoxPlain16
                    Case XpressInputTypes.Numeric_Text_Box
                        ToolItem.Image = My.Resources.NumericTextBoxPlain16
                    Case XpressInputTypes.Drop_Down
                        ToolItem.Image = My.Resources.ComboBoxPlain16
                    Case XpressInputTypes.Check_Box
                        ToolItem.Image = My.Resources.CheckBoxPlain16
                    Case XpressInputTypes.Spin_Button
                        ToolItem.Image = My.Resources.SpinButtonPlain16
                End Select
            End With
            AddHandler ToolItem.Click, AddressOf QuickText_AddRequest
        Next

    End Sub

    Private Sub QuickText_AddRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Shared by quick-text and input items: whatever caption the clicked item shows is
        ' inserted at the caret.
        AddTextToFunction(DirectCast(sender, System.Windows.Forms.ToolStripItem).Text)
    End Sub

#End Region

#Region " Rule Result  "

    Private Sub txtFormulaResult_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFormulaResult.KeyDown
        ' Ctrl+Enter accepts the dialog. The key press is suppressed so the Enter does not also
        ' reach the text box.
        If e.KeyCode = Keys.Enter AndAlso e.Control Then
            e.SuppressKeyPress = True
            AcceptAndClose()
        End If
    End Sub

    Private Sub txtFormulaResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFormulaResult.TextChanged
        SetRuleResult()
    End Sub

    Private Sub SetRuleResult()

        Dim lFormula As String

        lFormula = txtFormulaResult.Text

        ' Uses the same "=" prefixing and "==" collapsing as the Rule getter, but without
        ' trimming, so the evaluated text can differ from Rule only by surrounding spaces.
        lFormula = ("=" & lFormula)
        lFormula = lFormula.Replace("==", "=")

        Dim lValid As Boolean
        ' The engine reports through lValid whether the formula evaluated, and that flag picks the
        ' box colour below.
        lblResult.Text = String.Format(Strings.ctlRulesBuilder_lblResult_Text, mTaskPane.Engine.CalculationEngine.Calculate(lFormula, lValid, Strings.InvalidFormula))

        ' White marks a valid formula and salmon an invalid one, so errors show while the user
        ' types.
        If lValid Then
            txtFormulaResult.BackColor = Color.White
        Else
            txtFormulaResult.BackColor = Color.Salmon
        End If

    End Sub

#End Region

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Me.AcceptAndClose()
    End Sub

    Private Sub AcceptAndClose()
        ' DialogResult is set before Close so the caller of ShowDialog sees OK. The OK button and
        ' Ctrl+Enter both come through here.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        ' Closes without setting DialogResult in this handler.
        Me.Close()
    End Sub

    Private Sub tsHelp_Click(sender As Object, e As System.EventArgs) Handles tsHelp.Click
        ' Opens the task pane's help at the rule builder topic.
        mTaskPane.ShowContextualHelp(HelpTopicId.IDD_QUADEFEN_RULE_BUILDER)
    End Sub
End Class
