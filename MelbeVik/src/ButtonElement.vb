''' <summary>
''' An image button of a CommandBar. A checkable button is drawn pressed while IsChecked is set;
''' clicking does not change IsChecked, its owner does. A disabled button is drawn greyed and
''' ignores clicks.
''' </summary>
Public Class ButtonElement
    Inherits Composition.UIElement

    ''' <summary>
    ''' Raised only through NotifyClick and only while the button is enabled, with the button as
    ''' sender and the location relative to its bounds.
    ''' </summary>
    Public Event ButtonClicked As MouseEventHandler

    Private ReadOnly mText As String
    Private ReadOnly mImage As Image
    Private mIsCheckable As Boolean
    Private mIsChecked As Boolean
    ''' <summary>
    ''' Starts True, so a new button is drawn normally and passes clicks on.
    ''' </summary>
    Private mIsEnabled As Boolean = True

    Public Sub New(ByVal text As String, ByVal image As Image)
        mText = text
        mImage = image
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return mText
        End Get
    End Property

    Public ReadOnly Property Image() As Image
        Get
            Return mImage
        End Get
    End Property

    Public Property IsCheckable() As Boolean
        Get
            Return mIsCheckable
        End Get
        Set(ByVal value As Boolean)
            ' This setter does not repaint, so a change shows only at the next repaint.
            mIsCheckable = value
        End Set
    End Property

    Public Property IsChecked() As Boolean
        Get
            Return mIsChecked
        End Get
        Set(ByVal value As Boolean)
            mIsChecked = value
            ' Visual.Invalidate repaints only when the button belongs to a host, so this can be
            ' set before the button is added to a bar.
            Me.Visual.Invalidate()
        End Set
    End Property

    Public Property IsEnabled() As Boolean
        Get
            Return mIsEnabled
        End Get
        Set(ByVal value As Boolean)
            mIsEnabled = value
            Me.Visual.Invalidate()
        End Set
    End Property

    Protected Overrides Function CreateDefaultVisualOverride() As Composition.Visual
        Return New ButtonVisual(Me)
    End Function

    ''' <summary>
    ''' Called by the host for a click inside the button; e is relative to the button's bounds.
    ''' </summary>
    Friend Sub NotifyClick(ByVal e As MouseEventArgs)
        If mIsEnabled Then
            RaiseEvent ButtonClicked(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' The image with a padding around it, followed by the text unless the host is in reduced
    ''' mode.
    ''' </summary>
    Private Class ButtonVisual
        Inherits Composition.Visual

        Private Const PADDING As Integer = 3

        Public Sub New(ByVal button As ButtonElement)
            MyBase.New(button)
        End Sub

        Private ReadOnly Property Button() As ButtonElement
            Get
                Return DirectCast(Me.Element, ButtonElement)
            End Get
        End Property

        Private ReadOnly Property ShowsText() As Boolean
            Get
                ' ShowsText reads the host, so measuring and painting need the button to be added
                ' to a bar first.
                Return Not GetHost().ReducedMode AndAlso Not String.IsNullOrEmpty(Button.Text)
            End Get
        End Property

        Public Overrides Function GetPreferredWidth() As Integer
            ' The layout is padding, image, padding, text, padding. For example, a 16-pixel image
            ' and 40-pixel text give 6 + 16 + 40 + 3 = 65.
            Dim width As Integer = 2 * PADDING
            If Button.Image IsNot Nothing Then
                width += Button.Image.Width
            End If
            If ShowsText Then
                width += TextRenderer.MeasureText(Button.Text, GetHost().ParentControl.Font).Width + PADDING
            End If
            Return width
        End Function

        Public Overrides Sub Paint(ByVal g As Graphics)
            ' The frame is shrunk by one pixel in width because DrawRectangle draws on its right
            ' edge. Bounds of 0,0,65,24 give a frame of 0,1,64,21.
            Dim frame As New Rectangle(Bounds.X, Bounds.Y + 1, Bounds.Width - 1, Bounds.Height - 3)
            ' The pressed look needs both flags, so a button that is not checkable stays flat even
            ' with IsChecked set.
            If Button.IsCheckable AndAlso Button.IsChecked Then
                g.FillRectangle(SystemBrushes.ControlLight, frame)
                g.DrawRectangle(SystemPens.ControlDark, frame)
            End If

            Dim x As Integer = Bounds.X + PADDING
            If Button.Image IsNot Nothing Then
                ' This centres the image by integer division: a 16-pixel image in 24-pixel bounds
                ' sits 4 pixels down.
                Dim y As Integer = Bounds.Y + (Bounds.Height - Button.Image.Height) \ 2
                If Button.IsEnabled Then
                    g.DrawImage(Button.Image, x, y, Button.Image.Width, Button.Image.Height)
                Else
                    ControlPaint.DrawImageDisabled(g, Button.Image, x, y, Color.Transparent)
                End If
                ' This moves x past the image and its trailing padding, so the text follows it;
                ' without an image the text starts at Bounds.X + PADDING.
                x += Button.Image.Width + PADDING
            End If
            If ShowsText Then
                ' The text rectangle runs to the right edge, and VerticalCenter centres it in the
                ' full height.
                Dim textBounds As New Rectangle(x, Bounds.Y, Bounds.Right - x, Bounds.Height)
                Dim textColor As Color = If(Button.IsEnabled, SystemColors.ControlText, SystemColors.GrayText)
                TextRenderer.DrawText(g, Button.Text, GetHost().ParentControl.Font, textBounds, textColor, _
                    TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
            End If
        End Sub

    End Class

End Class
