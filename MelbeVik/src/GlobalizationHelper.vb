' Shows message boxes with one process-wide MessageBoxOptions value, so callers set options such
' as right-to-left reading once instead of on every call.
Imports System.Windows.Forms

Public Class GlobalizationHelper
    Inherits InfiniteLeaseMarshalByRefObject

    Private Shared mMessageBoxOptions As MessageBoxOptions

    Public Shared Property MessageBoxOptions() As MessageBoxOptions
        Get
            Return mMessageBoxOptions
        End Get
        Set(ByVal value As MessageBoxOptions)
            mMessageBoxOptions = value
        End Set
    End Property


    Public Shared Function Show(ByVal [text] As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        ' Button1 is always the default button, and the final False leaves out the Help button.
        Show = MessageBox.Show(text, caption, buttons, icon, MessageBoxDefaultButton.Button1, mMessageBoxOptions, False)
    End Function
End Class
