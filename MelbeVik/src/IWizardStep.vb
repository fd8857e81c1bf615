Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports System

''' <summary>
''' Describes the dirrection of travel through the wizard List
''' </summary>
''' <remarks></remarks>
Friend Enum MoveResult
    Success
    NoMore
    Cancelled
End Enum


''' <summary>
''' TStep must be a Control with a public parameterless constructor, so generic code can create
''' steps with New.
''' </summary>
Friend Interface IWizardStep(Of TStep As {New, IWizardStep(Of TStep), Control})

  Sub Initialize(ByVal controller As WizardStepController(Of TStep))

  ReadOnly Property IsValid() As Boolean

End Interface
