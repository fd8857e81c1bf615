' Holds an ordered list of wizard steps and the index of the current one, and moves between them
' on behalf of the owning Wizard. Steps report activation and disabling back here; the group
' updates the index and forwards the news to the wizard. The group also asks the wizard whether it
' may become the active group.
Option Explicit On
Option Strict On

Friend Class WizardStepGroup

    Public Event Activated As EventHandler

    Private mWizard As Wizard
    Private mIsEnabledOverride As Boolean = True
    Private mSteps As New List(Of WizardStep)
    Private mStepIndex As Integer

    Friend Sub New(ByVal ownerWizard As Wizard)
        mWizard = ownerWizard
    End Sub

    ''' <summary>
    ''' Tries to activate this group.
    ''' </summary>
    ''' <returns>True if any step in this group is enabled (can be activated).  False if no enabled steps were found.</returns>
    Public Function Activate() As Boolean

        ' Expects at least one step, since the step at the current index is read first. If that
        ' step is disabled, the first enabled step from index 0 is used; e.g. steps [off, on, on]
        ' with index 0 selects index 1.
        If Not Me.IsEnabledOverride Then Return False
        Dim [step] As WizardStep
        [step] = mSteps.Item(mStepIndex)
        If Not [step].IsEnabled Then
            ''Find an enabled step in this group and focus on that instead
            For index As Integer = 0 To mSteps.Count - 1
                [step] = mSteps.Item(index)
                If [step].IsEnabled Then
                    mStepIndex = index
                    Exit For
                End If
            Next
            If Not [step].IsEnabled Then Return False
        End If
        If mWizard.InternalNotifyGroupActivated(Me) Then
            RaiseEvent Activated(Me, EventArgs.Empty)
            [step].Activate()
        End If
        ' Returns True even when the wizard declines the group, as long as an enabled step was
        ' found.
        Return True

    End Function

    Public Function MoveNext() As MoveResult

        ' Moving forward needs the current step's consent. The next enabled step after it is then
        ' activated, which moves the index through InternalNotifyStepActivated; with four steps,
        ' index 1 and step 2 disabled, step 3 becomes current.
        If (Not Me.GetCurrentStep.NotifyNextStepRequested()) Then Return MoveResult.Cancelled
        For index As Integer = mStepIndex + 1 To mSteps.Count - 1
            If mSteps.Item(index).Activate() Then Return MoveResult.Success
        Next
        Return MoveResult.NoMore

    End Function

    Public Function MovePrevious() As Boolean

        ' Going back skips the NextStepRequested check and passes over any disabled steps.
        For index As Integer = mStepIndex - 1 To 0 Step -1
            If mSteps.Item(index).Activate() Then Return True
        Next
        Return False

    End Function


    Public Function GetCurrentStep() As WizardStep

        If mSteps.Count = 0 Then Return Nothing
        Return mSteps.Item(mStepIndex)

    End Function

    Public ReadOnly Property IsEnabled() As Boolean
        Get
            If Not Me.IsEnabledOverride Then Return False
            Return (From s In mSteps Where s.IsEnabled).FirstOrDefault IsNot Nothing
        End Get
    End Property

    Public Property IsEnabledOverride() As Boolean
        Get
            Return mIsEnabledOverride
        End Get
        Set(ByVal value As Boolean)

            mIsEnabledOverride = value
            If Not value Then mWizard.InternalNotifyGroupDisabled(Me)

        End Set
    End Property


    ''' <summary>
    ''' Steps are visited in the order they are added here.
    ''' </summary>
    Public Function AddStep(Of TStep As {Control, New, IWizardStep(Of TStep)})(ByVal title As String, ByVal description As String, Optional ByVal topicId As HelpTopicId = HelpTopicId.IDD_QUADEFEN_OVERVIEW) As WizardStep(Of TStep)

        Dim [step] As New WizardStep(Of TStep)(Me, title, description, topicId)
        mSteps.Add([step])
        Return [step]

    End Function

    Friend Sub InternalNotifyStepDisabled(ByVal source As WizardStep)

        ''If the source is the current step of the current group, move on!
        If mWizard.GetCurrentGroup Is Me Then
            ' When the disabled step is the current one, the index goes back to 0. If step 0 is
            ' itself disabled, MoveNext looks for the next enabled step, which first asks step 0
            ' for consent.
            If mSteps.IndexOf(source) = mStepIndex Then
                mStepIndex = 0
                If Not mSteps(mStepIndex).IsEnabled Then
                    Me.MoveNext()
                End If
            End If
        End If

    End Sub

    Friend Sub InternalNotifyStepActivated(ByVal source As WizardStep)

        mStepIndex = mSteps.IndexOf(source)
        If mWizard.InternalNotifyGroupActivated(Me) Then
            RaiseEvent Activated(Me, EventArgs.Empty)
        End If
        mWizard.InternalNotifyStepActivated(source)

    End Sub


    Friend Property StepIndex() As Integer
        Get
            Return mStepIndex
        End Get
        Set(ByVal value As Integer)
            mStepIndex = value
        End Set
    End Property

End Class
