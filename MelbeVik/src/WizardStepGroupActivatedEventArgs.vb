''' <summary>
''' Event data that carries the wizard step group that was activated. The group is fixed at
''' construction and can only be read through the WizardStepGroup property.
''' </summary>
Class WizardStepGroupActivatedEventArgs
    Inherits EventArgs

    Private mGroup As WizardStepGroup

    Public Sub New(ByVal wizardStepGroup As WizardStepGroup)

        '
        '   Set relevant information in this instance.
        '

        mGroup = wizardStepGroup

    End Sub

    Public ReadOnly Property WizardStepGroup() As WizardStepGroup
        Get
            Return mGroup
        End Get
    End Property

End Class
