' Creates commands, stores them by name, and keeps each command's validity in step with the
' application's state. Every registration overload builds a Command and passes it to
' RegisterCommandCore, which rejects a duplicate name, stores the command, and checks it against
' the current state straight away. After that, each StateChanged event from the application
' re-checks every stored command against the new state. InvokeCommand and GetCommand look commands
' up by name, and case does not matter in that lookup.
Imports MelbeVik.Framework.Implementation

Namespace Framework

    Namespace Implementation

        '/// <summary>
        '/// Defines a service the enables components to participate in command management.
        '/// </summary>
        Friend NotInheritable Class CommandManager
            Implements ICommandManager

            ''' <summary>
            ''' The field is declared WithEvents, so assigning it here connects
            ''' mApplication_StateChanged to this application's StateChanged event.
            ''' </summary>
            Friend Sub New(ByVal application As IApplication)

                mApplication = application

            End Sub

            '/// <summary>
            '/// Gets the application owning this command manager.
            '/// </summary>
            Public ReadOnly Property Application() As IApplication Implements ICommandManager.Application
                Get
                    Return mApplication
                End Get
            End Property

            '/// <summary>
            '/// Registers a command with the command manager.
            '/// </summary>
            Public Function RegisterCommand(ByVal commandName As String, ByVal stateFilter As StateFilter, _
                  ByVal commandTitle As String, ByVal commandImage As ImageHandle) As ICommand Implements ICommandManager.RegisterCommand

                ' This overload makes the command enabled from the start.
                Return RegisterCommand(commandName, stateFilter, commandTitle, commandImage, True)

            End Function

            '/// <summary>
            '/// Registers a command with the command manager.
            '/// </summary>
            Public Function RegisterCommand(ByVal commandName As String, ByVal stateFilter As StateFilter, _
                  ByVal commandTitle As String, ByVal commandImage As ImageHandle, ByVal enabled As Boolean) As ICommand Implements ICommandManager.RegisterCommand

                ' BasicCommandContextHelper returns the same title and image whatever context it
                ' is given, so the display of this command never depends on context.
                Dim command = New Command(Me, commandName, stateFilter, enabled, New BasicCommandContextHelper(commandTitle, commandImage))
                RegisterCommandCore(command)
                Return command

            End Function

            '/// <summary>
            '/// Registers a contextual command with a command manager.
            '/// </summary>
            Public Function RegisterContextualCommand(ByVal commandName As String, ByVal stateFilter As StateFilter, _
                ByVal contextHelper As ICommandContextHelper, ByVal enabled As Boolean) As ICommand Implements ICommandManager.RegisterContextualCommand

                ' The caller's helper supplies the title, the image and the context validation, so
                ' these can change with each context.
                Dim command = New Command(Me, commandName, stateFilter, enabled, contextHelper)
                RegisterCommandCore(command)
                Return command

            End Function

            '/// <summary>
            '/// Registers a contextual command with a command manager.
            '/// </summary>
            Public Function RegisterContextualCommand(ByVal commandName As String, ByVal stateFilter As StateFilter, _
                    ByVal contextHelper As ICommandContextHelper) As ICommand Implements ICommandManager.RegisterContextualCommand

                ' This overload makes the command enabled from the start.
                Return RegisterContextualCommand(commandName, stateFilter, contextHelper, True)

            End Function

            ''' <summary>
            ''' The command is created before this check, so a rejected duplicate is simply
            ''' discarded. Names are compared without regard to case, so registering "Save" and then
            ''' "SAVE" throws ItemExistsException. The availability check comes after the add
            ''' because a new Command starts with IsValid False and only CheckAvailability sets it
            ''' from the state filter.
            ''' </summary>
            Private Sub RegisterCommandCore(ByVal command As Command)

                If mCommands.ContainsKey(command.Name) Then
                    Throw New ItemExistsException(command.Name)
                End If
                mCommands.Add(command.Name, command)
                command.CheckAvailability(mApplication.State)

            End Sub

            '/// <summary>
            '/// Invokes the state machine command with the specified name.
            '/// </summary>
            Public Function InvokeCommand(ByVal commandName As String, ByVal commandContext As Object) As Boolean Implements ICommandManager.InvokeCommand

                ' Returns False for an unknown name and for an unavailable command, and never
                ' throws for either case. It returns True only after Invoke has raised
                ' BeforeInvoke, Invoking and AfterInvoke in that order. An exception from any
                ' handler passes straight to the caller.
                Dim command As ICommand = GetCommand(commandName)
                If (command Is Nothing) Then
                    Return False
                End If

                If command.IsAvailable Then
                    command.Invoke(commandContext)
                Else
                    Return False
                End If

                Return True

            End Function

            ''' <summary>
            ''' Returns Nothing when no command has this name. The dictionary throws
            ''' ArgumentNullException if commandName is Nothing.
            ''' </summary>
            Friend Function GetCommand(ByVal commandName As String) As ICommand
                Dim command As Command = Nothing
                If (mCommands.TryGetValue(commandName, command)) Then
                    Return command
                Else
                    Return Nothing
                End If
            End Function

            Private WithEvents mApplication As IApplication
            ''' <summary>
            ''' OrdinalIgnoreCase makes both the duplicate check and every lookup ignore case.
            ''' </summary>
            Private mCommands As Dictionary(Of String, Command) = New Dictionary(Of String, Command)(System.StringComparer.OrdinalIgnoreCase)

            Private Sub mApplication_StateChanged(ByVal sender As Object, _
                  ByVal e As System.EventArgs) _
                Handles mApplication.StateChanged

                ' The state is read once, so every command is checked against the same array. Each
                ' command raises its change events only when its validity actually changes.
                Dim state() As System.Guid = mApplication.State
                For Each command As Command In mCommands.Values

                    command.CheckAvailability(state)

                Next

            End Sub

        End Class

    End Namespace

End Namespace
