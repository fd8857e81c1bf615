'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class ExceptionResources

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("MelbeVik.ExceptionResources", GetType(ExceptionResources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property ExCommandNotRegistered() As String
        Get
            Return ResourceManager.GetString("ExCommandNotRegistered", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ExCommandUnavailable() As String
        Get
            Return ResourceManager.GetString("ExCommandUnavailable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ExDatabaseOpen() As String
        Get
            Return ResourceManager.GetString("ExDatabaseOpen", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ExDatabaseValidation() As String
        Get
            Return ResourceManager.GetString("ExDatabaseValidation", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ExDatabaseVersion() As String
        Get
            Return ResourceManager.GetString("ExDatabaseVersion", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ExInvalidCommandContext() As String
        Get
            Return ResourceManager.GetString("ExInvalidCommandContext", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ExNameInUse() As String
        Get
            Return ResourceManager.GetString("ExNameInUse", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ExNoVisual() As String
        Get
            Return ResourceManager.GetString("ExNoVisual", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ExRequiredService() As String
        Get
            Return ResourceManager.GetString("ExRequiredService", resourceCulture)
        End Get
    End Property

End Class
