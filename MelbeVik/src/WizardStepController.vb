Option Explicit On
Option Strict On

''' <summary>
''' Provides a non-generic base class for the <see cref="WizardStepController(Of TStep)">WizardStepController</see>, in order to more easily store reference to instances of it.
''' </summary>
''' <remarks>
''' You should never reference instances of this class.
''' </remarks>
Friend MustInherit Class WizardStepController

    ''' <summary>
    ''' Called when the class is instantiated.
    ''' </summary>
    Protected Sub New()
    End Sub

End Class

''' <summary>
''' Links one step control to its owning WizardStep and carries the request to leave that step.
''' </summary>
Friend Class WizardStepController(Of TStep As {System.Windows.Forms.Control, IWizardStep(Of TStep), New})
    Inherits WizardStepController

    Public Event NextStepRequested As System.ComponentModel.CancelEventHandler

    Private mStep As WizardStep(Of TStep)

    Friend Sub New(ByVal ownerStep As WizardStep(Of TStep))
        mStep = ownerStep
    End Sub

    Public ReadOnly Property WizardStep() As WizardStep(Of TStep)
        Get
            Return mStep
        End Get
    End Property

    Friend Function NotifyNextStepRequested() As Boolean

        ' Any handler that sets Cancel blocks the move. With no handlers attached, the result
        ' is True.
        Dim e As New System.ComponentModel.CancelEventArgs()
        RaiseEvent NextStepRequested(Me, e)
        Return Not e.Cancel

    End Function

End Class
