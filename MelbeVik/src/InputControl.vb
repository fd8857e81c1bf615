' Wraps one of four input widgets (a text box used plain or numeric, a combo box, a check box or a
' numeric up-down) behind a single control whose InputType setter shows only the matching widget
' and docks it to fill. Values go in through CurrentValue or ListData and come out through
' CurrentValue or the Result snapshot, both switching on the same stored type. Validation runs in
' the widgets' change handlers and the Required setter; each writes ResultOK, which toggles the
' warning picture and gates ResultMessage, before DataChanged is raised. Set InputType before the
' tooltip, because the tooltip attaches to whichever widget is current.
Imports System.Globalization

Public Class InputControl
    Private MyInputType As XpressInputTypes
    Private MyRequired As Boolean
    ''' <summary>
    ''' Tooltip for the active input widget; mPicToolTipText carries the same text for the warning
    ''' picture.
    ''' </summary>
    Private MyToolTipText As New ToolTip
    ''' <summary>
    ''' Snapshot of name, type and value built fresh by each read of Result.
    ''' </summary>
    Public Structure Results
        Public Name As String
        Public Value As String
        Public Type As XpressInputTypes
    End Structure
    Private mPicToolTipText As New ToolTip
    ''' <summary>
    ''' Starts True so the warning stays hidden until some validation fails.
    ''' </summary>
    Private MyResultOK As Boolean = True
    Private mInputName As String
    Private mToolTip As String
    Public Event DataChanged(ByVal sender As InputControl)


    ''' <summary>
    ''' Spin values come from the control's Text, so they follow DecimalPlaces formatting, while
    ''' CurrentValue reads the Decimal Value instead.
    ''' </summary>
    Public ReadOnly Property Result() As Results
        Get
            Dim inputResult As New Results
            inputResult.Name = InputName
            inputResult.Type = InputType
            Select Case MyInputType
                Case XpressInputTypes.Text_Box
                    inputResult.Value = Me.txtConfig.Text
                Case XpressInputTypes.Numeric_Text_Box
                    inputResult.Value = Me.txtConfig.Text
                Case XpressInputTypes.Drop_Down
                    inputResult.Value = Me.cboConfig.Text
                Case XpressInputTypes.Check_Box
                    inputResult.Value = Me.chkConfig.Checked.ToString
                Case XpressInputTypes.Spin_Button
                    inputResult.Value = Me.spnConfig.Text
            End Select
            Return inputResult
        End Get
    End Property

    Public ReadOnly Property ResultMessage() As String
        Get
            ' The message is returned only while ResultOK is False, which is when the warning icon
            ' is set to show.
            If MyResultOK = False Then
                Return mToolTip
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Shared by every validation path; the last writer wins, and the setter keeps picWarning
    ''' visible exactly while the value is False.
    ''' </summary>
    Public Property ResultOK() As Boolean
        Get
            Return Me.MyResultOK
        End Get
        Set(ByVal value As Boolean)

            Me.MyResultOK = value
            If value = True Then
                Me.picWarning.Visible = False
            Else
                Me.picWarning.Visible = True
            End If
        End Set
    End Property

    Public Property InputType() As XpressInputTypes
        Get
            Return MyInputType
        End Get
        Set(ByVal value As XpressInputTypes)
            MyInputType = value

            ' Hides all widgets and shows the one for the new type, so Result, CurrentValue and
            ' the tooltip all target that widget from here on.
            SetInputType()
        End Set
    End Property

    Public Property InputToolTipText() As String
        Get
            Return mToolTip

        End Get
        Set(ByVal value As String)
            ' Only the widget for the type current at this moment receives the tooltip; changing
            ' InputType later leaves the text on the old widget.
            MyToolTipText.InitialDelay = 1
            MyToolTipText.ReshowDelay = 3
            Select Case MyInputType
                Case XpressInputTypes.Text_Box
                    MyToolTipText.SetToolTip(Me.txtConfig, value)
                Case XpressInputTypes.Numeric_Text_Box
                    MyToolTipText.SetToolTip(Me.txtConfig, value)
                Case XpressInputTypes.Drop_Down
                    MyToolTipText.SetToolTip(Me.cboConfig, value)
                Case XpressInputTypes.Check_Box
                    MyToolTipText.SetToolTip(Me.chkConfig, value)
                Case XpressInputTypes.Spin_Button
                    MyToolTipText.SetToolTip(Me.spnConfig, value)
            End Select
            mPicToolTipText.InitialDelay = 1
            mPicToolTipText.ReshowDelay = 3
            mPicToolTipText.SetToolTip(Me.picWarning, value)
            ' Stored so ResultMessage can return the same text shown on the warning picture.
            mToolTip = value
        End Set
    End Property

    Public Property InputName() As String
        Get
            Return mInputName
        End Get
        Set(ByVal value As String)
            mInputName = value
        End Set
    End Property

    Public Property CurrentValue() As String
        Get
            Select Case MyInputType
                Case XpressInputTypes.Drop_Down
                    Return cboConfig.Text
                Case XpressInputTypes.Text_Box
                    Return txtConfig.Text
                Case XpressInputTypes.Numeric_Text_Box
                    Return txtConfig.Text
                Case XpressInputTypes.Spin_Button
                    ' The Decimal and Boolean results are converted to String on return, so a
                    ' checked box reads "True".
                    Return (spnConfig.Value)
                Case XpressInputTypes.Check_Box
                    Return (chkConfig.Checked)
                Case Else
                    Return String.Empty
            End Select
        End Get
        Set(ByVal value As String)
            Select Case MyInputType
                Case XpressInputTypes.Drop_Down
                    cboConfig.Text = value
                Case XpressInputTypes.Text_Box
                    txtConfig.Text = value
                Case XpressInputTypes.Numeric_Text_Box
                    txtConfig.Text = value
                Case XpressInputTypes.Spin_Button

                    'check for valid value
                    If value Is Nothing OrElse value = "" Then
                        ' An empty or Nothing value falls back to the minimum rather than failing
                        ' the conversion.
                        Me.spnConfig.Value = spnConfig.Minimum
                    ElseIf CType(value, Double) < Convert.ToDouble(spnConfig.Minimum) Then
                        spnConfig.Value = spnConfig.Minimum
                    ElseIf CType(value, Double) > Convert.ToDouble(spnConfig.Maximum) Then
                        spnConfig.Value = spnConfig.Maximum
                    Else
                        spnConfig.Value = CType(value, Decimal)
                    End If
                Case XpressInputTypes.Check_Box
                    If value Is Nothing OrElse value = "" Then
                        Me.chkConfig.Checked = False
                    Else
                        ' Visual Basic string-to-Boolean conversion accepts "True" and "False", so
                        ' values produced by Result round-trip.
                        Me.chkConfig.Checked = CType(value, Boolean)
                    End If
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Items are appended without clearing the list; "a||b" adds three items, the middle one empty.
    ''' A Nothing value cannot be split.
    ''' </summary>
    Public WriteOnly Property ListData() As String
        Set(ByVal value As String)
            Dim myitem As String
            Dim list As String()

            list = value.Split("|"c)

            For Each myitem In list
                Me.cboConfig.Items.Add(myitem)
            Next
        End Set
    End Property

    Public Property InputChecked() As Boolean
        Get
            Return chkConfig.Checked
        End Get
        Set(ByVal value As Boolean)
            chkConfig.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' The text box check sets ResultOK for every type first, and for Drop_Down only the combo box
    ''' check then replaces it.
    ''' </summary>
    Public Property Required() As Boolean
        Get
            Return MyRequired
        End Get
        Set(ByVal value As Boolean)
            MyRequired = value
            ResultOK = True
            ' Linen marks an empty required field; both widgets are recoloured regardless of which
            ' one is shown.
            If value = True And txtConfig.Text = "" Then
                txtConfig.BackColor = Color.Linen
                ResultOK = False
            Else
                txtConfig.BackColor = Color.White
                ResultOK = True
            End If
            If value = True And cboConfig.Text = "" Then
                cboConfig.BackColor = Color.Linen
                If MyInputType = XpressInputTypes.Drop_Down Then ResultOK = False
            Else
                cboConfig.BackColor = Color.White
                If MyInputType = XpressInputTypes.Drop_Down Then ResultOK = True
            End If
        End Set
    End Property

    Public Property Min() As Double
        Get
            Return Convert.ToDouble(spnConfig.Minimum)
        End Get
        Set(ByVal value As Double)
            spnConfig.Minimum = CType(value, Decimal)
            ' Each of Min, Max and Increment re-derives DecimalPlaces so the spinner can display
            ' its finest value.
            UpdateDecimalPlaces()
        End Set
    End Property

    Public Property Max() As Double
        Get
            Return Convert.ToDouble(spnConfig.Maximum)
        End Get
        Set(ByVal value As Double)
            spnConfig.Maximum = CType(value, Decimal)

            UpdateDecimalPlaces()
        End Set
    End Property

    Public Property Increment() As Double
        Get

            Return Convert.ToDouble(spnConfig.Increment)
        End Get
        Set(ByVal value As Double)
            ' NumericUpDown rejects a negative Increment, so negatives are clamped to zero before
            ' assignment.
            If value < 0 Then value = 0
            spnConfig.Increment = CType(value, Decimal)
            UpdateDecimalPlaces()
        End Set
    End Property

    ''' <summary>
    ''' Takes the largest count of the three: Increment 0.25, Min 0 and Max 10 give Max(2, Max(0,
    ''' 0)) = 2 places.
    ''' </summary>
    Private Sub UpdateDecimalPlaces()
        spnConfig.DecimalPlaces = Math.Max(GetDecimalPlaces(Increment), _
            Math.Max(GetDecimalPlaces(Min), GetDecimalPlaces(Max)))
    End Sub

    ''' <summary>
    ''' Counts the digits after the current culture's decimal separator in the value's text. For
    ''' 0.25 the text is "0.25", the separator is at 1, and 4 - 1 - 1 = 2. Text with no separator
    ''' gives 0.
    ''' </summary>
    Private Function GetDecimalPlaces(ByVal value As Double) As Integer
        Dim decimalpos As Integer = value.ToString.IndexOf(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        If decimalpos >= 0 Then
            Return value.ToString.Length - decimalpos - 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Text and drop-down types keep the previous ResultOK, while spin and check types reset it to
    ''' True because their change handlers never validate.
    ''' </summary>
    Private Sub SetInputType()
        txtConfig.Visible = False
        cboConfig.Visible = False
        spnConfig.Visible = False
        chkConfig.Visible = False
        Select Case MyInputType
            Case XpressInputTypes.Text_Box
                txtConfig.Visible = True
                txtConfig.Dock = DockStyle.Fill
            Case XpressInputTypes.Numeric_Text_Box
                txtConfig.Visible = True
                txtConfig.Dock = DockStyle.Fill
            Case XpressInputTypes.Drop_Down
                cboConfig.Visible = True
                cboConfig.Dock = DockStyle.Fill
            Case XpressInputTypes.Spin_Button
                spnConfig.Visible = True
                spnConfig.Dock = DockStyle.Fill
                ResultOK = True
            Case XpressInputTypes.Check_Box
                chkConfig.Visible = True
                chkConfig.Dock = DockStyle.Fill
                ResultOK = True
        End Select
    End Sub

    Private Sub txtConfig_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtConfig.TextChanged
        ' Plain text boxes only check for blank text once trimmed, so "   " counts as empty when
        ' required.
        If MyInputType = XpressInputTypes.Text_Box Then
            If MyRequired = True And txtConfig.Text.Trim = "" Then
                txtConfig.BackColor = Color.Linen
                ResultOK = False
            Else
                txtConfig.BackColor = Color.White
                ResultOK = True
            End If
        Else
            If MyRequired = True And txtConfig.Text.Trim = "" Then
                txtConfig.BackColor = Color.Linen
                ResultOK = False
            Else

                'check for min and max values
                If Min = 0 And Max = 0 Then
                    txtConfig.BackColor = Color.White
                    ResultOK = True
                Else

                    Dim checkval As Double = Nothing
                    ' Unparseable text is always flagged, but an out-of-range number only when
                    ' required: with Min 1 and Max 10, "12" turns Linen if required and stays
                    ' White if not.
                    If Double.TryParse(txtConfig.Text, checkval) = True Then
                        If MyRequired = True And (checkval < Min Or checkval > Max) Then
                            txtConfig.BackColor = Color.Linen
                            ResultOK = False
                        Else
                            txtConfig.BackColor = Color.White
                            ResultOK = True
                        End If
                    Else
                        txtConfig.BackColor = Color.Linen
                        ResultOK = False
                    End If
                End If
            End If
        End If
        ' Raised after ResultOK is updated so handlers see the new validation state.
        RaiseEvent DataChanged(Me)
    End Sub

    ''' <summary>
    ''' Only fires when the selected item changes, so typed text that matches no item does not
    ''' revalidate here.
    ''' </summary>
    Private Sub cboConfig_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboConfig.SelectedIndexChanged
        If MyRequired = True And cboConfig.Text = "" Then
            cboConfig.BackColor = Color.Linen
            ResultOK = False
        Else
            cboConfig.BackColor = Color.White
            ResultOK = True
        End If
        RaiseEvent DataChanged(Me)
    End Sub

    ''' <summary>
    ''' Only a numeric text box is filtered. It allows digits, control keys such as Backspace and
    ''' Ctrl+V, and one decimal separator, using the first character of the current culture's
    ''' separator. A minus sign is blocked.
    ''' Pasted text is not filtered here, but TextChanged flags it if it does not parse.
    ''' </summary>
    Private Sub txtConfig_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtConfig.KeyPress
        Dim decimalpresent As Boolean = False
        If MyInputType = XpressInputTypes.Numeric_Text_Box Then
            ' Scans the existing text for the separator; once one is found, the first branch below
            ' rejects any further separator.
            For index As Short = 0 To (txtConfig.Text.Length - 1)
                If txtConfig.Text.Chars(index) = CChar(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) Then
                    decimalpresent = True
                    Exit For
                End If
            Next index
            If decimalpresent Then
                If Char.IsNumber(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
                    e.Handled = True
                End If
            Else
                If Char.IsNumber(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False And e.KeyChar <> CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator(0) Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Check box and spinner changes raise DataChanged without touching ResultOK.
    ''' </summary>
    Private Sub chkConfig_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConfig.CheckedChanged
        RaiseEvent DataChanged(Me)
    End Sub

    Private Sub spnConfig_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles spnConfig.ValueChanged
        RaiseEvent DataChanged(Me)
    End Sub
End Class
