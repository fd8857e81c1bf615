Imports System.Runtime.Serialization
Namespace Framework

    '/// <summary>
    '/// This exception is thrown when an attempt to register a component or initialize an application services fails because the item already exists.
    '/// </summary>
    <System.Serializable()> _
    Public Class ItemExistsException
        Inherits System.Exception

        '/// <summary>
        '/// Initializes a new instance of the ItemExistsException class.
        '/// </summary>
        Public Sub New(ByVal name As String)

            mName = name

        End Sub

        '/// <summary>
        '/// Generates an error message providing more information about the specific exception.
        '/// </summary>
        Public Overrides ReadOnly Property Message() As String
            Get
                ' The message is rebuilt on every read from the resource text and the stored name.
                ' Nothing is passed to the base constructor, so the text follows the resource
                ' culture at the time of reading.
                Return String.Format(ExceptionResources.ExNameInUse, mName)
            End Get
        End Property

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            ' The "mName" key must match the one written in GetObjectData, or deserialization
            ' fails.
            mName = CType(info.GetValue("mName", GetType(String)), String)
        End Sub

        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context) ' Serialize data of 'Exception' class
            ' Stores the name under the key that the serialization constructor reads back.
            info.AddValue("mName", mName)
        End Sub

        Private mName As String

    End Class

    '/// <summary>
    '/// This exception is thrown when an attempt to initialize an application service fails because a required service isn't present.
    '/// </summary>
    <System.Serializable()> _
    Public Class RequiredServiceException
        Inherits System.Exception

        '/// <summary>
        '/// Initializes a new instance of the RequiredServiceException class.
        '/// </summary>
        Public Sub New(ByVal serviceName As String)
            ' Here the message is formatted once, at construction, with the resource culture in
            ' effect at that time.
            MyBase.New(String.Format(ExceptionResources.ExRequiredService, serviceName))

            mServiceName = serviceName

        End Sub

        '/// <summary>
        '/// Initializes a new instance of the RequiredServiceException class.
        '/// </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)

            ' "mServiceName" must match the key written in GetObjectData.
            mServiceName = info.GetString("mServiceName")
        End Sub

        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)
            info.AddValue("mServiceName", mServiceName)

        End Sub

        '/// <summary>
        '/// Gets the name of the service that was not found.
        '/// </summary>
        Public ReadOnly Property ServiceName() As String
            Get
                Return mServiceName
            End Get
        End Property

        Private mServiceName As String

    End Class

    '/// <summary>
    '/// This exception is thrown when an attempt is made to start a wizard that is already running.
    '/// </summary>
    <System.Serializable()> _
    Public Class WizardRunningException
        Inherits System.Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    '/// <summary>
    '/// This exception is thrown when a state machine command is invoked that isn't registered.
    '/// </summary>
    <System.Serializable()> _
    Public Class CommandNotRegisteredException
        Inherits System.Exception

        '/// <summary>
        '/// Initializes a new instance of the CommandNotRegistered() class.
        '/// </summary>
        Public Sub New(ByVal commandName As String)
            ' MyBase.New has to come first in a constructor, so the message comes from a Shared
            ' helper instead of from instance code.
            MyBase.New(GetMessage(commandName))
        End Sub

        '/// <summary>
        '/// Initializes a new instance of the CommandNotRegistered() class.
        '/// </summary>
        Public Sub New(ByVal commandName As String, ByVal inner As Exception)
            MyBase.New(GetMessage(commandName), inner)
        End Sub

        '/// <summary>
        '/// Initializes a new instance of the CommandNotRegistered() class.
        '/// </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' No extra fields are kept, so the base class restores everything.
            MyBase.New(info, context)
        End Sub

        Private Shared Function GetMessage(ByVal commandName As String) As String
            Return String.Format(ExceptionResources.ExCommandNotRegistered, commandName)
        End Function

    End Class

    '/// <summary>
    '/// This exception is thrown when a state machine command context is unrecognized.
    '/// </summary>
    <System.Serializable()> _
    Public Class CommandContextInvalidException
        Inherits System.Exception

        '/// <summary>
        '/// Initializes a new instance of the CommandContextInvalidException class.
        '/// </summary>
        Public Sub New()
            ' The message is fixed; nothing about the rejected context is recorded.
            MyBase.New(ExceptionResources.ExInvalidCommandContext)
        End Sub

        '/// <summary>
        '/// Initializes a new instance of the CommandContextInvalidException class.
        '/// </summary>
        Public Sub New(ByVal inner As Exception)
            MyBase.New(ExceptionResources.ExInvalidCommandContext, inner)
        End Sub

        '/// <summary>
        '/// Initializes a new instance of the CommandContextInvalidException class.
        '/// </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    '/// <summary>
    '/// This exception is thrown when a state machine command is invoked that is unavailable.
    '/// </summary>
    <System.Serializable()> _
    Public Class CommandUnavailableException
        Inherits System.Exception

        '/// <summary>
        '/// Initializes a new instance of the CommandUnavailableException class.
        '/// </summary>
        Public Sub New(ByVal commandName As String)

            MyBase.New(GetMessage(commandName))

        End Sub

        '/// <summary>
        '/// Initializes a new instance of the CommandUnavailableException class.
        '/// </summary>
        Public Sub New(ByVal commandName As String, ByVal inner As Exception)

            MyBase.New(GetMessage(commandName), inner)

        End Sub

        '/// <summary>
        '/// Initializes a new instance of the CommandUnavailableException class.
        '/// </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)

        End Sub

        ''' <summary>
        ''' Formats the resource text with the command name as argument 0.
        ''' </summary>
        Private Shared Function GetMessage(ByVal commandName As String) As String
            Return String.Format(ExceptionResources.ExCommandUnavailable, commandName)
        End Function

    End Class

End Namespace
