Option Strict On
Imports System.ComponentModel
Namespace PartInformation
    ''' <summary>
    ''' Holds an assembly name and the configuration chosen for it. MarshalByRefObject makes
    ''' remoting calls reach this instance by reference.
    ''' </summary>
    Public Class DriveConfig : Inherits MarshalByRefObject

        'member variables
        Dim MyAssemblyname, MyConfigName As String

        ' Read-Write Property for the Assembly name 
        Public Property AssemblyName() As String
            Get
                'return value of member variable
                Return MyAssemblyname
            End Get
            Set(ByVal value As String)
                'assign value to member variable
                MyAssemblyname = value
            End Set
        End Property

        ' Read-Write Property for the Config Name 
        Public Property ConfigName() As String
            Get
                'return value of member variable
                Return MyConfigName
            End Get
            Set(ByVal value As String)
                'assign value to member variable
                MyConfigName = value
            End Set
        End Property

        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Overrides Function InitializeLifetimeService() As Object
            ' Nothing gives an unlimited lease, so the remote instance is not released while a
            ' client still holds it.
            Return Nothing
        End Function

    End Class

End Namespace
