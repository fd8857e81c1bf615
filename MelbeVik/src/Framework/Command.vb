Imports System.ComponentModel
Imports MelbeVik.Framework

Namespace Framework

    Namespace Implementation

        '/// <summary>
        '/// Defines a command as a component in the command registration.
        '/// </summary>
        Friend NotInheritable Class Command
            Implements ICommand

            '/// <summary>
            '/// Initializes a new instance of the Command class.
            '/// </summary>
            Friend Sub New(ByVal mgr As ICommandManager, ByVal name As String, _
                 ByVal stateFilter As StateFilter, ByVal enabled As Boolean, _
                 ByVal contextHelper As ICommandContextHelper)

                mManager = mgr
                mName = name
                mContextHelper = contextHelper

                ' A missing filter is replaced so that CheckAvailability never calls IsIncluded on
                ' Nothing.
                If (stateFilter Is Nothing) Then
                    mStateFilter = StateFilter.Empty
                Else
                    mStateFilter = stateFilter
                End If

                ' mIsValid stays False until CheckAvailability runs, so the command is unavailable
                ' until then.
                mIsEnabled = enabled
            End Sub

            '/// <summary>
            '/// Occurs after a command is invoked.
            '/// </summary>
            Public Custom Event AfterInvoke As CommandInvokeEventHandler
                AddHandler(ByVal value As CommandInvokeEventHandler)
                    mEvents.AddHandler(sAfterInvokeKey, value)
                End AddHandler
                RemoveHandler(ByVal value As CommandInvokeEventHandler)
                    mEvents.RemoveHandler(sAfterInvokeKey, value)
                End RemoveHandler
                RaiseEvent(ByVal sender As Object, ByVal e As CommandInvokeEventArgs)
                    SafeRaiseCommandInvokeEventHandler(sAfterInvokeKey, sender, e)
                End RaiseEvent
            End Event

            '/// <summary>
            '/// Occurs before a command is invoked.
            '/// </summary>
            Public Custom Event BeforeInvoke As CommandInvokeEventHandler
                AddHandler(ByVal value As CommandInvokeEventHandler)
                    mEvents.AddHandler(sBeforeInvokeKey, value)
                End AddHandler
                RemoveHandler(ByVal value As CommandInvokeEventHandler)
                    mEvents.RemoveHandler(sBeforeInvokeKey, value)
                End RemoveHandler
                RaiseEvent(ByVal sender As Object, ByVal e As CommandInvokeEventArgs)
                    SafeRaiseCommandInvokeEventHandler(sBeforeInvokeKey, sender, e)
                End RaiseEvent
            End Event

            '/// <summary>
            '/// Occurs when a command is invoked.
            '/// </summary>
            Public Custom Event Invoking As CommandInvokeEventHandler
                AddHandler(ByVal value As CommandInvokeEventHandler)
                    mEvents.AddHandler(sInvokingKey, value)
                End AddHandler
                RemoveHandler(ByVal value As CommandInvokeEventHandler)
                    mEvents.RemoveHandler(sInvokingKey, value)
                End RemoveHandler
                RaiseEvent(ByVal sender As Object, ByVal e As CommandInvokeEventArgs)
                    SafeRaiseCommandInvokeEventHandler(sInvokingKey, sender, e)
                End RaiseEvent
            End Event

            '/// <summary>
            '/// Occurs when the IsValid property changes.
            '/// </summary>
            Public Custom Event IsValidChanged As EventHandler
                AddHandler(ByVal value As EventHandler)
                    ' This event's handlers live under sIsValidChangedKey. Add, remove and raise
                    ' must all use that same key.
                    mEvents.AddHandler(sIsValidChangedKey, value)
                End AddHandler
                RemoveHandler(ByVal value As EventHandler)
                    mEvents.RemoveHandler(sIsValidChangedKey, value)
                End RemoveHandler
                RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
                    SafeRaiseEventHandler(sIsValidChangedKey, sender, e)
                End RaiseEvent
            End Event

            '/// <summary>
            '/// Occurs when the IsAvailable property changes.
            '/// </summary>
            Public Custom Event IsAvailableChanged As EventHandler
                AddHandler(ByVal value As EventHandler)
                    mEvents.AddHandler(sIsAvailableChangedKey, value)
                End AddHandler
                RemoveHandler(ByVal value As EventHandler)
                    mEvents.RemoveHandler(sIsAvailableChangedKey, value)
                End RemoveHandler
                RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
                    SafeRaiseEventHandler(sIsAvailableChangedKey, sender, e)
                End RaiseEvent
            End Event

            '/// <summary>
            '/// Occurs when the IsEnabled property changes.
            '/// </summary>
            Public Custom Event IsEnabledChanged As EventHandler
                AddHandler(ByVal value As EventHandler)
                    mEvents.AddHandler(sIsEnabledChangedKey, value)
                End AddHandler
                RemoveHandler(ByVal value As EventHandler)
                    mEvents.RemoveHandler(sIsEnabledChangedKey, value)
                End RemoveHandler
                RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
                    SafeRaiseEventHandler(sIsEnabledChangedKey, sender, e)
                End RaiseEvent
            End Event

            Private Sub SafeRaiseCommandInvokeEventHandler(ByVal key As Object, ByVal sender As Object, ByVal value As CommandInvokeEventArgs)

                ' EventHandlerList returns Nothing when no handler was added for the key. TryCast
                ' also gives Nothing for a delegate of another type, so in both cases nothing is
                ' called.
                Dim handler = TryCast(mEvents.Item(key), CommandInvokeEventHandler)
                If (handler IsNot Nothing) Then
                    handler(sender, value)
                End If

            End Sub

            Private Sub SafeRaiseEventHandler(ByVal key As Object, ByVal sender As Object, ByVal value As EventArgs)

                Dim handler = TryCast(mEvents.Item(key), EventHandler)
                If (handler IsNot Nothing) Then
                    handler(sender, value)
                End If

            End Sub

            '/// <summary>
            '/// Validates a command context.
            '/// </summary>
            Public Sub ValidateContext(ByVal context As Object) Implements ICommand.ValidateContext
                mContextHelper.ValidateContext(context)
            End Sub

            '/// <summary>
            '/// Gets the title to display when the command is executed with the specified context.
            '/// </summary>
            Public Function GetTitle(ByVal context As Object) As String Implements ICommand.GetTitle
                Return mContextHelper.GetTitle(context)
            End Function

            '/// <summary>
            '/// Gets the image to display when the command is executed with the specified context.
            '/// </summary>
            Public Function GetImage(ByVal context As Object) As ImageHandle Implements ICommand.GetImage
                Return mContextHelper.GetImage(context)
            End Function

            '/// <summary>
            '/// Invokes the command with the specified execution context.
            '/// </summary>
            Public Sub Invoke(ByVal context As Object) Implements ICommand.Invoke

                ' One args object is shared by all three events, which are raised in order:
                ' before, during, after. Events are only raised here, never caught, so an
                ' exception from a handler skips the events after it.
                Dim e As CommandInvokeEventArgs = New CommandInvokeEventArgs(context)
                RaiseEvent BeforeInvoke(Me, e)
                RaiseEvent Invoking(Me, e)
                RaiseEvent AfterInvoke(Me, e)

            End Sub

            '/// <summary>
            '/// Gets or sets a value that indicates whether the command is enabled.
            '/// </summary>
            Public Property IsEnabled As Boolean Implements ICommand.IsEnabled

                Get
                    Return mIsEnabled
                End Get

                Set(ByVal value As Boolean)

                    ' Assigning the current value raises no events.
                    If (value = mIsEnabled) Then
                        Return
                    End If
                    Dim preAvailability As Boolean = IsAvailable
                    mIsEnabled = value
                    RaiseEvent IsEnabledChanged(Me, System.EventArgs.Empty)
                    If (preAvailability <> IsAvailable) Then
                        RaiseEvent IsAvailableChanged(Me, System.EventArgs.Empty)
                    End If

                End Set

            End Property

            '/// <summary>
            '/// Gets a value that indicates whether the command is currently valid.
            '/// </summary>
            Public ReadOnly Property IsValid() As Boolean Implements ICommand.IsValid
                Get
                    Return mIsValid
                End Get
            End Property

            '/// <summary>
            '/// Gets a value that indicates whether the command is currently available.
            '/// </summary>
            Public ReadOnly Property IsAvailable() As Boolean Implements ICommand.IsAvailable
                Get
                    ' Availability needs both the caller's enabled flag and a state the filter
                    ' includes.
                    Return (mIsEnabled AndAlso mIsValid)
                End Get
            End Property

            '/// <summary>
            '/// Gets the command manager with which the command is associated.
            '/// </summary>
            Public ReadOnly Property Manager() As ICommandManager Implements ICommand.Manager
                Get
                    Return mManager
                End Get
            End Property

            '/// <summary>
            '/// Gets the unique name of the command.
            '/// </summary>
            Public ReadOnly Property Name() As String Implements ICommand.Name
                Get
                    Return mName
                End Get
            End Property

            '/// <summary>
            '/// Gets the state filter of the command.
            '/// </summary>
            Public ReadOnly Property StateFilter() As StateFilter Implements ICommand.StateFilter
                Get
                    Return mStateFilter
                End Get
            End Property

            Friend Sub CheckAvailability(ByVal applicationState() As System.Guid)

                Dim preAvailability As Boolean = IsAvailable
                Dim isCmdValid = mStateFilter.IsIncluded(applicationState)
                ' Nothing is raised when validity is unchanged. IsAvailableChanged fires only when
                ' enabled-and-valid actually flips. For example, a disabled command that becomes
                ' valid raises IsValidChanged but not IsAvailableChanged.
                If (isCmdValid = mIsValid) Then
                    Return
                End If
                mIsValid = isCmdValid
                RaiseEvent IsValidChanged(Me, System.EventArgs.Empty)
                If (preAvailability <> IsAvailable) Then
                    RaiseEvent IsAvailableChanged(Me, System.EventArgs.Empty)
                End If

            End Sub

            Private mManager As ICommandManager
            Private mName As String
            Private mContextHelper As ICommandContextHelper
            Private mStateFilter As StateFilter
            Private mIsEnabled As Boolean
            Private mIsValid As Boolean
            ''' <summary>
            ''' Each command keeps its own handler list. The shared keys below only identify the
            ''' event slots within it.
            ''' </summary>
            Private mEvents As EventHandlerList = New System.ComponentModel.EventHandlerList
            Private Shared sAfterInvokeKey As Object = New Object
            Private Shared sBeforeInvokeKey As Object = New Object
            Private Shared sInvokingKey As Object = New Object
            Private Shared sIsAvailableChangedKey As Object = New Object
            Private Shared sIsEnabledChangedKey As Object = New Object
            Private Shared sIsValidChangedKey As Object = New Object

        End Class

    End Namespace

End Namespace

Namespace Framework

    '/// <summary>
    '/// Provides data for a state machine command-related event.
    '/// </summary>
    <Serializable()> _
    Public Class CommandInvokeEventArgs
        Inherits System.EventArgs

        '/// <summary>
        '/// Initializes a new instance of the CommandInvokeEventArgs class.
        '/// </summary>
        Public Sub New(ByVal commandContext As Object)

            Me.mContext = commandContext

        End Sub

        '/// <summary>
        '/// Gets the state machine command context (if any).
        '/// </summary>
        Public ReadOnly Property CommandContext() As Object
            Get
                Return mContext
            End Get
        End Property

        Private mContext As Object

    End Class

End Namespace
