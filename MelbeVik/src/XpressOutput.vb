''' <summary>
''' Holds the values of one Xpress output field: its type, formula, result, current value, field
''' name, parent, full path and a path alias. Every value is a plain get/set property over a private
''' field with no checks or side effects. The assembly name is fixed at construction and read-only
''' afterwards. It derives from MarshalByRefObject, so callers in another application domain use the
''' instance by reference.
''' </summary>
Public Class XpressOutput
    Inherits MarshalByRefObject

    Private MyAssemblyName As String
    Private MyFieldType As XpressOutputTypes
    Private MyCurrentValue As String
    Private MyParent As String
    Private MyFullPath As String
    Private MyFormula As String
    Private MyResult As String
    Private MyFieldName As String
    Private mFullPathAlias As String


    Public Property Parent() As String
        Get
            Return MyParent
        End Get
        Set(ByVal value As String)
            MyParent = value
        End Set
    End Property
    Public Property FieldName() As String
        Get
            Return MyFieldName
        End Get
        Set(ByVal value As String)
            MyFieldName = value
        End Set
    End Property
    Public Property FullPath() As String
        Get
            Return MyFullPath
        End Get
        Set(ByVal value As String)
            MyFullPath = value
        End Set
    End Property
    Public Property FullPathAlias As String
        Get
            Return mFullPathAlias
        End Get
        Set(value As String)
            mFullPathAlias = value
        End Set
    End Property

    Public Property Formula() As String
        Get
            Return MyFormula
        End Get
        Set(ByVal value As String)
            MyFormula = value
        End Set
    End Property

    Public Property Result() As String
        Get
            Return MyResult
        End Get
        Set(ByVal value As String)
            MyResult = value
        End Set
    End Property

    Public Property FieldType() As XpressOutputTypes
        Get
            Return MyFieldType
        End Get
        Set(ByVal value As XpressOutputTypes)
            MyFieldType = value
        End Set
    End Property

    Public Property CurrentValue() As String
        Get
            Return MyCurrentValue
        End Get
        Set(ByVal value As String)
            MyCurrentValue = value
        End Set
    End Property

    Public ReadOnly Property AssemblyName() As String
        Get
            Return MyAssemblyName
        End Get
    End Property

    ''' <summary>
    ''' Only AssemblyName is set here; every other property stays Nothing or zero until a caller
    ''' assigns it.
    ''' </summary>
    Public Sub New(ByVal AssemblyName As String)
        MyAssemblyName = AssemblyName
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

End Class
