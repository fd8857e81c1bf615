' Edits the definition of one input item as a wizard step: the user names it, picks one of five
' input types from a localized combo box, and fills in the settings that type uses, such as the
' required flag, a numeric range, an increment or an option list. Choosing a type sets ViewMode,
' whose setter shows the matching fields, moves the bottom panel and re-validates. Each text
' change runs FormHasErrors, which marks bad fields and enables or disables the Create button.
' When the controller requests the next step, the handler cancels the wizard's own move, builds an
' XpressInput and either adds it or updates the item named in mOriginalName through the task pane,
' then returns to the inputs list. Both Initialize methods must run before any key or button
' handler, because those handlers use mController and mTaskPane.
Imports System.Globalization
Imports System.ComponentModel

Friend Class FormAddInputPage
    Implements IWizardStep(Of FormAddInputPage), IRequiresTaskPane

    ''' <summary>
    ''' Declared WithEvents so that assigning it in Initialize attaches
    ''' mController_NextStepRequested to the controller's NextStepRequested event.
    ''' </summary>
    Private WithEvents mController As WizardStepController(Of FormAddInputPage)

#Region "Declarations"
    ''' <summary>
    ''' Current layout, read by FormHasErrors to decide which range or option checks apply; it is
    ''' changed only through the ViewMode property, so the layout is always reapplied.
    ''' </summary>
    Private mViewMode As ViewModes
    ''' <summary>
    ''' True after EditExisting and false after ClearForm; ApplyChanges uses it to choose between
    ''' adding and updating.
    ''' </summary>
    Private mEditMode As Boolean
    ''' <summary>
    ''' Passed, together with mOrder, to the XpressInput constructor in both InputControl and
    ''' ApplyChanges.
    ''' </summary>
    Private mAssemblyName As String
    Private mOrder As Integer
    Private mHasErrors As Boolean
    ''' <summary>
    ''' Name the item had when editing began, so UpdateFormControl can still find an item the user
    ''' has renamed.
    ''' </summary>
    Private mOriginalName As String
    Private mFirstControl As Boolean = True
    Private mTaskPane As SWTaskPane

