''' <summary>
''' Fixes an ENTER key bug with the textbox control.
''' </summary>
Partial Public Class TheTextBoxThatWorks

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        Me.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    Private mLastValue As String
    ''' <summary>
    ''' Fixes an ENTER key bug with the textbox control.
    ''' </summary>
    ''' <param name="m"></param>
    Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
        ' Key down records the text so key up can tell whether Enter changed it.
        If m.Msg = &H100 Then
            mLastValue = Text
        ElseIf m.Msg = &H101 AndAlso m.WParam.ToInt32() = System.Windows.Forms.Keys.Enter AndAlso
                         String.Compare(mLastValue, Text, True) = 0 Then
            ' Text unchanged since key down (case-insensitive) means Enter inserted nothing,
            ' so a line break is inserted at the caret.
            Dim i As Integer = SelectionStart
            Text = If(i = 0, "", Text.Substring(0, i)) + Environment.NewLine +
                   Text.Substring(i, Text.Length - i)
            ' NewLine is two characters here: caret 3 in "abcdef" gives "abc", break, "def"
            ' with caret 5.
            SelectionStart = i + 2
            ScrollToCaret()
        ElseIf m.Msg = &H101 Then
            mLastValue = Text
        End If
        MyBase.DefWndProc(m)
    End Sub
End Class
