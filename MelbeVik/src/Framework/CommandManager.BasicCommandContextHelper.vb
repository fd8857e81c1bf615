Namespace Framework

    Namespace Implementation

        '/// <summary>
        '/// Provides a basic context helper for a command.
        '/// </summary>
        Friend Class BasicCommandContextHelper
            Implements ICommandContextHelper

            '/// <summary>
            '/// Initializes a new instance of the BasicCommandContextHelper class.
            '/// </summary>
            Friend Sub New(ByVal title As String, ByVal image As ImageHandle)

                mTitle = title
                mImage = image

            End Sub

            '/// <summary>
            '/// Gets the image to display when the command is executed with the specified context.
            '/// </summary>
            Public Function GetImage(ByVal context As Object) As ImageHandle Implements ICommandContextHelper.GetImage
                ' The context is ignored, so every call returns the same title and image.
                Return mImage
            End Function

            '/// <summary>
            '/// Gets the title of the command.
            '/// </summary>
            Public Function GetTitle(ByVal context As Object) As String Implements ICommandContextHelper.GetTitle
                Return mTitle
            End Function

            '/// <summary>
            '/// Validates a command context.
            '/// </summary>
            Public Sub ValidateContext(ByVal context As Object) Implements ICommandContextHelper.ValidateContext
                ' Only a Nothing context is accepted, and any object throws. Commands that take a
                ' context need their own helper, registered through RegisterContextualCommand.
                If context IsNot Nothing Then
                    Throw New CommandContextInvalidException
                End If
            End Sub

            Private mTitle As String
            Private mImage As ImageHandle

        End Class

    End Namespace

End Namespace
