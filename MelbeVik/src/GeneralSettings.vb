' Exposes the "General" section of the settings document as typed properties, each of which reads
' and writes one named value through the shared Settings.CurrentInstance. Getters fall back to a
' fixed default (empty string, empty array or zero) when the value is absent or, for numbers,
' cannot be parsed. Setters write straight through, so every assignment saves the settings file.
Option Strict On
Option Explicit On

''' <summary>
''' Contains a series of properties used to store sesssion-specific settings.
''' </summary>
''' <remarks>
''' This class should be accessed as a property of the Settings class, i.e. Settings.CurrentInstance.General
''' </remarks>
Public Class GeneralSettings
    Inherits SettingsBase

    Public Sub New()
        ' There is no parent, so the section path is just "General" and its values sit in one
        ' top-level SettingCollection element.
        MyBase.New(Nothing, "General")
    End Sub

    Public Property LastDatabase() As String
        Get
            Dim value As String = String.Empty
            If Settings.CurrentInstance.TryGetSetting(Me, "LastDatabase", value) Then
                Return value
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            Settings.CurrentInstance.SetSetting(Me, "LastDatabase", value)
        End Set
    End Property

    Public Property QuickText() As String()
        Get
            Dim value As String = String.Empty
            If Settings.CurrentInstance.TryGetSetting(Me, "QuickText", value) Then
                ' The lines are stored as one LF-joined string. CRLF is folded to LF first and
                ' blank lines are dropped, so setting {"a", "", "b"} reads back as {"a", "b"}.
                Return value.Replace(vbCrLf, vbLf).Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Else
                Return New String() {}
            End If
        End Get
        Set(ByVal value As String())
            Settings.CurrentInstance.SetSetting(Me, "QuickText", String.Join(vbLf, value))
        End Set
    End Property

    Public Property TestInteger() As Integer
        Get
            Dim value As Integer = 0
            ' Zero is returned both when the value is missing and when its text is not a valid
            ' integer.
            If Settings.CurrentInstance.TryGetSetting(Me, "TestInteger", value) Then
                Return value
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Integer)
            Settings.CurrentInstance.SetSetting(Me, "TestInteger", value)
        End Set
    End Property

    Public Property TestDouble() As Double
        Get
            Dim value As Double = 0
            If Settings.CurrentInstance.TryGetSetting(Me, "TestDouble", value) Then
                Return value
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Double)
            Settings.CurrentInstance.SetSetting(Me, "TestDouble", value)
        End Set
    End Property

End Class
