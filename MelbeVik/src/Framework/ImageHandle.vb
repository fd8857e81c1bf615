' Images are identified either by an in-memory System.Drawing.Image or by a name string, through
' two concrete subclasses of one abstract base. Because the base constructor is Friend, code
' outside this assembly cannot add new kinds of handle. Consumers must test the runtime type to
' tell which form they hold.
Imports System.Drawing

Namespace Framework

    '/// <summary>
    '/// Represents an image.
    '/// </summary>
    <System.Serializable()> _
    Public MustInherit Class ImageHandle

        ''' <summary>
        ''' Being Friend, this constructor keeps derivation inside this assembly.
        ''' </summary>
        Friend Sub New()

        End Sub

    End Class

    '/// <summary>
    '/// Represents a managed image.
    '/// </summary>
    <System.Serializable()> _
    Public Class ManagedImageHandle
        Inherits ImageHandle

        Public Sub New(ByVal image As Image)

            mImage = image

        End Sub

        Public ReadOnly Property Image() As Image
            Get
                Return mImage
            End Get
        End Property

        Private mImage As Image

    End Class

    '/// <summary>
    '/// Represents a standard framework image.
    '/// </summary>
    <System.Serializable()> _
    Public Class StandardImageHandle
        Inherits ImageHandle

        ''' <summary>
        ''' The name is stored exactly as given and is not checked here.
        ''' </summary>
        Public Sub New(ByVal imageName As String)

            mImageName = imageName

        End Sub

        Public ReadOnly Property ImageName() As String
            Get
                Return mImageName
            End Get
        End Property

        Private mImageName As String

    End Class

End Namespace