#End Region


    ''' <summary>
    ''' Storing the controller here is what wires up the NextStepRequested handler, because the
    ''' field is declared WithEvents.
    ''' </summary>
    Sub Initialize(controller As WizardStepController(Of FormAddInputPage)) Implements IWizardStep(Of FormAddInputPage).Initialize
        mController = controller
    End Sub

    ''' <summary>
    ''' The task pane is later used to add or update inputs and to go back to the inputs list.
    ''' </summary>
    Public Sub IRequiresTaskPane_Initialize(taskPane As SWTaskPane) Implements IRequiresTaskPane.Initialize
        mTaskPane = taskPane
    End Sub

#Region "Events"
    Public Event Cancel()
    Public Event SelectionChanged()
    Public Property AssemblyName() As String
        Get
            Return mAssemblyName
        End Get
        Set(ByVal value As String)
            mAssemblyName = value
        End Set
    End Property

    Public Property Order() As Integer
        Get
            Return mOrder
        End Get
        Set(ByVal value As Integer)
            mOrder = value
        End Set
    End Property

    Public ReadOnly Property EditMode() As Boolean
        Get
            Return mEditMode
        End Get
    End Property

    'Clears the form values and sets it to view item
    Public Sub ClearForm()
        mEditMode = False
        txtItemName.Text = String.Empty
        btnCreate.Text = Strings.Create
        ' The type list is rebuilt on every call, so calling ClearForm more than once does not
        ' duplicate entries.
        cboItemType.Items.Clear()
        cboItemType.Items.Add(Strings.InputType_TextBox)
        cboItemType.Items.Add(Strings.InputType_NumericTextBox)
        cboItemType.Items.Add(Strings.InputType_DropDown)
        cboItemType.Items.Add(Strings.InputType_SpinButton)
        cboItemType.Items.Add(Strings.InputType_CheckBox)
        cboItemType.Text = Strings.InputType_TextBox
        ' New items default to required.
        chkItemRequired.Checked = True
        txtItemMinimumValue.Text = String.Empty
        txtItemMaximumValue.Text = String.Empty
        txtItemIncrement.Text = String.Empty
        txtItemOptions.Text = String.Empty
        txtItemName.Focus()
    End Sub

    Public Sub FocusName()
        txtItemName.Focus()
    End Sub

    'Converts the form to Edit Mode. The name of the input is stored in the mOriginalName, allowing the insert functions to pick up the changes
    Public Sub EditExisting(ByVal XpressControl As XpressInput)
        mEditMode = True
        ' Kept apart from txtItemName so the edit can be applied to the old name even after the
        ' text box changes.
        mOriginalName = XpressControl.InputName
        txtItemName.Text = XpressControl.InputName
        btnCreate.Text = Strings.ctlCaptureModel_FeatsDimsAddButton_Update
        cboItemType.Text = LocalizationHelper.GetInputLocalizedFromEnum(XpressControl.InputType)
        ' The layout is set directly from the stored type, so the visible fields match the item
        ' being edited.
        Select Case XpressControl.InputType
            Case XpressInputTypes.Text_Box
                Me.ViewMode = ViewModes.TextBox
            Case XpressInputTypes.Numeric_Text_Box
                Me.ViewMode = ViewModes.NumericTextBox
            Case XpressInputTypes.Spin_Button
                Me.ViewMode = ViewModes.SpinButton
            Case XpressInputTypes.Drop_Down
                Me.ViewMode = ViewModes.DropDown
            Case XpressInputTypes.Check_Box
                Me.ViewMode = ViewModes.CheckBox
        End Select
        ' Required is stored as text, and CBool turns "True" or "False" back into the check box
        ' state.
        chkItemRequired.Checked = CBool(XpressControl.Required)
        txtItemMinimumValue.Text = XpressControl.MinimumValue.ToString
        txtItemMaximumValue.Text = XpressControl.MaximumValue.ToString
        txtItemIncrement.Text = XpressControl.Increment.ToString
        ' List data is stored pipe-separated; each entry becomes one line of the options box, the
        ' reverse of the join done when the item is built.
        txtItemOptions.Text = XpressControl.ListData.Replace("|", Environment.NewLine)
    End Sub

    Public Property FirstControl() As Boolean
        Get
            Return mFirstControl

        End Get
        Set(ByVal value As Boolean)
            mFirstControl = value
        End Set
    End Property
    'Converts the form data into an XpressInput object
    Public ReadOnly Property InputControl() As XpressInput
        Get
            ' Builds a new object on each read and does no validation; blank or unparsable numbers
            ' come out as 0 through ConvertToDouble.
            Dim XpressControl As New XpressInput(mAssemblyName, txtItemName.Text, mOrder)
            XpressControl.InputType = LocalizationHelper.GetInputEnumFromLocalized(cboItemType.Text)
            XpressControl.Required = chkItemRequired.Checked.ToString
            XpressControl.MinimumValue = ConvertToDouble(txtItemMinimumValue.Text)
            XpressControl.MaximumValue = ConvertToDouble(txtItemMaximumValue.Text)
            XpressControl.Increment = ConvertToDouble(txtItemIncrement.Text)
            ' Each line becomes one pipe-separated entry; for example "Red", "Blue" on two lines
            ' gives "Red|Blue".
            XpressControl.ListData = ((txtItemOptions.Text).Replace(vbCrLf, "|"))
            InputControl = XpressControl
        End Get
    End Property

    Public ReadOnly Property OriginalName() As String
        Get
            ' ClearForm does not reset this field, so it keeps the name from the last EditExisting
            ' call until the next one.
            OriginalName = mOriginalName
        End Get
    End Property
#End Region

#Region "View Modes"
    ''' <summary>
    ''' NewItem shows none of the type-specific fields and leaves the bottom panel in its default
    ''' row.
    ''' </summary>
    Enum ViewModes As Integer
        NewItem
        TextBox
        NumericTextBox
        DropDown
        SpinButton
        CheckBox
    End Enum

    Public Property ViewMode() As ViewModes
        Get
            ViewMode = mViewMode
        End Get
        Set(ByVal value As ViewModes)
            ' The setter reapplies the layout even when the value has not changed.
            mViewMode = value
            SetViewMode()
        End Set
    End Property
    'Handles the actions for each view state
    Private Sub SetViewMode()
        ' Everything type-specific is hidden first, so each case below only has to turn on the
        ' fields it uses.
        lblRequired.Visible = False
        chkItemRequired.Visible = False
        lblMinimum.Visible = False
        txtItemMinimumValue.Visible = False
        lblMaximum.Visible = False
        txtItemMaximumValue.Visible = False
        lblIncrement.Visible = False
        txtItemIncrement.Visible = False
        lblOptions.Visible = False
        txtItemOptions.Visible = False
        ' Row 14 is the default; TextBox moves the panel to row 6, NumericTextBox and SpinButton
        ' to row 12 and CheckBox to row 4, while DropDown and NewItem keep row 14.
        TableLayoutPanel1.SetRow(bottomPanel, 14)

        Select Case mViewMode
            Case ViewModes.TextBox
                lblRequired.Visible = True
                chkItemRequired.Visible = True
                TableLayoutPanel1.SetRow(bottomPanel, 6)

            Case ViewModes.NumericTextBox
                lblRequired.Visible = True
                chkItemRequired.Visible = True
                lblMinimum.Visible = True
                txtItemMinimumValue.Visible = True
                lblMaximum.Visible = True
                txtItemMaximumValue.Visible = True
                lblMaximum.SendToBack()
                lblMinimum.SendToBack()
                lblRequired.SendToBack()
                txtItemMaximumValue.SendToBack()
                txtItemMinimumValue.SendToBack()
                chkItemRequired.SendToBack()
                TableLayoutPanel1.SetRow(bottomPanel, 12)
            Case ViewModes.DropDown
                lblRequired.Visible = True
                chkItemRequired.Visible = True
                lblOptions.Visible = True
                txtItemOptions.Visible = True
                lblRequired.SendToBack()
                chkItemRequired.SendToBack()
            Case ViewModes.CheckBox
                TableLayoutPanel1.SetRow(bottomPanel, 4)

            Case ViewModes.SpinButton
                lblMinimum.Visible = True
                txtItemMinimumValue.Visible = True
                lblMaximum.Visible = True
                txtItemMaximumValue.Visible = True
                lblIncrement.Visible = True
                txtItemIncrement.Visible = True
                lblIncrement.SendToBack()
                lblMaximum.SendToBack()
                lblMinimum.SendToBack()
                txtItemIncrement.SendToBack()
                txtItemMaximumValue.SendToBack()
                txtItemMinimumValue.SendToBack()
                TableLayoutPanel1.SetRow(bottomPanel, 12)
            Case ViewModes.NewItem
        End Select
        ' Validation depends on the view mode, so the Create button state is refreshed after every
        ' layout change.
        btnCreate.Enabled = Not FormHasErrors()
    End Sub


    Private Sub cboItemType_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboItemType.SelectedValueChanged
        ' The layout is switched before listeners are told that the selection changed.
        SetInputType()
        RaiseEvent SelectionChanged()
    End Sub
    'Sets the View mode from the selected input type
    Private Sub SetInputType()
        ' Compares against the same localized strings ClearForm adds; text that matches none of
        ' the five leaves ViewMode unchanged.
        Select Case cboItemType.Text
            Case Strings.InputType_TextBox
                Me.ViewMode = ViewModes.TextBox
            Case Strings.InputType_NumericTextBox
                Me.ViewMode = ViewModes.NumericTextBox
            Case Strings.InputType_SpinButton
                Me.ViewMode = ViewModes.SpinButton
            Case Strings.InputType_DropDown
                Me.ViewMode = ViewModes.DropDown
            Case Strings.InputType_CheckBox
                Me.ViewMode = ViewModes.CheckBox
        End Select
    End Sub
#End Region

#Region "Error handling"
    ''' <summary>
    ''' A non-empty message shows the icon, widens the right margin to 27 to make room for it, tints
    ''' the control Linen and adds it to the errors list; an empty or Nothing message clears the
    ''' icon and restores a margin of 3 and a white background.
    ''' </summary>
    Private Sub SetError(ctrl As Control, message As String, errors As List(Of Control))
        Me.Errors.SetError(ctrl, message)
        Me.Errors.SetIconPadding(ctrl, 3)
        If TypeOf (ctrl) Is RichTextBox Then
            ' Multi-line rich text boxes get the icon at the top right instead of the default
            ' placement.
            Me.Errors.SetIconAlignment(ctrl, ErrorIconAlignment.TopRight)
        End If
        If Not String.IsNullOrEmpty(message) Then
            ctrl.Margin = New Padding(3, 3, 27, 3)
            ctrl.BackColor = Color.Linen
            errors.Add(ctrl)
        Else
            ctrl.Margin = New Padding(3)
            ctrl.BackColor = Color.White
        End If
    End Sub

    Private Sub SetError(ctrl As Control, valid As Boolean, errors As List(Of Control))
        ' Maps a validity flag onto the message overload: valid passes Nothing, which clears the
        ' mark, and invalid passes the generic input error message.
        SetError(ctrl, If(valid, Nothing, Strings.ctlFormAddInput_ErrorMessage), errors)
    End Sub
    'Checks the form is valid, returns true if there are errors
    Public Function FormHasErrors() As Boolean
        Dim result = New List(Of Control)()
        If txtItemName.Text.Length < 2 Then
            ' Names of two or more characters go to ValidInput, and any failure there is shown
            ' with the already-exists message.
            SetError(txtItemName, Strings.ctlForm_InputTooShort, result)
        Else
            SetError(txtItemName,
                     If(ValidInput(txtItemName.Text), Nothing, Strings.ctlForm_InputAlreadyExists),
                     result)
        End If
        Select Case ViewMode
            Case ViewModes.NumericTextBox
                ' Both fields share one result; for example, min 5 and max 5 marks both as
                ' invalid, while a blank min (read as 0) with max 10 passes.
                Dim isRangeValid As Boolean = ConvertToDouble(txtItemMinimumValue.Text) < ConvertToDouble(txtItemMaximumValue.Text)
                Me.SetError(txtItemMinimumValue, isRangeValid, result)
                Me.SetError(txtItemMaximumValue, isRangeValid, result)
            Case ViewModes.SpinButton
                txtItemIncrement.BackColor = Color.White
                txtItemMinimumValue.BackColor = Color.White
                txtItemMaximumValue.BackColor = Color.White
                ' Both fields parse as 0 when blank or unparsable, so min must be strictly below
                ' max; equal values mark both fields invalid.
                Dim isRangeValid As Boolean = ConvertToDouble(txtItemMinimumValue.Text) < ConvertToDouble(txtItemMaximumValue.Text)
                ' Unlike the numeric text box, a spin button also needs both fields to be filled
                ' in, even when the range compares correctly.
                Me.SetError(txtItemMinimumValue, isRangeValid AndAlso Not String.IsNullOrEmpty(txtItemMinimumValue.Text.Trim), result)
                Me.SetError(txtItemMaximumValue, isRangeValid AndAlso Not String.IsNullOrEmpty(txtItemMaximumValue.Text.Trim), result)
                ' The increment must be above 0, non-blank and no larger than the range; with min
                ' 0 and max 10, an increment of 2.5 passes and 12 fails.
                Me.SetError(txtItemIncrement,
                            ConvertToDouble(txtItemIncrement.Text) > 0 AndAlso Not String.IsNullOrEmpty(txtItemIncrement.Text.Trim) AndAlso ((ConvertToDouble(txtItemMaximumValue.Text) - ConvertToDouble(txtItemMinimumValue.Text)) >= ConvertToDouble(txtItemIncrement.Text)), result)
            Case ViewModes.DropDown
                ' The whole options text, line breaks included, must be non-blank and under 255
                ' characters.
                Me.SetError(txtItemOptions, Not String.IsNullOrEmpty(txtItemOptions.Text.Trim) AndAlso txtItemOptions.Text.Length < 255, result)
            Case Else
        End Select
        ' TextBox and CheckBox modes only check the name.
        Return result.Count > 0
    End Function

    Private Sub ValidateForm()
        btnCreate.Enabled = Not FormHasErrors()
    End Sub
