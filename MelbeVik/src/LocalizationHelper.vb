' Converts input and output type enum values to and from their localized display names. It uses
' four dictionaries that are filled once in the shared constructor. Each pair holds the same five
' entries in opposite directions, so a display string read back from the UI converts to the enum
' it was made from. Lookups use Item, so an unmapped value or string throws KeyNotFoundException.
Imports System.Windows.Forms

Public Class LocalizationHelper

    Private Shared InputEnumToLocalizedDictionary As New Generic.Dictionary(Of XpressInputTypes, String)
    ''' <summary>
    ''' Ordinal comparison means the text must match exactly; a string that differs only in case or
    ''' in culture-equivalent characters is not found.
    ''' </summary>
    Private Shared InputLocalizedToEnumDictionary As New Generic.Dictionary(Of String, XpressInputTypes)(StringComparer.Ordinal)
    Private Shared OutputEnumToLocalizedDictionary As New Generic.Dictionary(Of XpressOutputTypes, String)
    Private Shared OutputLocalizedToEnumDictionary As New Generic.Dictionary(Of String, XpressOutputTypes)(StringComparer.Ordinal)

    ''' <summary>
    ''' Runs once before the class is first used, so the Strings values current at that moment are
    ''' kept for the whole process. If two of those strings had identical text, Add would throw and
    ''' type initialization would fail.
    ''' </summary>
    Shared Sub New()
        'Populate Input Dictionaries
        InputEnumToLocalizedDictionary.Add(XpressInputTypes.Text_Box, Strings.InputType_TextBox)
        InputEnumToLocalizedDictionary.Add(XpressInputTypes.Numeric_Text_Box, Strings.InputType_NumericTextBox)
        InputEnumToLocalizedDictionary.Add(XpressInputTypes.Drop_Down, Strings.InputType_DropDown)
        InputEnumToLocalizedDictionary.Add(XpressInputTypes.Spin_Button, Strings.InputType_SpinButton)
        InputEnumToLocalizedDictionary.Add(XpressInputTypes.Check_Box, Strings.InputType_CheckBox)

        InputLocalizedToEnumDictionary.Add(Strings.InputType_TextBox, XpressInputTypes.Text_Box)
        InputLocalizedToEnumDictionary.Add(Strings.InputType_NumericTextBox, XpressInputTypes.Numeric_Text_Box)
        InputLocalizedToEnumDictionary.Add(Strings.InputType_DropDown, XpressInputTypes.Drop_Down)
        InputLocalizedToEnumDictionary.Add(Strings.InputType_SpinButton, XpressInputTypes.Spin_Button)
        InputLocalizedToEnumDictionary.Add(Strings.InputType_CheckBox, XpressInputTypes.Check_Box)

        'Populate Output Dictionaries
        OutputEnumToLocalizedDictionary.Add(XpressOutputTypes.File_Name, Strings.Rule_Type_FileName)
        OutputEnumToLocalizedDictionary.Add(XpressOutputTypes.Configuration, Strings.Rule_Type_Configuration)
        OutputEnumToLocalizedDictionary.Add(XpressOutputTypes.Custom_Property, Strings.Rule_Type_CustomProperty)
        OutputEnumToLocalizedDictionary.Add(XpressOutputTypes.Dimension, Strings.Rule_Type_Dimension)
        OutputEnumToLocalizedDictionary.Add(XpressOutputTypes.Feature, Strings.Rule_Type_Feature)

        OutputLocalizedToEnumDictionary.Add(Strings.Rule_Type_FileName, XpressOutputTypes.File_Name)
        OutputLocalizedToEnumDictionary.Add(Strings.Rule_Type_Configuration, XpressOutputTypes.Configuration)
        OutputLocalizedToEnumDictionary.Add(Strings.Rule_Type_CustomProperty, XpressOutputTypes.Custom_Property)
        OutputLocalizedToEnumDictionary.Add(Strings.Rule_Type_Dimension, XpressOutputTypes.Dimension)
        OutputLocalizedToEnumDictionary.Add(Strings.Rule_Type_Feature, XpressOutputTypes.Feature)
    End Sub

    Public Shared Function GetInputLocalizedFromEnum(ByVal enumIn As XpressInputTypes) As String
        Return InputEnumToLocalizedDictionary.Item(enumIn)
    End Function

    ''' <summary>
    ''' Accepts only the exact localized strings captured in the shared constructor; any other text
    ''' throws.
    ''' </summary>
    Public Shared Function GetInputEnumFromLocalized(ByVal localizedIn As String) As XpressInputTypes
        Return InputLocalizedToEnumDictionary.Item(localizedIn)
    End Function

    Public Shared Function GetOutputLocalizedFromEnum(ByVal enumIn As XpressOutputTypes) As String
        Return OutputEnumToLocalizedDictionary.Item(enumIn)
    End Function

    Public Shared Function GetOutputEnumFromLocalized(ByVal localizedIn As String) As XpressOutputTypes
        Return OutputLocalizedToEnumDictionary.Item(localizedIn)
    End Function

End Class
