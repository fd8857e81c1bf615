Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
Friend Class IntegrationResources
  Private Shared resourceMan As Global.System.Resources.ResourceManager
  Private Shared resourceCulture As Global.System.Globalization.CultureInfo

  <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
  Friend Sub New()
    MyBase.New()
  End Sub

  '''<summary>
  '''  Returns the cached ResourceManager instance used by this class.
  '''</summary>
  <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
  Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
    Get
      If Object.ReferenceEquals(resourceMan, Nothing) Then
        Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("MelbeVik.IntegrationResources", GetType(IntegrationResources).Assembly)
        resourceMan = temp
      End If
      Return resourceMan
    End Get
  End Property

  '''<summary>
  '''  Overrides the current thread's CurrentUICulture property for all
  '''  resource lookups using this strongly typed resource class.
  '''</summary>
  <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
  Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
    Get
      Return resourceCulture
    End Get
    Set(ByVal value As Global.System.Globalization.CultureInfo)
      resourceCulture = value
    End Set
  End Property

  '''<summary>
  '''  Looks up a localized string similar to QuadeFen Xpress.
  '''</summary>
  Friend Shared ReadOnly Property ApplicationName() As String
    Get
      Return ResourceManager.GetString("ApplicationName", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Capture.
  '''</summary>
  Friend Shared ReadOnly Property CaptureTaskPaneTitle() As String
    Get
      Return ResourceManager.GetString("CaptureTaskPaneTitle", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Capture.
  '''</summary>
  Friend Shared ReadOnly Property CaptureTitle() As String
    Get
      Return ResourceManager.GetString("CaptureTitle", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Close.
  '''</summary>
  Friend Shared ReadOnly Property CloseTitle() As String
    Get
      Return ResourceManager.GetString("CloseTitle", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to QuadeFen Xpress.
  '''</summary>
  Friend Shared ReadOnly Property FormTitle() As String
    Get
      Return ResourceManager.GetString("FormTitle", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to &amp;About....
  '''</summary>
  Friend Shared ReadOnly Property HelpAboutMenuName() As String
    Get
      Return ResourceManager.GetString("HelpAboutMenuName", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Help.
  '''</summary>
  Friend Shared ReadOnly Property HelpTitle() As String
    Get
      Return ResourceManager.GetString("HelpTitle", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Next.
  '''</summary>
  Friend Shared ReadOnly Property NextTitle() As String
    Get
      Return ResourceManager.GetString("NextTitle", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Previous.
  '''</summary>
  Friend Shared ReadOnly Property PreviousTitle() As String
    Get
      Return ResourceManager.GetString("PreviousTitle", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Projects.
  '''</summary>
  Friend Shared ReadOnly Property ProjectsTitle() As String
    Get
      Return ResourceManager.GetString("ProjectsTitle", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Rules.
  '''</summary>
  Friend Shared ReadOnly Property RulesTitle() As String
    Get
      Return ResourceManager.GetString("RulesTitle", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Run.
  '''</summary>
  Friend Shared ReadOnly Property RunTitle() As String
    Get
      Return ResourceManager.GetString("RunTitle", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to &amp;Tools.
  '''</summary>
  Friend Shared ReadOnly Property ToolsMenuName() As String
    Get
      Return ResourceManager.GetString("ToolsMenuName", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Welcome.
  '''</summary>
  Friend Shared ReadOnly Property WelcomeTitle() As String
    Get
      Return ResourceManager.GetString("WelcomeTitle", resourceCulture)
    End Get
  End Property
End Class
