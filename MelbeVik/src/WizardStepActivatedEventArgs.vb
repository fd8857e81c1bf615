''' <summary>
''' Event data that carries the wizard step that was activated. The step is supplied once through
''' the constructor and exposed read-only.
''' </summary>
Class WizardStepActivatedEventArgs
    Inherits EventArgs

    Private mStep As WizardStep

    Public Sub New(ByVal wizardStep As WizardStep)

        '
        '   Set relevant information in this instance.
        '

        mStep = wizardStep

    End Sub

    Public ReadOnly Property WizardStep() As WizardStep
        Get
            Return mStep
        End Get
    End Property

End Class
