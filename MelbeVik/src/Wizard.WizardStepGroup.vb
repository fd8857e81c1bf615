Option Explicit On

Partial Class Wizard

    ''' <summary>
    ''' This represents a logical group of steps
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class WizardStepGroup

        ''' <summary>
        ''' When created, the group must have a reference to its parent wizard
        ''' </summary>
        ''' <param name="parent"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal parent As Wizard)

            ' The group keeps its wizard so it can report activation and disabling back to it.
            mParent = parent

        End Sub

        ''' <summary>
        ''' Adds a wizard step to the group
        ''' </summary>
        ''' <param name="step"></param>
        ''' <remarks></remarks>
        Public Sub AddStep(ByVal [step] As WizardStep)

            ' The step is subscribed before Group is set, so a step disabled while Group is being
            ' set is already handled here.
            mSteps.Add([step])
            AddHandler [step].Disabled, AddressOf WizardStepDisabledHandler
            [step].Group = Me

        End Sub

        ''' <summary>
        ''' CheckIsEnabled is used instead of the cached IsEnabled, so the answer is fresh even if
        ''' InternalNotifyStepDisabled has not cleared the cache yet.
        ''' </summary>
        Private Sub WizardStepDisabledHandler(ByVal sender As Object, ByVal e As EventArgs)

            If Not CheckIsEnabled() Then

                DisableGroup()
                'The current group was disabled, so go to the next enabled step group
                mParent.InternalNotifyGroupDisabled(Me)
            End If

        End Sub

        ''' <summary>
        ''' Disables the entire step group
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub DisableGroup()

            ' Only steps already visited are disabled; steps not yet visited are left as they are.
            For Each [step] In mSteps
                If [step].IsVisited Then

                    [step].Disable()
                End If
            Next

        End Sub

        ''' <summary>
        ''' Returns True if the group has at least one enabled step
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsEnabled() As Boolean
            Get
                'Check if the cached IsEnabled flag is up to date
                If mIsEnabledOk Then Return mIsEnabled
                'Cached IsEnabled flag is not up to date, so recalculate it
                mIsEnabled = CheckIsEnabled()
                'Flag the IsEnabled cache as being up to date
                mIsEnabledOk = True
                ' The cached value is recalculated only after InternalNotifyStepDisabled clears
                ' mIsEnabledOk.
                Return mIsEnabled
            End Get
        End Property

        ''' <summary>
        ''' Returns True if the group has at least one enabled step. This method is expensive and should be avoided.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function CheckIsEnabled() As Boolean

            For Each [step] In mSteps
                If [step].IsEnabled Then Return True
            Next
            Return False

        End Function

        ''' <summary>
        ''' Attempts to activate the first enabled step in the step group.
        ''' </summary>
        ''' <remarks></remarks>
        Public Function Activate() As Boolean

            ' With no enabled step the group's steps are left untouched.
            If CheckIsEnabled() Then

                'Group is enabled

                'Deactivate all steps
                For Each [step] In mSteps
                    [step].Deactivate()
                Next

                'Activate the first enabled step
                mStepIndex = mSteps.FindIndex(Function(stp) stp.IsEnabled)
                ' The result comes from the wizard: False when this group is already the current
                ' group, even though its steps were just reset to the first enabled step.
                mSteps(mStepIndex).Activate()

                'Notify the wizard of the activation of this group
                Return mParent.InternalNotifyGroupActivated(Me)

            End If

            Return False

        End Function

        ''' <summary>
        ''' Attempts to move to the next enabled step
        ''' </summary>
        ''' <remarks></remarks>
        Friend Function MoveNext() As MoveResult

            'Iterate from the next step index, and move to the next enabled step and return true
            For I As Integer = mStepIndex + 1 To mSteps.Count - 1
                'If the next step is visited, or if the next step is enabled and contains the next step then move the wizard
                If mSteps(I).IsVisited OrElse mSteps(I).IsEnabled AndAlso mSteps(I).HasNextStep Then

                    'If returning an instruction to move then return false
                    If GetCurrentStep().NotifyMovingNext() = MoveResult.Cancelled Then Return MoveResult.Cancelled
                    'Can move to a step in the current group, so disable it
                    mSteps(mStepIndex).Disable()
                    'Update the index, activate the new step and return true
                    mStepIndex = I
                    ' mStepIndex changes only after NotifyMovingNext, so GetCurrentStep above
                    ' still returned the old step; on Cancelled the index stays on that step,
                    ' which is left enabled.
                    mSteps(mStepIndex).Activate()
                    Return MoveResult.Success
                End If
            Next

            'Moving beyond the last enabled step, so call OnWizardFinishing
            RaiseOnWizardFinishing()

            ' The wizard reacts to NoMore by trying the later groups in order.
            Return MoveResult.NoMore

        End Function

        ''' <summary>
        ''' Fires on step 0 only when this group is the wizard's current group and its last one.
        ''' </summary>
        Private Sub RaiseOnWizardFinishing()

            'Only raise the event of the first step in the last group
            If mParent.GetCurrentGroup Is Me AndAlso mParent.mGroups(mParent.mGroups.Count - 1) Is Me Then mSteps(0).InternalOnWizardFinishing()

        End Sub

        ''' <summary>
        ''' Attempts to move to the previous enabled step
        ''' </summary>
        ''' <remarks></remarks>
        Friend Function MovePrevious() As Boolean

            'Iterate from the previous step index, and move to the next enabled step and return true
            For I As Integer = mStepIndex - 1 To 0 Step -1
                ' Unlike MoveNext, going back ignores IsVisited and sends no notification, so it
                ' cannot be cancelled. When mStepIndex is 0 or -1 the loop does not run.
                If mSteps(I).IsEnabled AndAlso mSteps(I).HasPreviousStep Then
                    'Can move to a step in the current group, so disable it
                    mSteps(mStepIndex).Disable()
                    'Update the index, activate the new step and return true
                    mStepIndex = I
                    mSteps(mStepIndex).Activate()
                    Return True
                End If
            Next

            'Cannot move back any further' so return false
            Return False

        End Function

        ''' <summary>
        ''' Returns the current step this step group is pointing at. Returns nothing if there are no enabled steps in the step group.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function GetCurrentStep() As WizardStep

            ' mStepIndex is -1 until the group is first activated.
            If mSteps.Count = 0 OrElse mStepIndex < 0 Then Return Nothing

            Return mSteps(mStepIndex)

        End Function

        ''' <summary>
        ''' This only marks the cache as stale; the next IsEnabled read recalculates it.
        ''' </summary>
        Friend Sub InternalNotifyStepDisabled(ByVal source As WizardStep)

            'Dirty the cache flag
            mIsEnabledOk = False

        End Sub

        ''' <summary>
        ''' The step is marked visited before the wizard raises WizardStepActivated.
        ''' </summary>
        Friend Sub InternalNotifyStepActivated(ByVal source As WizardStep)

            'The step has now become visited
            source.InternalOnWizardVisited()

            mParent.InternalNotifyStepActivated(source)

        End Sub

        Private ReadOnly mSteps As New List(Of WizardStep)
        ''' <summary>
        ''' -1 means no step has been activated in this group yet.
        ''' </summary>
        Private mStepIndex As Integer = -1
        Private ReadOnly mParent As Wizard
        ''' <summary>
        ''' Starts False, so the first IsEnabled read always calculates the value.
        ''' </summary>
        Private mIsEnabledOk As Boolean
        Private mIsEnabled As Boolean

    End Class

End Class
