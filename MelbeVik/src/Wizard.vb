Friend Class Wizard

    ''' <summary>
    ''' Attempts to move to the next enabled step.
    ''' </summary>
    ''' <remarks>Returns True if successful</remarks>
    Public Function MoveNext() As Boolean

        'Get the current step group
        Dim currentGroup = GetCurrentGroup()
        'If it is nothing there are no enabled step groups to traverse
        If currentGroup Is Nothing Then Throw New InvalidOperationException()

        'Attempt to move the next step in the current step group
        Select Case currentGroup.MoveNext()

            Case MoveResult.Success
                'Successfuly moved so return true
                Return True

            ' A group's Activate succeeds only if it has an enabled step and is not already
            ' current, and it moves mGroupIndex itself. If no later group qualifies, the current
            ' group stays.
            Case MoveResult.NoMore
                'Moving beyond the last enabled step, so see if there is another valid step group to activate
                For I = mGroupIndex + 1 To mGroups.Count - 1
                    'If there are more enabled steps then return true
                    If mGroups(I).Activate Then Return True
                Next
                'No more enabled steps, so return false
                Return False

            ' A cancelled move leaves the current group unchanged.
            Case MoveResult.Cancelled
                Return False

        End Select

    End Function

    ''' <summary>
    ''' Attempts to move to the previous enabled step.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MovePrevious() As Boolean

        'Get the current step group
        Dim currentGroup = GetCurrentGroup()
        'If it is nothing there are no enabled step groups to traverse
        If currentGroup Is Nothing Then Throw New InvalidOperationException()

        'Attempt to move to the previous steps in the current step group
        If Not currentGroup.MovePrevious() Then
            'Moving before the first enabled step, so see if there is another valid step group to activate
            For I = mGroupIndex - 1 To 0 Step -1
                'If there are more enabled steps then return true
                If mGroups(I).Activate Then Return True
            Next
            'No more enabled steps, so return false
            Return False
        Else
            ' Stepping back into an earlier group lands on its first step, because group Activate
            ' always starts at index 0.
            Return True
        End If

    End Function

    ''' <summary>
    ''' Adds a step group to the wizard
    ''' </summary>
    ''' <remarks></remarks>
    Public Function AddGroup() As WizardStepGroup

        ' Adding a group does not make it current, so MoveNext and MovePrevious throw until some
        ' group has been activated.
        Dim group As New WizardStepGroup(Me)

        mGroups.Add(group)

        Return group

    End Function

    ''' <summary>
    ''' Returns the current step group or nothing if there are no enabled step groups
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetCurrentGroup() As WizardStepGroup

        ' mGroupIndex stays -1 until a group reports its activation.
        If mGroups.Count = 0 OrElse mGroupIndex < 0 Then Return Nothing
        Return mGroups(mGroupIndex)

    End Function

    ''' <summary>
    ''' Only a disabled current group matters. The first enabled group is activated through Activate,
    ''' so WizardStepGroupActivated is raised for it.
    ''' </summary>
    Friend Sub InternalNotifyGroupDisabled(ByVal source As WizardStepGroup)

        If mGroups.IndexOf(source) = mGroupIndex Then
            'Reinitialise the current group
            mGroupIndex = -1
            'Activate the first group that has enabled steps
            For I = 0 To mGroups.Count - 1
                If mGroups(I).Activate Then Exit For
            Next
        End If

    End Sub

    Friend Function InternalNotifyGroupActivated(ByVal source As WizardStepGroup) As Boolean

        Dim groupIndex = mGroups.IndexOf(source)
        ' Reactivating the current group raises no event and returns False.
        If groupIndex = mGroupIndex Then Return False
        ' The index is set before raising, so handlers calling GetCurrentGroup see the new group.
        ' WizardStepGroup.Activate has already activated the group's step 0 by this point.
        mGroupIndex = groupIndex

        RaiseEvent WizardStepGroupActivated(Me, New WizardStepGroupActivatedEventArgs(source))
        Return True

    End Function

    Friend Sub InternalNotifyStepActivated(ByVal source As WizardStep)

        RaiseEvent WizardStepActivated(Me, New WizardStepActivatedEventArgs(source))

    End Sub

    ''' <summary>
    ''' Keeps track of the current enabled step group
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly mGroups As New List(Of WizardStepGroup)
    ''' <summary>
    ''' Points to the index of the current enabled step group
    ''' </summary>
    ''' <remarks></remarks>
    Private mGroupIndex As Integer = -1
    Public Event WizardStepGroupActivated As EventHandler(Of WizardStepGroupActivatedEventArgs)
    Public Event WizardStepActivated As EventHandler(Of WizardStepActivatedEventArgs)

End Class
