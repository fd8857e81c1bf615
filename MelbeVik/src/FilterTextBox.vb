' Hosts an inner text box (InnerText) on a table layout panel and exposes it as one control. Text
' reads and writes the inner box, and each change in the inner box is raised again as this
' control's own TextChanged. The constructor opens the theme's Edit class for the panel only after
' InitializeComponent, since the panel exists only then. The panel's Paint handler draws that
' themed background, or a sunken 3D border when no theme data could be opened.
Imports MelbeVik.Windows.Themes

Public Class FilterTextBox

    ''' <summary>
    ''' Nothing when Open failed, which sends RenderBackground to the plain 3D border branch.
    ''' </summary>
    Dim mWinStyleFilterTextBox As VisualStyle
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mWinStyleFilterTextBox = VisualStyles.Open(Me.TableLayoutPanel1, StyleClass.Edit)
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always), System.ComponentModel.Browsable(True)> _
    Public Shadows Custom Event TextChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            AddHandler MyBase.TextChanged, value
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            RemoveHandler MyBase.TextChanged, value
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Handlers attached through AddHandler above live on MyBase.TextChanged, so
            ' OnTextChanged reaches them with this control as sender.
            MyBase.OnTextChanged(e)
        End RaiseEvent
    End Event

    <System.ComponentModel.Browsable(True), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return InnerText.Text
        End Get
        Set(ByVal value As String)
            InnerText.Text = value
        End Set
    End Property


    Private Sub InnerText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InnerText.TextChanged
        ' Re-raising makes a change in the inner box look like a change of this control to its
        ' subscribers.
        OnTextChanged(EventArgs.Empty)
    End Sub

    Private Sub TableLayoutPanel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TableLayoutPanel1.Paint
        'overridable
        RenderBackground(Me.ClientRectangle, e.Graphics)
    End Sub

    Private Sub FilterTextBox_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
    End Sub

    Protected Friend Overridable Function RenderBackground(ByVal rect As Rectangle, ByVal g As Graphics) As Boolean
        If Not mWinStyleFilterTextBox Is Nothing Then
            ' Draws part 1 in state 1 of the Edit class; the result is whether the theme call
            ' returned S_OK.
            Return mWinStyleFilterTextBox.DrawBackground(1, 1, rect, g)
        Else
            ControlPaint.DrawBorder3D(g, New Rectangle(rect.X, rect.Y, rect.Width, rect.Height), Border3DStyle.Sunken)
            Return True
        End If

    End Function
End Class
