' Models one page of a wizard: a non-generic base holding title, description, help topic and
' enabled state, plus a generic subclass that creates the page's control on demand together with a
' controller. Activating a step raises Activating, has the owning WizardStepGroup record it as
' current, then raises Activated. Disabling a step tells the group so it can move away. Requests
' to move forward pass from the group through NotifyNextStepRequested to the controller, whose
' handlers can cancel them.
Option Explicit On
Option Strict On

Friend MustInherit Class WizardStep

    '''<summary>Raised just before this step will become the active step</summary>
    Public Event Activating As EventHandler
    Public Event Activated As EventHandler

    Private ReadOnly mGroup As WizardStepGroup
    Private ReadOnly mHelpString As String
    Private ReadOnly mTitle As String
    Private ReadOnly mHelpTopicId As HelpTopicId
    Private mDescription As String
    Private mIsEnabled As Boolean = True

    Friend Sub New(ByVal stepGroup As WizardStepGroup, ByVal stepTitle As String, ByVal stepDescription As String, ByVal topicId As HelpTopicId)
        MyBase.New()
        mGroup = stepGroup
        mTitle = stepTitle
        mDescription = stepDescription
        mHelpTopicId = topicId
    End Sub


    Public ReadOnly Property Title() As String
        Get
            Return mTitle
        End Get
    End Property

    Public Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal value As String)
            mDescription = value
        End Set
    End Property

    Public Property IsEnabled() As Boolean
        Get
            Return mIsEnabled
        End Get
        Set(ByVal value As Boolean)
            ' Only a change to False notifies the group, and it does so even when the value was
            ' already False.
            mIsEnabled = value
            ''See whether or not we should move to the next step
            If Not value Then
                mGroup.InternalNotifyStepDisabled(Me)
            End If
        End Set
    End Property

    Public Overridable ReadOnly Property IsValid() As Boolean
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property Group() As WizardStepGroup
        Get
            Return mGroup
        End Get
    End Property
    Public ReadOnly Property HelpTopic() As HelpTopicId
        Get
            Return mHelpTopicId
        End Get
    End Property

    Public Function Activate(ByVal force As Boolean) As Boolean

        ' A disabled step refuses activation and raises no events unless force is True.
        If (Not Me.IsEnabled AndAlso Not force) Then Return False
        RaiseEvent Activating(Me, EventArgs.Empty)
        ' This runs between the two events, so Activated handlers see the group's step index
        ' already pointing at this step.
        mGroup.InternalNotifyStepActivated(Me)
        RaiseEvent Activated(Me, EventArgs.Empty)
        Return True

    End Function

    Public Function Activate() As Boolean
        Return Me.Activate(False)
    End Function

    ''' <summary>
    ''' Gets the control being displayed for this step.
    ''' </summary>
    ''' <param name="create">Whether to create the control if it does not exist</param>
    ''' <returns>The control for this step</returns>
    Public MustOverride Function GetStepUntyped(ByVal create As Boolean) As System.Windows.Forms.Control

    ''' <summary>
    ''' Notifies this step's control that the next step has been requested.
    ''' </summary>
    ''' <returns>True to proceed to the next step, false otherwise</returns>
    Friend MustOverride Function NotifyNextStepRequested() As Boolean


End Class

Friend Class WizardStep(Of TStep As {System.Windows.Forms.Control, IWizardStep(Of TStep), New})
    Inherits WizardStep

    Private WithEvents mStep As TStep
    Private mController As WizardStepController(Of TStep)

    Friend Sub New(ByVal stepGroup As WizardStepGroup, ByVal stepTitle As String, ByVal stepDescription As String, ByVal topicId As HelpTopicId)
        MyBase.New(stepGroup, stepTitle, stepDescription, topicId)
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overrides Function GetStepUntyped(ByVal create As Boolean) As System.Windows.Forms.Control
        Return Me.GetStep(create)
    End Function

    Public Function GetStep(ByVal create As Boolean) As TStep

        ' The control and its controller are built together on the first GetStep(True), and later
        ' calls return the same control. GetStep(False) before that returns Nothing.
        If mStep Is Nothing Then
            If create Then
                mStep = New TStep()
                mController = New WizardStepController(Of TStep)(Me)
                ' The control receives the controller right after construction, before it is
                ' returned to any caller.
                mStep.Initialize(mController)
            End If
        End If
        Return mStep

    End Function

    Public Overrides ReadOnly Property IsValid() As Boolean
        Get
            Return mStep.IsValid
        End Get
    End Property

    Friend Overrides Function NotifyNextStepRequested() As Boolean
        ' mController is only set by GetStep(True), so that must have been called first. The
        ' result is True unless a NextStepRequested handler set Cancel.
        Return mController.NotifyNextStepRequested()
    End Function

End Class
