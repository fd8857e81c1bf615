''' <summary>
''' A class that aids with displaying delayed tooltips
''' </summary>
Friend Class ToolTipHelper
    ''' <summary>
    ''' Shows a tooltip after a short hover delay and hides it again after a fixed time or when the
    ''' pointer leaves. NotifyEnter records the current control and client object and restarts both
    ''' timers. After 500 ms the show timer displays the text near the pointer. The deadman timer
    ''' then clears the state and hides the tip. NotifyLeave does the same at once.
    ''' </summary>
    Private mToolTip As System.Windows.Forms.ToolTip
    Private mControl As System.Windows.Forms.Control
    Private mClientObject As Object
    Private mEnterPoint As System.Drawing.Point
    Private mText As String
    Private mTimer As New System.Windows.Forms.Timer
    Private mDeadmanTimer As New System.Windows.Forms.Timer

    Public Sub New(ByVal theToolTip As System.Windows.Forms.ToolTip)
        mToolTip = theToolTip
        ' Both timers start in NotifyEnter, so the tooltip stays visible for roughly 2500 ms after
        ' its 500 ms delay.
        mDeadmanTimer.Interval = 3000
        mTimer.Interval = 500
        AddHandler mToolTip.Disposed, AddressOf mToolTip_Disposed
        AddHandler mTimer.Tick, AddressOf mTimer_Tick
        AddHandler mDeadmanTimer.Tick, AddressOf mDeadmanTimer_Tick
    End Sub
    Private Sub mToolTip_Disposed(ByVal sender As Object,
                                  ByVal e As System.EventArgs)
        mTimer.Dispose()
        mDeadmanTimer.Dispose()
    End Sub
    Private Sub mDeadmanTimer_Tick(ByVal sender As Object,
                                   ByVal e As System.EventArgs)
        ResetState(mControl)
    End Sub
    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        mTimer.Stop()
        Dim pt As System.Drawing.Point = mControl.PointToClient(
                                         System.Windows.Forms.Control.MousePosition)
        ' Adding the cursor height puts the tip below the pointer rather than under it.
        pt.Y = pt.Y + System.Windows.Forms.SystemInformation.CursorSize.Height
        mToolTip.Show(mText, mControl, pt)
        mDeadmanTimer.Start()
    End Sub
    Public Sub NotifyEnter(ByVal control As System.Windows.Forms.Control,
                           ByVal clientObject As Object,
                           ByVal enterPoint As System.Drawing.Point,
                           ByVal text As String)
        ' Repeated calls for the same target are ignored, so moving within it does not restart the
        ' delay.
        If mControl IsNot control OrElse mClientObject IsNot clientObject Then
            mControl = control
            mClientObject = clientObject
            mEnterPoint = enterPoint
            mText = text
            mDeadmanTimer.Stop()
            mDeadmanTimer.Start()
            mTimer.Stop()
            mTimer.Start()
        End If
    End Sub

    Public Sub NotifyLeave(ByVal control As System.Windows.Forms.Control, ByVal clientObject As Object)
        ' A leave from a target that is no longer current is ignored, so it cannot hide the newer
        ' target's tooltip.
        If control Is mControl AndAlso mClientObject Is clientObject Then
            ResetState(control)
        End If
    End Sub
    Private Sub ResetState(ByVal control As System.Windows.Forms.Control)
        ' Clearing both fields makes the next NotifyEnter count as new, even for the same target.
        mControl = Nothing
        mClientObject = Nothing
        mDeadmanTimer.Stop()
        mTimer.Stop()
        mToolTip.Hide(control)
    End Sub
End Class
