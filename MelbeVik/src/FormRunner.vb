Public Class FormRunner

#Region "Events"
    Public Event Cancel As CancelEventHandler
    Public Event ApplySelected As ApplySelectedEventHandler
    Public Event CloneCreated As CloneCreatedEventHandler
    Public Event DataChanged As DataChangedEventHandler
#End Region

#Region "Memebers"
    Private InnerPanelHeight As Long
    Private mProjectName As String
    Private ExcelInputRow As Integer
    Private ExcelOutputRow As Integer
    Private TopLevelPart As PartInformation.DrivePart
    Private mTestMode As Boolean = False
    Private mTaskPane As SWTaskPane
    Private boolCancelledInProgress As Boolean = False
    Private boolCurrentlyGenerating As Boolean = False
    ''' <summary>
    ''' Starts at Default, so AddRow called directly before any LoadSpecification fills inputs with
    ''' their default values.
    ''' </summary>
    Dim MyLoadOption As LoadOptions = LoadOptions.Default
#End Region

#Region "Structures and Enumerators"
    Public Enum LoadOptions As Integer
        Blank = 0
        [Default] = 1
        Last = 2
    End Enum
    ' Conveners Serve As A Result Arguemnt To The Event If Created Ok
    Public Structure SingleResult
        Dim FieldName As String
        Dim Value As String
    End Structure
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Constructor 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Cache the original Set defaults string. (because we now modify it!)
        mStringSetDefaults = btnRun.Text

    End Sub


#End Region

#Region "Public Properties"

    Public Property TestMode() As Boolean
        Get
            Return mTestMode
        End Get
        Set(ByVal value As Boolean)

            'Set Flag
            mTestMode = value

            'Set buttons
            btnRun.Visible = Not value
            btnClear.Visible = Not value
            btnDefaults.Visible = Not value
            btnLastValues.Visible = Not value
            btnCancel.Visible = Not value

            ' In test mode the card sits flush at 0,0 with no margin, and Run shows the text
            ' cached in the constructor.
            If value Then
                Panel8.Location = New Point(0, 0)
                Panel7.Margin = Padding.Empty
                btnRun.Text = mStringSetDefaults
            Else
                Panel8.Location = New Point(5, 5)
                Panel7.Margin = New Padding(3, 3, 3, 3)
                btnRun.Text = Strings.Create
            End If

            'Set Form
            pnlShadow.Location = New Point(Panel8.Location.X + 3, Panel8.Location.Y + 3)

        End Set
    End Property

    Public Property ProjectName() As String
        Get
            Return mProjectName
        End Get
        Set(ByVal Value As String)
            'Set title at the top
            mProjectName = Value
            ' The title is hidden for both Nothing and an empty name.
            lblProjectTitle.Visible = (Not String.IsNullOrEmpty(mProjectName))
            If Not String.IsNullOrEmpty(mProjectName) Then
                lblProjectTitle.Text = mProjectName
            End If
        End Set
    End Property

    Public Property TaskPane() As SWTaskPane
        Get
            Return mTaskPane
        End Get
        Set(ByVal Value As SWTaskPane)
            mTaskPane = Value
        End Set
    End Property

    ''' <summary>
    ''' Label controls are skipped by the type test. The property is True as soon as one required
    ''' input has ResultOK False.
    ''' </summary>
    Public ReadOnly Property HasErrors() As Boolean
        Get

            'Get controls that are also inputcontrols and required
            Dim ctlRequired = From aControl In pnlInputContainer.Controls.Cast(Of Object)() _
                Where TypeOf aControl Is InputControl _
                 Select e = New With {aControl, .native = DirectCast(aControl, InputControl)} _
                       Where e.native.Required AndAlso Not e.native.ResultOK

            'Return true if any controls were found
            Return ctlRequired.FirstOrDefault IsNot Nothing

        End Get
    End Property

#End Region

