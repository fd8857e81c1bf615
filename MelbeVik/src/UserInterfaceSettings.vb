' Exposes the "UserInterface" settings section through Settings.CurrentInstance, with fixed
' defaults when a value is absent.
Option Explicit On
Option Strict On

Public Class UserInterfaceSettings
    Inherits SettingsBase

    Public Sub New()
        MyBase.New(Nothing, "UserInterface")
    End Sub

    Public Property MainFormState() As String
        Get

            Dim value As String = String.Empty

            If Settings.CurrentInstance.TryGetSetting(Me, "MainFormState", value) Then
                Return value
            Else
                ' This default is returned whenever no MainFormState value has been saved yet.
                Return "CloseAndSaveAll"
            End If

        End Get
        Set(ByVal value As String)
            Settings.CurrentInstance.SetSetting(Me, "MainFormState", value)
        End Set
    End Property

    Public ReadOnly Property IsCapturingTextboxReadonly() As Boolean
        Get

            Dim value As Integer = 0

            ' A missing or unparsable value counts as True. A stored 0 gives False and any other
            ' integer gives True.
            If Not Settings.CurrentInstance.TryGetSetting(Me, "CapturingTextboxReadonly", value) Then Return True

            If value = 0 Then
                Return False
            Else
                Return True
            End If

        End Get
    End Property

End Class
