' Stores user settings in a single XML document on disk, reached through one lazily created shared
' instance. Each section object (a SettingsBase) carries a separator-joined path. The getters and
' setters split that path into the IDs of nested SettingCollection elements under the Settings
' root, then find or create a Setting element whose ID is the value name and whose inner text is
' the value. Typed overloads convert to and from invariant-culture text and funnel into the string
' versions. Every write rewrites the whole file, while reads come from the document held in
' memory.
Option Explicit On
Option Strict On
Imports System.Xml
Imports System.Globalization
Imports System.IO

Public Class Settings

    Inherits InfiniteLeaseMarshalByRefObject

    Private Shared sCurrentInstance As Settings
    Private Shared sUserSettingsPath As String = Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "QuadeFen Ltd\QuadeFenXpress2008\Settings.xml")
    Private Shared sOldSettingsBorkedFile As String = Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "QuadeFen Ltd\QuadeFenXpress2008")

    Private mUserSettings As XmlDocument

    ''' <summary>
    ''' The instance is created on first access. The field initializers also build the General and
    ''' UserInterface section objects at that point; those constructors only compute their paths, so
    ''' they do not re-enter this property.
    ''' </summary>
    Public Shared ReadOnly Property CurrentInstance() As Settings

        Get
            If (sCurrentInstance Is Nothing) Then
                sCurrentInstance = New Settings()
            End If
            Return sCurrentInstance
        End Get

    End Property

    ''' <summary>
    ''' A missing file leaves an empty document. The Settings root is added later by
    ''' CheckFileValidity on the first read or write.
    ''' </summary>
    Private Sub New()

        Dim filePath As String = sUserSettingsPath

        mUserSettings = New XmlDocument
        If File.Exists(filePath) Then mUserSettings.Load(filePath)

    End Sub

#Region "Methods and Functions"

    Public ReadOnly Property General() As GeneralSettings
        Get
            Return mGeneral
        End Get
    End Property

    Public ReadOnly Property UserInterface() As UserInterfaceSettings
        Get
            Return mUserInterface
        End Get
    End Property

    ''' <summary>
    ''' Walks or builds the branch path, then updates or appends the named Setting element and
    ''' saves. For branch path "UserInterface" and name "MainFormState", the result is Settings &gt;
    ''' SettingCollection ID=UserInterface &gt; Setting ID=MainFormState, with the value as its
    ''' text.
    ''' </summary>
    Friend Sub SetSetting(ByVal branch As SettingsBase, ByVal name As String, ByVal value As String)

        Dim branchNames() As String = branch.Path.Split(Path.DirectorySeparatorChar)
        ' This must run before the root lookup below, because on an empty document
        ' GetElementsByTagName(ROOT_NAME)(0) would find no element.
        CheckFileValidity()

        ''Try to find the branch specified
        Dim rootElement As XmlElement = DirectCast(mUserSettings.GetElementsByTagName(ROOT_NAME)(0), XmlElement)
        Dim handledBranch As Boolean
        Dim branchElement As XmlElement

        For Each branchName As String In branchNames
            handledBranch = False
            ' GetElementsByTagName searches all descendants, not just children. The first
            ' SettingCollection with the right ID anywhere below the current element is taken, in
            ' document order.
            For Each node As XmlNode In rootElement.GetElementsByTagName(SETTINGCOLLECTION)
                If node.NodeType = XmlNodeType.Element AndAlso node.Attributes(SETTINGNAME).Value = branchName Then
                    handledBranch = True
                    rootElement = DirectCast(node, XmlElement)
                    Exit For
                End If
            Next
            If Not handledBranch Then
                ''Create branch as doesn't exist
                branchElement = mUserSettings.CreateElement(SETTINGCOLLECTION)
                branchElement.SetAttribute(SETTINGNAME, branchName)
                rootElement.AppendChild(branchElement)
                rootElement = branchElement
            End If
        Next

        ''Root element is now the node we want to insert our attribute eleemnt into
        ''Find pre-existing attribute in this branch
        Dim attributeElement As XmlElement = Nothing
        ' Only direct children are searched, so a same-ID setting inside a nested collection
        ' is not matched.
        For Each node As XmlNode In rootElement.ChildNodes
            If node.NodeType = XmlNodeType.Element AndAlso node.Name = SETTING AndAlso node.Attributes(SETTINGNAME).Value = name Then
                attributeElement = DirectCast(node, XmlElement)
                Exit For
            End If
        Next

        If attributeElement Is Nothing Then
            ''Create attribute as it doesn't exist
            attributeElement = mUserSettings.CreateElement(SETTING)
            attributeElement.SetAttribute(SETTINGNAME, name)
            rootElement.AppendChild(attributeElement)
        End If

        ' This replaces any earlier text, so writing the same name twice keeps a single element
        ' holding the latest value.
        attributeElement.InnerText = value

        'Check whether the directory exists
        Dim directoryPath As String = Path.GetDirectoryName(sUserSettingsPath)
        ' XmlDocument.Save does not create missing folders.
        ''Save our user settings xml document
        Try
            If Not Directory.Exists(directoryPath) Then Directory.CreateDirectory(directoryPath)
            mUserSettings.Save(sUserSettingsPath)
        Catch ex As IO.IOException
            ' Only IOException is handled here. If the path held in sOldSettingsBorkedFile exists
            ' as a file, it is deleted and the save is retried once; any error from that retry is
            ' swallowed, leaving the change only in memory.
            If File.Exists(sOldSettingsBorkedFile) Then
                'delete the old file and try again as a nicety
                Try
                    'delete the file
                    File.Delete(sOldSettingsBorkedFile)
                    Directory.CreateDirectory(directoryPath)
                    mUserSettings.Save(sUserSettingsPath)
                Catch exII As Exception
                    'fail silently
                End Try
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The numeric and Boolean overloads write invariant-culture text, so 1.5 is stored as "1.5"
    ''' whatever the user's locale, and True as "True".
    ''' </summary>
    Friend Sub SetSetting(ByVal branch As SettingsBase, ByVal name As String, ByVal value As Integer)

        SetSetting(branch, name, value.ToString(CultureInfo.InvariantCulture))

    End Sub

    Friend Sub SetSetting(ByVal branch As SettingsBase, ByVal name As String, ByVal value As Double)

        SetSetting(branch, name, value.ToString(CultureInfo.InvariantCulture))

    End Sub

    Friend Sub SetSetting(ByVal branch As SettingsBase, ByVal name As String, ByVal value As Boolean)

        SetSetting(branch, name, value.ToString(CultureInfo.InvariantCulture))

    End Sub

    ''' <summary>
    ''' Follows the same path walk as SetSetting but never creates anything. A missing branch or
    ''' setting returns False and leaves value untouched.
    ''' </summary>
    Friend Function TryGetSetting(ByVal branch As SettingsBase, ByVal name As String, ByRef value As String) As Boolean

        Dim branchNames() As String = branch.Path.Split(Path.DirectorySeparatorChar)
        CheckFileValidity()

        ''Traverse to the appropriate XML element
        Dim rootElement As XmlElement = DirectCast(mUserSettings.GetElementsByTagName(ROOT_NAME)(0), XmlElement)
        For Each branchName As String In branchNames
            Dim handledBranch As Boolean = False
            For Each node As XmlNode In rootElement.GetElementsByTagName(SETTINGCOLLECTION)
                If node.NodeType = XmlNodeType.Element AndAlso node.Attributes(SETTINGNAME).Value = branchName Then
                    handledBranch = True
                    rootElement = DirectCast(node, XmlElement)
                    Exit For
                End If
            Next
            If Not handledBranch Then Return False
        Next

        ''We should now be in the correct place in XML to look for our setting
        Dim settingElement As XmlElement = Nothing
        For Each node As XmlNode In rootElement.ChildNodes
            If node.NodeType = XmlNodeType.Element AndAlso node.Name = SETTING AndAlso node.Attributes(SETTINGNAME).Value = name Then
                settingElement = DirectCast(node, XmlElement)
                Exit For
            End If
        Next
        If settingElement Is Nothing Then Return False
        value = settingElement.InnerText
        Return True

    End Function

    Friend Function TryGetSetting(ByVal branch As SettingsBase, ByVal name As String, ByRef value As Integer) As Boolean

        Dim stringValue As String = String.Empty
        If Me.TryGetSetting(branch, name, stringValue) Then
            ' NumberStyles.Any accepts signs, thousands separators, currency symbols and
            ' surrounding white space, so " 1,234 " reads back as 1234. Unparsable text returns
            ' False and leaves value at 0.
            Return Integer.TryParse(stringValue, NumberStyles.Any, CultureInfo.InvariantCulture, value)
        Else
            Return False
        End If

    End Function

    Friend Function TryGetSetting(ByVal branch As SettingsBase, ByVal name As String, ByRef value As Double) As Boolean

        Dim stringValue As String = String.Empty
        If Me.TryGetSetting(branch, name, stringValue) Then
            Return Double.TryParse(stringValue, NumberStyles.Any, CultureInfo.InvariantCulture, value)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Adds an empty Settings root element when the document has none at top level, so later root
    ''' lookups find one. An existing root is left as is.
    ''' </summary>
    Private Sub CheckFileValidity()

        For Each node As XmlNode In mUserSettings.ChildNodes
            If node.NodeType = XmlNodeType.Element AndAlso node.Name = ROOT_NAME Then Return
        Next
        mUserSettings.AppendChild(mUserSettings.CreateElement(ROOT_NAME))

    End Sub

#End Region

#Region "Private Fields"

    Private Const ROOT_NAME As String = "Settings"

    Private Const SETTINGCOLLECTION As String = "SettingCollection"
    Private Const SETTING As String = "Setting"
    Private Const SETTINGNAME As String = "ID"

    Private mGeneral As New GeneralSettings
    Private mUserInterface As New UserInterfaceSettings

#End Region

End Class

'''<summary>
'''Provides a base class for a section of the XML settings document.
'''</summary>
'''<remarks>
''' Do not inherit from this class unless dealing with the Settings class.
'''</remarks>
Public Class SettingsBase

    Inherits InfiniteLeaseMarshalByRefObject

    Friend ReadOnly Property Path() As String
        Get
            Return mPath
        End Get
    End Property

    Private mPath As String

    ''' <summary>
    ''' Builds the section path by joining the parent's path and this name with the platform
    ''' directory separator, e.g. "General" for a top-level section or "UserInterface\Grid" for a
    ''' child on Windows. Settings splits on the same character, so a name containing it would
    ''' become extra nesting levels.
    ''' </summary>
    Protected Sub New(ByVal parent As SettingsBase, ByVal name As String)
        If parent Is Nothing Then
            mPath = name
        Else
            mPath = parent.Path & System.IO.Path.DirectorySeparatorChar & name
        End If
    End Sub

End Class