#Region "Public Functions"

    Public Sub ClearAllControls()

        Try
            ' We remove everything except the label that displays the project name
            For n As Integer = pnlInputContainer.Controls.Count - 1 To 0 Step -1
                If lblProjectTitle IsNot pnlInputContainer.Controls(n) Then
                    pnlInputContainer.Controls(n).Dispose()
                End If
            Next
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Used in continuous mode to add inputs dynamically
    ''' </summary>
    ''' <param name="nameToAdd"></param>
    ''' <param name="InputType"></param>
    ''' <param name="Required"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddRow(ByVal nameToAdd As String, ByVal InputType As XpressInputTypes, ByVal Required As Boolean, _
        ByVal ListData As String, ByVal Min As Double, ByVal Max As Double, ByVal Increment As Double _
        , ByVal TabOrder As Integer, ByVal DefaultValue As String, ByVal CurrentValue As String) As InputControl

        Dim toolTIP As New ToolTip
        Dim newInput As InputControl
        Dim newLabel As Label
        Dim toolText As String = String.Empty

        ' Set up the ToolTip text for the object.
        toolTIP.InitialDelay = 1
        toolTIP.ReshowDelay = 3

        'Create New Input
        newInput = New InputControl
        newInput.Dock = DockStyle.Top
        newInput.InputName = nameToAdd
        newInput.Required = Required
        newInput.ListData = ListData
        newInput.InputType = InputType
        newInput.Margin = New System.Windows.Forms.Padding(3, 3, 3, 8)

        'Set ToolText for new input
        Select Case InputType

            Case XpressInputTypes.Check_Box
                toolText = String.Format(Strings.ctlInputControl_InputTypes_CheckBox_Tooltip, nameToAdd)

            Case XpressInputTypes.Drop_Down
                toolText = String.Format(Strings.ctlInputControl_InputTypes_DropDown_Tooltip, nameToAdd)

            Case XpressInputTypes.Spin_Button
                toolText = String.Format(Strings.ctlInputControl_InputTypes_SpinButton_Tooltip, nameToAdd, Min, Max, Increment)

            Case XpressInputTypes.Text_Box
                toolText = String.Format(Strings.ctlInputControl_InputTypes_TextBox_Tooltip, nameToAdd)

            Case XpressInputTypes.Numeric_Text_Box
                ' Both limits at 0 is taken to mean no range, and the tooltip then leaves the
                ' range out.
                If Min = 0 And Max = 0 Then
                    toolText = String.Format(Strings.ctlInputControl_InputTypes_NumericTextBox_Tooltip_NoMinMax, nameToAdd)
                Else
                    toolText = String.Format(Strings.ctlInputControl_InputTypes_NumericTextBox_Tooltip, nameToAdd, Min, Max)
                End If

        End Select

        'Set Tooltip for new input
        newInput.InputToolTipText = toolText

        'Set min and max
        If Max >= Min Then
            newInput.Min = Min
            newInput.Max = Max
        Else
            newInput.Min = Max
            newInput.Max = Min
        End If

        'Set Increment
        newInput.Increment = Increment

        ' Set the taborder to preserve the order based on the ordinal field of the Inputs DB table
        newInput.TabIndex = TabOrder


        Select Case MyLoadOption
            Case LoadOptions.Blank
                newInput.CurrentValue = ""
            Case LoadOptions.Default
                newInput.CurrentValue = DefaultValue
            Case LoadOptions.Last
                newInput.CurrentValue = CurrentValue
        End Select

        pnlInputContainer.Controls.Add(newInput)
        ' The handler is attached only after CurrentValue is set, so loading a row raises no
        ' DataChanged. LoadSpecification raises it once at the end.
        AddHandler newInput.DataChanged, AddressOf NewInputControl_DataChanged

        newLabel = New Label With {.Dock = DockStyle.Top, .Height = 13, .AutoSize = True}
        newLabel.Margin = New Padding(3)
        newLabel.Text = nameToAdd

        'Add New Label To Label Holder
        pnlInputContainer.Controls.Add(newLabel)

        Return newInput

    End Function

    Public Sub NewInputControl_DataChanged(ByVal sender As InputControl)
        OnDataChanged()
    End Sub

    Private Sub OnDataChanged()

        'Only if not running as test
        If Not TestMode Then
            ' Run is enabled only when no required input lacks a valid result. Invalid optional
            ' inputs do not disable it. In test mode the button is hidden and left alone.
            btnRun.Enabled = (Not HasErrors)
        End If

        'Raise Public event
        RaiseEvent DataChanged()

    End Sub

    ''' <summary>
    ''' Parses the Input panel and assigns an InputControl Result to the intResults array. This array is returned.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RetrieveValues() As InputControl.Results()

        Dim MyResults() As InputControl.Results = {}
        Dim ctlCurrent As InputControl

        'Iterate through controls in reverse
        For Nx As Integer = pnlInputContainer.Controls.Count - 1 To 0 Step -1

            'When input control found, get data
            If TypeOf pnlInputContainer.Controls(Nx) Is InputControl Then

                'Set temp variable to current control
                ctlCurrent = DirectCast(pnlInputContainer.Controls(Nx), InputControl)

                'Resize storage array by one
                ReDim Preserve MyResults(MyResults.Length)
                MyResults(MyResults.Length - 1) = ctlCurrent.Result

            End If

        Next

        'Convert results and load them into RetrieveValues
        RetrieveValues = MyResults

    End Function

    ''' <summary>
    ''' cancels the operation
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Cancels The Form 
        boolCancelledInProgress = True
        ' Cancel is raised only when no generation is running. During a generation only the flags
        ' change.
        If Not boolCurrentlyGenerating Then
            RaiseEvent Cancel()
        Else
            boolCurrentlyGenerating = False
        End If

    End Sub

    Public Function LoadSpecification(ByVal loadOption As LoadOptions) As Boolean
        LoadSpecification = False
        Dim TotalHeight As Integer = 0

        'assign loadoption to memeber variable so it can be seen in subs
        MyLoadOption = loadOption

        'Halt layout
        pnlInputContainer.SuspendLayout()

        'remove all controls from container
        ClearAllControls()

        'Load all Control that have been added for a specification
        Dim potentialSpecInputs() As XpressInput = mTaskPane.Engine.Group(mProjectName).GetInputs(False)
        ' Each top-docked control added later sits above the earlier ones, so the last input ends
        ' up on top and each label shows above its own input. Counting the tab order down from
        ' Length - 1 makes tabbing run from top to bottom. For example, with 3 inputs the first
        ' gets TabIndex 2 and the last gets 0.
        Dim taborder As Integer = potentialSpecInputs.Length - 1
        For Each CurrentInput As XpressInput In potentialSpecInputs
            ' Returns True only when the group has at least one input. An empty group still clears
            ' the panel and raises DataChanged, but returns False.
            LoadSpecification = True
            Dim addedInput As InputControl = Me.AddRow(CurrentInput.InputName, CurrentInput.InputType, CBool(CurrentInput.Required), CurrentInput.ListData, CurrentInput.MinimumValue, CurrentInput.MaximumValue, CurrentInput.Increment, taborder, CurrentInput.DefaultValue, CurrentInput.CurrentValue)
            taborder -= 1
            TotalHeight += addedInput.Height
        Next

        'resume layout
        pnlInputContainer.ResumeLayout()

        'Raise Data Changed Event
        OnDataChanged()

    End Function

    ''' <summary>
    ''' Set's the initial values of a part based on the users selections
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRun.Click
        BeginGeneration()
    End Sub

    Friend Sub BeginGeneration()
        ' Cleared at the start so a cancel from an earlier run does not carry over.
        boolCurrentlyGenerating = True
        boolCancelledInProgress = False
        If Not mTestMode Then

            'Validate that there are no errors
            For x As Integer = pnlInputContainer.Controls.Count - 1 To 0 Step -1
                If TypeOf pnlInputContainer.Controls(x) Is InputControl Then
                    Dim ValidInput As InputControl = CType(pnlInputContainer.Controls(x), InputControl)

                    ' Any input with a message blocks the run, required or not. Only the first one
                    ' found from the top is shown.
                    If ValidInput.ResultMessage <> "" Then
                        GlobalizationHelper.Show(ValidInput.ResultMessage, "QuadeFenXpress", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                        ' Cleared here because this early exit skips the reset at the end.
                        boolCurrentlyGenerating = False
                        Exit Sub
                    End If
                End If
            Next

            'Added check to see if the part contains invalid characters
            If boolInvalidCharsInFileNameShown = False Then

                'Bubble the apply selected event
                RaiseEvent ApplySelected(RetrieveValues)

            End If

        Else

            'Bubble the apply selected event
            RaiseEvent ApplySelected(RetrieveValues)

        End If

        boolCurrentlyGenerating = False

    End Sub


    ''' <summary>
    ''' Looks for invalid characters on outputs when a part/drawing/PDF is saved
    ''' </summary>
    ''' <remarks></remarks>
    Public Function CheckOutputFileCharacters() As Boolean

        Dim Result As String
        Dim Character As Char

        ' Returns False at the first output that fails and True only when every output passes. A
        ' group with no outputs returns True.
        For Each MyOutput As XpressOutput In mTaskPane.Engine.Group.XpressOutputs(mProjectName).GetOutputs(True)

            'Get the actual value of the output
            Dim boolValid As Boolean = False
            Result = mTaskPane.Engine.CalculationEngine.Calculate(MyOutput.Formula, boolValid, Strings.InvalidFormula)

            'It was an error
            If Result Is Nothing Then
                Return False
            ElseIf Result = "" Then
                Return False
            ElseIf boolValid = False Then
                Return False
            End If

            'Check for illegal characters
            For CharPos As Short = 0 To CShort(Result.Length - 1)

                Character = Result(CharPos)

                'These characters are not allowed in a feature name. (THEY MIGHT BE ACCEPTABLE ON THE FULL FEATURE NAME, so I'm checking everything except for the *)
                If CharPos = 0 Then

                    Select Case Character

                        Case CChar("""") _
                             , CChar("/") _
                             , CChar(":") _
                             , CChar("<") _
                             , CChar(">") _
                             , CChar("?") _
                             , CChar("\") _
                             , CChar("|")

                            'Show error
                            GlobalizationHelper.Show(String.Format(Strings.ctlInputForm_InvalidOutPutCharacters, MyOutput.FullPath, Result), "QuadeFenXpress", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)

                            Return False

                        Case Else

                    End Select

                Else

                    Select Case Character

                        Case CChar("""") _
                            , CChar("*") _
                            , CChar("/") _
                            , CChar(":") _
                            , CChar("<") _
                            , CChar(">") _
                            , CChar("?") _
                            , CChar("\") _
                            , CChar("|")

                            'Show error
                            GlobalizationHelper.Show(String.Format(Strings.ctlInputForm_InvalidOutPutCharacters, MyOutput.FullPath, Result), "QuadeFenXpress", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)

                            Return False

                        Case Else

                    End Select

                End If

            Next

        Next

        'Return success
        Return True

    End Function

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Each of these buttons disposes and rebuilds every input, so any unsaved edits are lost.
        LoadSpecification(LoadOptions.Blank)
    End Sub

    Private Sub btnDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaults.Click
        LoadSpecification(LoadOptions.Default)
    End Sub

    Private Sub btnLastValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLastValues.Click
        LoadSpecification(LoadOptions.Last)
    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' The results arrive in the same top-to-bottom order that RetrieveValues returns.
    ''' </summary>
    Public Delegate Sub ApplySelectedEventHandler(ByVal InputResults() As InputControl.Results)
    Public Delegate Sub CancelEventHandler()
    Public Delegate Sub CloneCreatedEventHandler(ByVal clonePart As PartInformation.DrivePart)
    Public Delegate Sub DataChangedEventHandler()

#End Region

#Region "Member Variables"
    Private boolInvalidCharsInFileNameShown As Boolean = False

    Private mStringSetDefaults As String

#End Region

End Class