#End Region

    ''' <summary>
    ''' Returns True when the name has the form of a spreadsheet cell reference: column letters
    ''' followed by row digits. The column is built in base 26 and the row in base 10; for example
    ''' "AB12" gives column 1*26+2=28 and row 12, so it counts as a reference, while "Width" has no
    ''' digits, leaves the row at 0 and returns False.
    ''' </summary>
    Private Function IsA1Reference(name As String) As Boolean
        'The numbers we will find.
        Dim columnNumber As Integer
        Dim rowNumber As Integer
        If name Is Nothing Then
            Return False
        End If
        If name.Length = 0 Then
            Return False
        End If
        ' Reads the first character's code point; a first character that is not a letter fails
        ' straight away.
        Dim c As Integer = CType(name(0), IConvertible).ToInt32(Nothing)
        'Handle Column Character(s).
        If c >= AscW("A"c) AndAlso c <= AscW("["c) Then
            columnNumber += c - AscW("A"c) + 1
        ElseIf c >= AscW("a"c) AndAlso c <= AscW("z"c) Then
            columnNumber += c - AscW("a"c) + 1
        Else
            Return False
        End If
        ' i is declared outside the loops so the row loop starts at the first digit; if no digit
        ' is found, i ends at the name's length and the row loop does not run.
        Dim i As Integer
        Try
            For i = 1 To name.Length - 1
                c = CType(name(i), IConvertible).ToInt32(Nothing)

                'Check for another column character.
                If c >= AscW("A"c) AndAlso c <= AscW("["c) Then
                    columnNumber *= 26
                    columnNumber += c - AscW("A"c) + 1
                ElseIf c >= AscW("a"c) AndAlso c <= AscW("z"c) Then
                    columnNumber *= 26
                    columnNumber += c - AscW("a"c) + 1
                ElseIf c >= AscW("0"c) AndAlso c <= AscW("9"c) Then
                    'We hit a number.  Stop our column processing and move to row processing.
                    Exit For
                Else
                    'Neither a column nor row character.  Can't be "A1".
                    Return False
                End If
            Next

            'Handle Row Digits.
            For i = i To name.Length - 1
                c = CType(name(i), IConvertible).ToInt32(Nothing)

                'Make sure we have no more column characters.
                If c >= AscW("A"c) AndAlso c <= AscW("["c) Then
                    Return False
                ElseIf c >= AscW("a"c) AndAlso c <= AscW("z"c) Then
                    Return False
                ElseIf c >= AscW("0"c) AndAlso c <= AscW("9"c) Then
                    'Process the row number.
                    rowNumber *= 10
                    rowNumber += c - AscW("0"c)
                Else
                    'Not a digit.
                    Return False
                End If
            Next
        Catch ex1 As OverflowException
            'Value larger than an integer.
            Return False
        End Try
        'Must contain a value between 1 and MaxValue for both the column and the row.
        'If they are zero or less, we didn't find them.
        If columnNumber < 1 OrElse rowNumber < 1 Then
            Return False
        Else
            'Check to make sure we haven't gone off the bounds of the card.
            If columnNumber > 256 OrElse rowNumber > 65536 Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Accepts names of 2 to 50 characters that contain only letters, digits and spaces, start with
    ''' a letter and are not a cell reference. For example, "Width 2" passes, while "2Width" and
    ''' "AB12" fail.
    ''' </summary>
    Private Function ValidInput(ByVal InputName As String) As Boolean
        Dim ch As Char
        Dim i As Integer

        'check for valid length
        If InputName.Length > 50 Then Return False
        If InputName.Length < 2 Then Return False
        'check for invalid characters
        For i = 0 To InputName.Length - 1
            ch = InputName.Chars(i)
            If Char.IsLetterOrDigit(ch) = False And CStr(ch) <> Chr(32) Then
                Return False
            End If
        Next

        'check for blank entry or leading numeric
        If InputName.Trim = "" OrElse Char.IsLetter(InputName.Chars(0)) = False Then
            Return False
        End If

        'check A1 reference
        If IsA1Reference(InputName.Trim) Then
            Return False
        End If
        'if no failures
        Return True
    End Function
    ''' <summary>
    ''' Parses with the current UI culture's number format; NumberStyles.Number allows a leading
    ''' sign, a decimal point, group separators and surrounding white space. A blank string returns
    ''' False.
    ''' </summary>
    Public Function ConvertToDouble(ByVal stringValue As String, ByRef value As Double) As Boolean
        If Double.TryParse(stringValue, NumberStyles.Number,
                           CultureInfo.CurrentUICulture.NumberFormat,
                           value) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Blank and unparsable text both come out as 0, which the range checks in FormHasErrors rely
    ''' on.
    ''' </summary>
    Public Function ConvertToDouble(ByVal stringValue As String) As Double
        Dim output As Double
        If ConvertToDouble(stringValue, output) Then
            Return output
        Else
            Return 0
        End If
    End Function

    Private Sub txtItemName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtItemName.KeyPress
        ' Lets through the same characters ValidInput accepts, plus backspace; text that does not
        ' arrive through KeyPress is still checked by FormHasErrors.
        If Not (Char.IsLetterOrDigit(e.KeyChar) Or e.KeyChar = ChrW(Keys.Back) Or e.KeyChar = " "c) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtItemName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtItemName.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter does what Create does: the controller's handler saves once and returns to the list.
                mController.NotifyNextStepRequested()
            ' Escape only raises Cancel; the Cancel button instead returns to the inputs list
            ' directly.
            Case Keys.Escape
                RaiseEvent Cancel()
        End Select
        ' Runs after every key, including Enter and Escape.
        ValidateForm()
    End Sub

    Private Sub txtItemIncrement_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtItemIncrement.KeyPress
        Dim keyPressed As Char
        keyPressed = e.KeyChar
        'verify number or backspace or "."
        If (keyPressed < "0"c OrElse keyPressed > "9"c) AndAlso keyPressed <> "."c AndAlso keyPressed <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
        ' KeyPress fires before the character is inserted, so this sees the old text; the
        ' TextChanged handler then validates the new text.
        ValidateForm()
    End Sub

    Private Sub txtItemMaximumValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtItemMaximumValue.KeyPress
        Dim keyPressed As Char
        keyPressed = e.KeyChar
        'verify number or backspace or "-"
        If (keyPressed < "0"c OrElse keyPressed > "9"c) AndAlso keyPressed <> "-"c AndAlso keyPressed <> "."c AndAlso keyPressed <> ChrW(Keys.Back) AndAlso
            keyPressed <> "+"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtItemMinimumValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtItemMinimumValue.KeyPress
        Dim keyPressed As Char
        keyPressed = e.KeyChar
        'verify number or backspace or "-"
        If (keyPressed < "0"c OrElse keyPressed > "9"c) AndAlso keyPressed <> "-"c AndAlso keyPressed <> "."c AndAlso keyPressed <> ChrW(Keys.Back) AndAlso
            keyPressed <> "+"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtItemMinimumValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtItemMinimumValue.TextChanged
        ValidateForm()
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub txtItemMaximumValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtItemMaximumValue.TextChanged
        ValidateForm()
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub txtItemIncrement_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtItemIncrement.TextChanged
        ValidateForm()
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub btnCreate_Click(sender As Object, e As EventArgs) Handles btnCreate.Click
        ' Create asks the wizard to move on instead of saving here.
        mTaskPane.Wizard.MoveNext()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Returns to the inputs list without saving anything.
        mTaskPane.mListInputsStep.Activate(True)
    End Sub

    Private Sub txtItemName_TextChanged(sender As Object, e As EventArgs) Handles txtItemName.TextChanged
        ValidateForm()
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub txtItemOptions_TextChanged(sender As Object, e As EventArgs) Handles txtItemOptions.TextChanged
        ValidateForm()
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub mController_NextStepRequested(sender As Object, e As CancelEventArgs) Handles mController.NextStepRequested
        ' The wizard is always stopped from advancing by itself; this handler goes back to the
        ' list only when ApplyChanges succeeds, and otherwise the form stays open with its error
        ' marks.
        e.Cancel = True
        If ApplyChanges() Then
            mTaskPane.mListInputsStep.Activate(True)
        End If
    End Sub

    ''' <summary>
    ''' Validates again, builds the item from the fields as InputControl does but splits options on
    ''' Environment.NewLine, and returns the task pane's add or update result; it returns False
    ''' without calling the task pane when the form has errors.
    ''' </summary>
    Private Function ApplyChanges() As Boolean
        If FormHasErrors() = False Then
            Dim XpressControl As New XpressInput(mAssemblyName, txtItemName.Text, mOrder)
            XpressControl.InputType = LocalizationHelper.GetInputEnumFromLocalized(cboItemType.Text)
            XpressControl.Required = chkItemRequired.Checked.ToString
            XpressControl.MinimumValue = ConvertToDouble(txtItemMinimumValue.Text)
            XpressControl.MaximumValue = ConvertToDouble(txtItemMaximumValue.Text)
            XpressControl.Increment = ConvertToDouble(txtItemIncrement.Text)
            XpressControl.ListData = ((txtItemOptions.Text).Replace(Environment.NewLine, "|"))
            If mEditMode = False Then
                Return mTaskPane.AddFormControl(XpressControl)
            Else
                Return mTaskPane.UpdateFormControl(XpressControl, mOriginalName)
            End If
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property IsValid() As Boolean Implements IWizardStep(Of FormAddInputPage).IsValid
        Get
            Dim hasError = FormHasErrors()
            ' Reading this property also updates the Create button as a side effect.
            btnCreate.Enabled = Not hasError
            Return Not hasError
        End Get
    End Property

End Class
