' Serves the program's user-facing text from an embedded resource table, with one read-only Shared
' property per resource key. Every string property calls GetString on a single ResourceManager and
' passes the culture held in the other shared field. The ResourceManager property builds that
' manager on first use and keeps it. While that culture is Nothing, each lookup follows the
' calling thread's CurrentUICulture; once Culture is set, every later lookup from any thread uses
' it instead. No call order is required, because whichever property is read first builds the
' manager on demand.
Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Friend Class Strings
    
    ''' <summary>
    ''' Holds the one ResourceManager after the ResourceManager getter has built it. It stays
    ''' Nothing until the first lookup, so the embedded resources are not touched until some text is
    ''' actually read.
    ''' </summary>
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    ''' <summary>
    ''' Culture override shared by every lookup in the process. It starts as Nothing, and GetString
    ''' given Nothing resolves against the current thread's CurrentUICulture. Until this field is
    ''' set, two threads with different UI cultures can therefore read the same property and get
    ''' different languages.
    ''' </summary>
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' ReferenceEquals tests for an unset field without going through any overloaded
            ' equality operator. There is no lock, so two threads arriving at once can each
            ' construct a manager. The later assignment is the one kept, and both instances read
            ' the same embedded resources.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                ' The base name "MelbeVik.Strings" must equal the name the embedded .resources
                ' file carries in this assembly, made of the root namespace and the resource
                ' file name. If either is renamed without the other, the first lookup throws
                ' MissingManifestResourceException instead of returning text. Culture-specific
                ' satellite assemblies are located from this same assembly and base name, so
                ' they must use the same base name too.
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("MelbeVik.Strings", GetType(Strings).Assembly)
                ' The field is assigned only after the constructor returns. If construction
                ' throws, the field stays Nothing and the next access tries again instead of
                ' holding an unfinished object.
                resourceMan = temp
            End If
            ' After the first call this returns the same instance every time. The ResourceManager
            ' keeps each culture's resource set once loaded, so later string reads do not reopen
            ' the embedded stream.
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
        Set
            resourceCulture = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each property below runs a fresh lookup on every access and caches nothing, so a read after
    ''' Culture changes yields the text for the new culture. If the key is absent from the chosen
    ''' culture, the lookup falls back through parent cultures to the assembly's default resources.
    ''' If the key is absent there too, the result is Nothing.
    ''' </summary>
    Friend Shared ReadOnly Property AddIN_MenuHelperText() As String
        Get
            ' The key literal must match the resource name exactly, including letter case, because
            ' the manager's IgnoreCase is left at its default of False. Renaming the property does
            ' not change which entry is read; only this string does.
            Return ResourceManager.GetString("AddIN_MenuHelperText", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' A key missing from every culture yields Nothing rather than an exception. Visual Basic's
    ''' &amp; operator treats Nothing as an empty string, so such a gap shows up as absent text
    ''' rather than a crash.
    ''' </summary>
    Friend Shared ReadOnly Property An_Unknown_Error_Occurred_Selecting_this_Dimension() As String
        Get
            Return ResourceManager.GetString("An_Unknown_Error_Occurred_Selecting_this_Dimension", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' A short key with no prefix, read like every other. Its value depends only on the culture in
    ''' effect and is the same for every caller that reads this property under that culture.
    ''' </summary>
    Friend Shared ReadOnly Property Create() As String
        Get
            Return ResourceManager.GetString("Create", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' This key and the NameInUse key below are two separate entries for two different rejection
    ''' cases. Callers choose which one to read; this class holds no link between them.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCapture_UnableAddCustomPropertyIllegalChars() As String
        Get
            Return ResourceManager.GetString("ctlCapture_UnableAddCustomPropertyIllegalChars", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The lookup runs independently of the IllegalChars entry above. A culture may translate one
    ''' and not the other, and each then falls back to default resources on its own.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCapture_UnableAddCustomPropertyNameInUse() As String
        Get
            Return ResourceManager.GetString("ctlCapture_UnableAddCustomPropertyNameInUse", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The ctlCaptureModel_ prefix is part of each key string, not a namespace. Moving a property
    ''' elsewhere in this class has no effect, but renaming the prefix in the literal requires the
    ''' resource entry to be renamed identically.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModel_DimensionsRootNodeText() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModel_DimensionsRootNodeText", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Shares its suffix with DWDrawings_lblDrawingName_Text further down, but the two are separate
    ''' keys and may hold different texts. Editing one resource entry leaves the other unchanged.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModel_DWDrawings_lblDrawingName_Text() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModel_DWDrawings_lblDrawingName_Text", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Add and Update are read from separate entries. A caller that switches one caption between
    ''' them reads whichever property matches, and each read is a fresh lookup under the current
    ''' culture.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModel_FeatsDimsAddButton_Add() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModel_FeatsDimsAddButton_Add", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Independent of the Add entry above, so a culture missing this key falls back for Update
    ''' alone while Add still shows its translated text.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModel_FeatsDimsAddButton_Update() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModel_FeatsDimsAddButton_Update", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Like the dimensions root node key above, this returns the stored text unchanged. Any
    ''' fallback applies to this key alone.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModel_FeaturesRootNodeText() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModel_FeaturesRootNodeText", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Header description and header text are stored as two keys per screen, and each is looked up
    ''' on its own. A culture must supply both to show a fully translated header.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModel_HeaderDescription() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModel_HeaderDescription", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlCaptureModel_HeaderText() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModel_HeaderText", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Its key differs from FeatureManager_Name_Already_Used and
    ''' ctlCapture_UnableAddCustomPropertyNameInUse, so the three messages can be worded differently
    ''' even though their names are similar.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModel_NameAlreadyUsed() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModel_NameAlreadyUsed", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Message and title for the same confirmation are separate keys. If only one is translated for
    ''' a culture, the other falls back to the default-resource text independently, and the two can
    ''' then appear in different languages.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModel_RemoveDimensionMessage() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModel_RemoveDimensionMessage", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlCaptureModel_RemoveDimensionTitle() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModel_RemoveDimensionTitle", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Same message-and-title split as the dimension removal pair above, read through its own two
    ''' keys.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModel_RemoveFeatureMessage() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModel_RemoveFeatureMessage", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlCaptureModel_RemoveFeatureTitle() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModel_RemoveFeatureTitle", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Message key for a confirmation whose title is the next property. The lookup here knows
    ''' nothing of the title entry.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModel_UncapCPConfirmMessage() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModel_UncapCPConfirmMessage", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlCaptureModel_UncapCPConfirmTitle() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModel_UncapCPConfirmTitle", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Header pair for the list screen, separate from the ctlCaptureModel_ header keys above even
    ''' though the prefix begins the same way.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModelList_HeaderDescription() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModelList_HeaderDescription", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlCaptureModelList_HeaderText() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModelList_HeaderText", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The base description key and the suffixed variants below it are independent entries. Reading
    ''' one never substitutes another, so a culture missing the _Configurations variant falls back
    ''' to default resources for that variant only, while the base text may still be translated.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModelProperties_HeaderDescription() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModelProperties_HeaderDescription", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlCaptureModelProperties_HeaderDescription_Configurations() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModelProperties_HeaderDescription_Configurations", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlCaptureModelProperties_HeaderDescription_CustomProperties() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModelProperties_HeaderDescription_CustomProperties", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The longest variant key in this group. Only exact equality with the resource entry's name
    ''' matters, not its length.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModelProperties_HeaderDescription_Dimensions_and_Features() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModelProperties_HeaderDescription_Dimensions_and_Features", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlCaptureModelProperties_HeaderDescription_Drawings() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModelProperties_HeaderDescription_Drawings", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Header text for the properties screen, paired with the several description variants above;
    ''' nothing in this class ties a description variant to this text.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModelProperties_HeaderText() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModelProperties_HeaderText", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Returned as stored. Nothing here inserts a parameter name or any other value into the text.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCaptureModelProperties_ParameterExists() As String
        Get
            Return ResourceManager.GetString("ctlCaptureModelProperties_ParameterExists", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Header pair for another screen; its description and text keys follow the same two-entry
    ''' layout as the other screens.
    ''' </summary>
    Friend Shared ReadOnly Property ctlCreate_HeaderDescription() As String
        Get
            Return ResourceManager.GetString("ctlCreate_HeaderDescription", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlCreate_HeaderText() As String
        Get
            Return ResourceManager.GetString("ctlCreate_HeaderText", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlForm_HeaderDescription() As String
        Get
            Return ResourceManager.GetString("ctlForm_HeaderDescription", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlForm_HeaderText() As String
        Get
            Return ResourceManager.GetString("ctlForm_HeaderText", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The ctlForm_ validation messages are three independent keys for three conditions. This class
    ''' returns text only and does not check input length, uniqueness or deletion itself.
    ''' </summary>
    Friend Shared ReadOnly Property ctlForm_InputAlreadyExists() As String
        Get
            Return ResourceManager.GetString("ctlForm_InputAlreadyExists", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlForm_InputTooShort() As String
        Get
            Return ResourceManager.GetString("ctlForm_InputTooShort", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlForm_UnabletoDeleteInput() As String
        Get
            Return ResourceManager.GetString("ctlForm_UnabletoDeleteInput", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Error text for a different screen prefix (ctlFormAddInput_) than the ctlForm_ messages
    ''' above, so it is read from its own entry.
    ''' </summary>
    Friend Shared ReadOnly Property ctlFormAddInput_ErrorMessage() As String
        Get
            Return ResourceManager.GetString("ctlFormAddInput_ErrorMessage", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Header pair whose prefix ctlFormControl_ differs from ctlForm_. The keys share a start but
    ''' are unrelated entries.
    ''' </summary>
    Friend Shared ReadOnly Property ctlFormControl_HeaderDescription() As String
        Get
            Return ResourceManager.GetString("ctlFormControl_HeaderDescription", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlFormControl_HeaderText() As String
        Get
            Return ResourceManager.GetString("ctlFormControl_HeaderText", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Tooltip keys exist one per input kind, mirroring the InputType_ display-name keys further
    ''' down. The two sets are separate entries, so a tooltip and its display name can be translated
    ''' independently.
    ''' </summary>
    Friend Shared ReadOnly Property ctlInputControl_InputTypes_CheckBox_Tooltip() As String
        Get
            Return ResourceManager.GetString("ctlInputControl_InputTypes_CheckBox_Tooltip", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlInputControl_InputTypes_DropDown_Tooltip() As String
        Get
            Return ResourceManager.GetString("ctlInputControl_InputTypes_DropDown_Tooltip", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The plain NumericTextBox tooltip and the NoMinMax variant below are separate keys. Which one
    ''' a caller shows is decided by the caller; this class has no notion of minimum or maximum.
    ''' </summary>
    Friend Shared ReadOnly Property ctlInputControl_InputTypes_NumericTextBox_Tooltip() As String
        Get
            Return ResourceManager.GetString("ctlInputControl_InputTypes_NumericTextBox_Tooltip", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Falls back on its own when missing from a culture, independently of the plain numeric
    ''' tooltip entry above.
    ''' </summary>
    Friend Shared ReadOnly Property ctlInputControl_InputTypes_NumericTextBox_Tooltip_NoMinMax() As String
        Get
            Return ResourceManager.GetString("ctlInputControl_InputTypes_NumericTextBox_Tooltip_NoMinMax", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlInputControl_InputTypes_SpinButton_Tooltip() As String
        Get
            Return ResourceManager.GetString("ctlInputControl_InputTypes_SpinButton_Tooltip", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlInputControl_InputTypes_TextBox_Tooltip() As String
        Get
            Return ResourceManager.GetString("ctlInputControl_InputTypes_TextBox_Tooltip", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The base header keys and their _TestMode variants are four separate entries. Switching a
    ''' screen into the test variant means reading different properties, not passing a flag here.
    ''' </summary>
    Friend Shared ReadOnly Property ctlInputForm_HeaderDescription() As String
        Get
            Return ResourceManager.GetString("ctlInputForm_HeaderDescription", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlInputForm_HeaderDescription_TestMode() As String
        Get
            Return ResourceManager.GetString("ctlInputForm_HeaderDescription_TestMode", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlInputForm_HeaderText() As String
        Get
            Return ResourceManager.GetString("ctlInputForm_HeaderText", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlInputForm_HeaderText_TestMode() As String
        Get
            Return ResourceManager.GetString("ctlInputForm_HeaderText_TestMode", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The key keeps the mixed casing "OutPut". Lookup is case-sensitive, so the resource entry
    ''' must carry exactly the same casing or this returns Nothing.
    ''' </summary>
    Friend Shared ReadOnly Property ctlInputForm_InvalidOutPutCharacters() As String
        Get
            Return ResourceManager.GetString("ctlInputForm_InvalidOutPutCharacters", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Header pair for the reporting screen. These are distinct from the many Reporting_ message
    ''' keys further down, which have no ctl prefix.
    ''' </summary>
    Friend Shared ReadOnly Property ctlReporting_HeaderDescription() As String
        Get
            Return ResourceManager.GetString("ctlReporting_HeaderDescription", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlReporting_HeaderText() As String
        Get
            Return ResourceManager.GetString("ctlReporting_HeaderText", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Header pair for the rules screen, separate from the ctlRulesBuilder_ and ctlRulesSummary_
    ''' headers below.
    ''' </summary>
    Friend Shared ReadOnly Property ctlRules_HeaderDescription() As String
        Get
            Return ResourceManager.GetString("ctlRules_HeaderDescription", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRules_HeaderText() As String
        Get
            Return ResourceManager.GetString("ctlRules_HeaderText", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Each rule kind has six HelperLines keys, numbered 0 to 5 inside the key string itself. There
    ''' is no indexed accessor, so a caller wanting line n must read the matching property, and
    ''' adding a seventh line means adding both a resource entry and a new property.
    ''' </summary>
    Friend Shared ReadOnly Property ctlRulesBuilder_Configuration_HelperLines_0() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Configuration_HelperLines_0", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_Configuration_HelperLines_1() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Configuration_HelperLines_1", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_Configuration_HelperLines_2() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Configuration_HelperLines_2", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_Configuration_HelperLines_3() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Configuration_HelperLines_3", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_Configuration_HelperLines_4() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Configuration_HelperLines_4", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Last of the Configuration helper lines. Any culture's resource file needs all six entries 0
    ''' to 5 for the full set to be translated, since each falls back separately.
    ''' </summary>
    Friend Shared ReadOnly Property ctlRulesBuilder_Configuration_HelperLines_5() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Configuration_HelperLines_5", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Same 0-to-5 layout as the Configuration lines, read through its own keys, so the two sets
    ''' can be worded differently in each culture.
    ''' </summary>
    Friend Shared ReadOnly Property ctlRulesBuilder_CustomProperty_HelperLines_0() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_CustomProperty_HelperLines_0", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_CustomProperty_HelperLines_1() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_CustomProperty_HelperLines_1", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_CustomProperty_HelperLines_2() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_CustomProperty_HelperLines_2", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_CustomProperty_HelperLines_3() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_CustomProperty_HelperLines_3", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_CustomProperty_HelperLines_4() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_CustomProperty_HelperLines_4", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_CustomProperty_HelperLines_5() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_CustomProperty_HelperLines_5", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Dimension helper lines, six independent keys in the same numbered pattern as the sets above.
    ''' </summary>
    Friend Shared ReadOnly Property ctlRulesBuilder_Dimension_HelperLines_0() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Dimension_HelperLines_0", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_Dimension_HelperLines_1() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Dimension_HelperLines_1", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_Dimension_HelperLines_2() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Dimension_HelperLines_2", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_Dimension_HelperLines_3() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Dimension_HelperLines_3", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_Dimension_HelperLines_4() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Dimension_HelperLines_4", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_Dimension_HelperLines_5() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Dimension_HelperLines_5", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Feature helper lines. The numbering is part of each key literal, so renumbering the entries
    ''' in the resource table requires changing these strings to match.
    ''' </summary>
    Friend Shared ReadOnly Property ctlRulesBuilder_Feature_HelperLines_0() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Feature_HelperLines_0", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_Feature_HelperLines_1() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Feature_HelperLines_1", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_Feature_HelperLines_2() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Feature_HelperLines_2", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_Feature_HelperLines_3() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Feature_HelperLines_3", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_Feature_HelperLines_4() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Feature_HelperLines_4", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_Feature_HelperLines_5() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_Feature_HelperLines_5", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' FileName helper lines, the last numbered set. Like the others, a missing entry yields
    ''' Nothing for that line only.
    ''' </summary>
    Friend Shared ReadOnly Property ctlRulesBuilder_FileName_HelperLines_0() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_FileName_HelperLines_0", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_FileName_HelperLines_1() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_FileName_HelperLines_1", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_FileName_HelperLines_2() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_FileName_HelperLines_2", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_FileName_HelperLines_3() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_FileName_HelperLines_3", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_FileName_HelperLines_4() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_FileName_HelperLines_4", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_FileName_HelperLines_5() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_FileName_HelperLines_5", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Header pair for the rules builder screen, distinct from the lbl-prefixed label keys that
    ''' follow.
    ''' </summary>
    Friend Shared ReadOnly Property ctlRulesBuilder_HeaderDescription() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_HeaderDescription", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_HeaderText() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_HeaderText", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Label text keys carry the control name and _Text in the key. The lookup is still by the full
    ''' literal, so renaming the control does not rename the entry.
    ''' </summary>
    Friend Shared ReadOnly Property ctlRulesBuilder_lblDescription_Text() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_lblDescription_Text", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_lblResult_Text() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_lblResult_Text", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The _Multi suffix makes this a separate entry from any single-item title. No plain
    ''' lblRuleNameTitle_Text key is read in this class.
    ''' </summary>
    Friend Shared ReadOnly Property ctlRulesBuilder_lblRuleNameTitle_Text_Multi() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_lblRuleNameTitle_Text_Multi", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesBuilder_lblTitle_Text() As String
        Get
            Return ResourceManager.GetString("ctlRulesBuilder_lblTitle_Text", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Header pair for the summary screen, following the usual description-and-text layout.
    ''' </summary>
    Friend Shared ReadOnly Property ctlRulesSummary_HeaderDescription() As String
        Get
            Return ResourceManager.GetString("ctlRulesSummary_HeaderDescription", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlRulesSummary_HeaderText() As String
        Get
            Return ResourceManager.GetString("ctlRulesSummary_HeaderText", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Header pair for the welcome screen. The label and option keys below are looked up
    ''' separately.
    ''' </summary>
    Friend Shared ReadOnly Property ctlWelcome_HeaderDescription() As String
        Get
            Return ResourceManager.GetString("ctlWelcome_HeaderDescription", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlWelcome_HeaderText() As String
        Get
            Return ResourceManager.GetString("ctlWelcome_HeaderText", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Paired with the _1_Ready key below as two distinct entries. The class offers no count-based
    ''' selection, so choosing between them is up to the caller.
    ''' </summary>
    Friend Shared ReadOnly Property ctlWelcome_lblNumberOfProjects_Text() As String
        Get
            Return ResourceManager.GetString("ctlWelcome_lblNumberOfProjects_Text", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Read independently of the plain _Text entry above. Both must exist in the default resources
    ''' for fallback to produce text.
    ''' </summary>
    Friend Shared ReadOnly Property ctlWelcome_lblNumberOfProjects_Text_1_Ready() As String
        Get
            Return ResourceManager.GetString("ctlWelcome_lblNumberOfProjects_Text_1_Ready", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Same two-entry pattern as the project count label: a general key here and a _1_Ready variant
    ''' next.
    ''' </summary>
    Friend Shared ReadOnly Property ctlWelcome_lblNumberOfReadyModels_Text() As String
        Get
            Return ResourceManager.GetString("ctlWelcome_lblNumberOfReadyModels_Text", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlWelcome_lblNumberOfReadyModels_Text_1_Ready() As String
        Get
            Return ResourceManager.GetString("ctlWelcome_lblNumberOfReadyModels_Text_1_Ready", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' NoModels and WithModels are alternative captions stored as two keys. The caller decides
    ''' which applies; this property only returns its own entry.
    ''' </summary>
    Friend Shared ReadOnly Property ctlWelcome_optAddEditModels_Text_NoModels() As String
        Get
            Return ResourceManager.GetString("ctlWelcome_optAddEditModels_Text_NoModels", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ctlWelcome_optAddEditModels_Text_WithModels() As String
        Get
            Return ResourceManager.GetString("ctlWelcome_optAddEditModels_Text_WithModels", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Unprefixed counterpart of ctlCaptureModel_DWDrawings_lblDrawingName_Text above, read from
    ''' its own resource entry.
    ''' </summary>
    Friend Shared ReadOnly Property DWDrawings_lblDrawingName_Text() As String
        Get
            Return ResourceManager.GetString("DWDrawings_lblDrawingName_Text", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Returned unchanged. Enforcing any length limit on a custom property is not done by this
    ''' class.
    ''' </summary>
    Friend Shared ReadOnly Property DWProperties_CustomProperty_Too_Long_Description() As String
        Get
            Return ResourceManager.GetString("DWProperties_CustomProperty_Too_Long_Description", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The FeatureManager_ name messages cover four validation outcomes as four keys. Which
    ''' condition applies is decided elsewhere; each property just returns its stored text.
    ''' </summary>
    Friend Shared ReadOnly Property FeatureManager_BlankName() As String
        Get
            Return ResourceManager.GetString("FeatureManager_BlankName", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FeatureManager_Name_Already_Used() As String
        Get
            Return ResourceManager.GetString("FeatureManager_Name_Already_Used", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FeatureManager_Name_Has_Invalid_Characters() As String
        Get
            Return ResourceManager.GetString("FeatureManager_Name_Has_Invalid_Characters", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FeatureManager_Name_Too_Long() As String
        Get
            Return ResourceManager.GetString("FeatureManager_Name_Too_Long", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Edit and New captions for the same selection are separate keys. Each read reflects the
    ''' culture at the moment it is made.
    ''' </summary>
    Friend Shared ReadOnly Property FeatureManager_tdhSelection_Caption_Edit() As String
        Get
            Return ResourceManager.GetString("FeatureManager_tdhSelection_Caption_Edit", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property FeatureManager_tdhSelection_Caption_New() As String
        Get
            Return ResourceManager.GetString("FeatureManager_tdhSelection_Caption_New", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The Generic_ keys are shared messages with no screen prefix, and each is its own entry with
    ''' its own fallback.
    ''' </summary>
    Friend Shared ReadOnly Property Generic_Components_Missing_From_Assembly() As String
        Get
            Return ResourceManager.GetString("Generic_Components_Missing_From_Assembly", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Generic_File_Title_Exists() As String
        Get
            Return ResourceManager.GetString("Generic_File_Title_Exists", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Generic_FileMissing() As String
        Get
            Return ResourceManager.GetString("Generic_FileMissing", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' A separate key from Generic_FileMissing above, not an extension of it. Reading one never
    ''' returns the other's text.
    ''' </summary>
    Friend Shared ReadOnly Property Generic_FileMissing_and_Browse() As String
        Get
            Return ResourceManager.GetString("Generic_FileMissing_and_Browse", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Input kind display names are culture-dependent text. Two reads of the same property under
    ''' different Culture values need not be equal, so these strings do not serve as fixed
    ''' identifiers across cultures.
    ''' </summary>
    Friend Shared ReadOnly Property InputType_CheckBox() As String
        Get
            Return ResourceManager.GetString("InputType_CheckBox", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property InputType_DropDown() As String
        Get
            Return ResourceManager.GetString("InputType_DropDown", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property InputType_NumericTextBox() As String
        Get
            Return ResourceManager.GetString("InputType_NumericTextBox", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property InputType_SpinButton() As String
        Get
            Return ResourceManager.GetString("InputType_SpinButton", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property InputType_TextBox() As String
        Get
            Return ResourceManager.GetString("InputType_TextBox", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Returned exactly as stored in the resource table for the culture in effect.
    ''' </summary>
    Friend Shared ReadOnly Property InvalidFormula() As String
        Get
            Return ResourceManager.GetString("InvalidFormula", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' RuleWithFormula and RuleWithNoFormula are two entries. The choice between them belongs to
    ''' the caller.
    ''' </summary>
    Friend Shared ReadOnly Property ModelTreeView_RuleWithFormula() As String
        Get
            Return ResourceManager.GetString("ModelTreeView_RuleWithFormula", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ModelTreeView_RuleWithNoFormula() As String
        Get
            Return ResourceManager.GetString("ModelTreeView_RuleWithNoFormula", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The Reporting_ keys are many separate entries. Each is looked up independently and falls
    ''' back alone when missing from a culture, so output built from several of them can mix
    ''' languages if a translation is incomplete.
    ''' </summary>
    Friend Shared ReadOnly Property Reporting_already_exists() As String
        Get
            Return ResourceManager.GetString("Reporting_already_exists", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_An_error_occurred_in_Drawing_creation() As String
        Get
            Return ResourceManager.GetString("Reporting_An_error_occurred_in_Drawing_creation", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_An_Error_occurred_in_the_deletion_of_features() As String
        Get
            Return ResourceManager.GetString("Reporting_An_Error_occurred_in_the_deletion_of_features", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_An_error_occurred_rereferencing_subassemblies_or_parts_on_the_drawing() As String
        Get
            Return ResourceManager.GetString("Reporting_An_error_occurred_rereferencing_subassemblies_or_parts_on_the_drawing", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_An_Unknown_Error_Occurred_Whilst_Opening_This_File() As String
        Get
            Return ResourceManager.GetString("Reporting_An_Unknown_Error_Occurred_Whilst_Opening_This_File", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Configuration_already_set_to() As String
        Get
            Return ResourceManager.GetString("Reporting_Configuration_already_set_to", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Configuration_switched_to() As String
        Get
            Return ResourceManager.GetString("Reporting_Configuration_switched_to", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_could_not_be_created() As String
        Get
            Return ResourceManager.GetString("Reporting_could_not_be_created", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_could_not_be_found() As String
        Get
            Return ResourceManager.GetString("Reporting_could_not_be_found", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_created_successfully() As String
        Get
            Return ResourceManager.GetString("Reporting_created_successfully", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The key names a created-property outcome. This class adds no values into the text; any
    ''' inserting of values happens in the code that reads it.
    ''' </summary>
    Friend Shared ReadOnly Property Reporting_Custom_Property_created_with_a_value_of_for_configuration() As String
        Get
            Return ResourceManager.GetString("Reporting_Custom_Property_created_with_a_value_of_for_configuration", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Custom_Property_set_to() As String
        Get
            Return ResourceManager.GetString("Reporting_Custom_Property_set_to", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Custom_Property_updated_with_a_value_of_for_configuration() As String
        Get
            Return ResourceManager.GetString("Reporting_Custom_Property_updated_with_a_value_of_for_configuration", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Deleted_configuration_successfully() As String
        Get
            Return ResourceManager.GetString("Reporting_Deleted_configuration_successfully", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Deletion_of_configuration_failed() As String
        Get
            Return ResourceManager.GetString("Reporting_Deletion_of_configuration_failed", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' NOT is upper case inside the key. Case-sensitive lookup means the resource entry must use
    ''' the same casing.
    ''' </summary>
    Friend Shared ReadOnly Property Reporting_Dimension_NOT_set_to() As String
        Get
            Return ResourceManager.GetString("Reporting_Dimension_NOT_set_to", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Dimension_set_to() As String
        Get
            Return ResourceManager.GetString("Reporting_Dimension_set_to", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Document_being_opened_is_of_a_future_version() As String
        Get
            Return ResourceManager.GetString("Reporting_Document_being_opened_is_of_a_future_version", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Drawing() As String
        Get
            Return ResourceManager.GetString("Reporting_Drawing", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Drawing_failed_to_be_copied_from_the_master() As String
        Get
            Return ResourceManager.GetString("Reporting_Drawing_failed_to_be_copied_from_the_master", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Drawing_was_copied_successfully() As String
        Get
            Return ResourceManager.GetString("Reporting_Drawing_was_copied_successfully", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Error_in_Feature_selection() As String
        Get
            Return ResourceManager.GetString("Reporting_Error_in_Feature_selection", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Failed_to_create_a_Custom_Property_with_a_value_of() As String
        Get
            Return ResourceManager.GetString("Reporting_Failed_to_create_a_Custom_Property_with_a_value_of", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Failed_to_create_Custom_Property_with_a_value_of_for_configurations() As String
        Get
            Return ResourceManager.GetString("Reporting_Failed_to_create_Custom_Property_with_a_value_of_for_configurations", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Feature_already_suppressed() As String
        Get
            Return ResourceManager.GetString("Reporting_Feature_already_suppressed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Feature_already_unsuppressed() As String
        Get
            Return ResourceManager.GetString("Reporting_Feature_already_unsuppressed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Feature_deletion_failed() As String
        Get
            Return ResourceManager.GetString("Reporting_Feature_deletion_failed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Feature_deletion_successful() As String
        Get
            Return ResourceManager.GetString("Reporting_Feature_deletion_successful", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Feature_found_for_deletion() As String
        Get
            Return ResourceManager.GetString("Reporting_Feature_found_for_deletion", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Feature_not_found() As String
        Get
            Return ResourceManager.GetString("Reporting_Feature_not_found", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Feature_selected() As String
        Get
            Return ResourceManager.GetString("Reporting_Feature_selected", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Feature_suppression_failed() As String
        Get
            Return ResourceManager.GetString("Reporting_Feature_suppression_failed", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The _WithFeature variant is its own key, separate from the plain suppression-failed entry
    ''' above. Both exist side by side, and the caller picks one.
    ''' </summary>
    Friend Shared ReadOnly Property Reporting_Feature_suppression_failed_WithFeature() As String
        Get
            Return ResourceManager.GetString("Reporting_Feature_suppression_failed_WithFeature", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Feature_suppression_successful() As String
        Get
            Return ResourceManager.GetString("Reporting_Feature_suppression_successful", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Feature_unsuppression_failed() As String
        Get
            Return ResourceManager.GetString("Reporting_Feature_unsuppression_failed", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Mirrors the _WithFeature suppression pair. The plain and _WithFeature entries fall back
    ''' independently of each other.
    ''' </summary>
    Friend Shared ReadOnly Property Reporting_Feature_unsuppression_failed_WithFeature() As String
        Get
            Return ResourceManager.GetString("Reporting_Feature_unsuppression_failed_WithFeature", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Feature_unsuppression_successful() As String
        Get
            Return ResourceManager.GetString("Reporting_Feature_unsuppression_successful", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_File_Opened_Successfully() As String
        Get
            Return ResourceManager.GetString("Reporting_File_Opened_Successfully", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_File_save_operation_failed() As String
        Get
            Return ResourceManager.GetString("Reporting_File_save_operation_failed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_File_save_operation_successful() As String
        Get
            Return ResourceManager.GetString("Reporting_File_save_operation_successful", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The key is spelled exactly as written here, and the resource entry must carry the same
    ''' spelling for the lookup to find it.
    ''' </summary>
    Friend Shared ReadOnly Property Reporting_Hidding_of_Parts_andor_subassemblies_failed() As String
        Get
            Return ResourceManager.GetString("Reporting_Hidding_of_Parts_andor_subassemblies_failed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_is_already_present() As String
        Get
            Return ResourceManager.GetString("Reporting_is_already_present", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_New_Model_Required() As String
        Get
            Return ResourceManager.GetString("Reporting_New_Model_Required", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Parts_andor_subassemblies_deleted_successfully() As String
        Get
            Return ResourceManager.GetString("Reporting_Parts_andor_subassemblies_deleted_successfully", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Parts_andor_subassemblies_hidden_successfully() As String
        Get
            Return ResourceManager.GetString("Reporting_Parts_andor_subassemblies_hidden_successfully", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Parts_andor_subassemblies_shown_successfully() As String
        Get
            Return ResourceManager.GetString("Reporting_Parts_andor_subassemblies_shown_successfully", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Parts_andor_subassemblies_suppressed_successfully() As String
        Get
            Return ResourceManager.GetString("Reporting_Parts_andor_subassemblies_suppressed_successfully", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Parts_andor_subassemblies_unsuppressed_successfully() As String
        Get
            Return ResourceManager.GetString("Reporting_Parts_andor_subassemblies_unsuppressed_successfully", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Part of the singular "subassembly" failure keys, which differ from the plural
    ''' "subassemblies" success keys above. The literal must be copied exactly, not inferred from a
    ''' neighbouring key.
    ''' </summary>
    Friend Shared ReadOnly Property Reporting_Parts_andor_subassembly_deletion_failed() As String
        Get
            Return ResourceManager.GetString("Reporting_Parts_andor_subassembly_deletion_failed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Parts_andor_subassembly_suppression_failed() As String
        Get
            Return ResourceManager.GetString("Reporting_Parts_andor_subassembly_suppression_failed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Parts_andor_subassembly_unsuppression_failed() As String
        Get
            Return ResourceManager.GetString("Reporting_Parts_andor_subassembly_unsuppression_failed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_selected_successfully() As String
        Get
            Return ResourceManager.GetString("Reporting_selected_successfully", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Showing_of_Parts_andor_subassemblies_failed() As String
        Get
            Return ResourceManager.GetString("Reporting_Showing_of_Parts_andor_subassemblies_failed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Subassembly_and_Part_manipulation_failed_completely() As String
        Get
            Return ResourceManager.GetString("Reporting_Subassembly_and_Part_manipulation_failed_completely", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The lower-case "subfeature" here and the capitalised "Subfeature" in the found-for-deletion
    ''' key below are matched case-sensitively, each against its own entry.
    ''' </summary>
    Friend Shared ReadOnly Property Reporting_subfeature_deletion_failed() As String
        Get
            Return ResourceManager.GetString("Reporting_subfeature_deletion_failed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_subfeature_deletion_successful() As String
        Get
            Return ResourceManager.GetString("Reporting_subfeature_deletion_successful", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Subfeature_found_for_deletion() As String
        Get
            Return ResourceManager.GetString("Reporting_Subfeature_found_for_deletion", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_The_configuration_for_is_already_set_to_be() As String
        Get
            Return ResourceManager.GetString("Reporting_The_configuration_for_is_already_set_to_be", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_The_file_being_opened_is_not_a_SolidWorks_File() As String
        Get
            Return ResourceManager.GetString("Reporting_The_file_being_opened_is_not_a_SolidWorks_File", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_The_file_failed_to_close() As String
        Get
            Return ResourceManager.GetString("Reporting_The_file_failed_to_close", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_The_file_failed_to_open() As String
        Get
            Return ResourceManager.GetString("Reporting_The_file_failed_to_open", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_The_file_was_closed_successfully() As String
        Get
            Return ResourceManager.GetString("Reporting_The_file_was_closed_successfully", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_The_file_was_NOT_replaced_with_the_file() As String
        Get
            Return ResourceManager.GetString("Reporting_The_file_was_NOT_replaced_with_the_file", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_The_file_was_opened_successfully() As String
        Get
            Return ResourceManager.GetString("Reporting_The_file_was_opened_successfully", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_The_file_was_successfully_replaced_with_the_file() As String
        Get
            Return ResourceManager.GetString("Reporting_The_file_was_successfully_replaced_with_the_file", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Spelled as it stands in the key. The resource entry must match this spelling character for
    ''' character.
    ''' </summary>
    Friend Shared ReadOnly Property Reporting_The_switching_of_configurations_of_parts_or_subassemblies_failed_completelly() As String
        Get
            Return ResourceManager.GetString("Reporting_The_switching_of_configurations_of_parts_or_subassemblies_failed_completelly", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_The_switching_of_the_configuration_for_to_be_failed() As String
        Get
            Return ResourceManager.GetString("Reporting_The_switching_of_the_configuration_for_to_be_failed", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The _WithException variant is a separate entry from the plain failure key above, chosen by
    ''' the caller.
    ''' </summary>
    Friend Shared ReadOnly Property Reporting_The_switching_of_the_configuration_for_to_be_failed_WithException() As String
        Get
            Return ResourceManager.GetString("Reporting_The_switching_of_the_configuration_for_to_be_failed_WithException", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_The_switching_of_the_configuration_for_to_be_was_successful() As String
        Get
            Return ResourceManager.GetString("Reporting_The_switching_of_the_configuration_for_to_be_was_successful", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Unable_to_find_configuration() As String
        Get
            Return ResourceManager.GetString("Reporting_Unable_to_find_configuration", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Unable_to_find_feature() As String
        Get
            Return ResourceManager.GetString("Reporting_Unable_to_find_feature", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Unable_to_find_subfeature() As String
        Get
            Return ResourceManager.GetString("Reporting_Unable_to_find_subfeature", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Very long keys work the same as short ones. Only exact equality with the entry name matters.
    ''' </summary>
    Friend Shared ReadOnly Property Reporting_Unable_to_locate_the_file_The_file_is_not_loaded_or_the_referenced_file_that_is_component_is_suppressed() As String
        Get
            Return ResourceManager.GetString("Reporting_Unable_to_locate_the_file_The_file_is_not_loaded_or_the_referenced_file_that_is_component_is_suppressed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Unable_to_select() As String
        Get
            Return ResourceManager.GetString("Reporting_Unable_to_select", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reporting_Unable_to_switch_configuration_to() As String
        Get
            Return ResourceManager.GetString("Reporting_Unable_to_switch_configuration_to", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Rule type names come in singular keys and, for dimension and feature, plural keys too. Each
    ''' form is a separate entry, so translating one leaves the other on its own fallback.
    ''' </summary>
    Friend Shared ReadOnly Property Rule_Type_Configuration() As String
        Get
            Return ResourceManager.GetString("Rule_Type_Configuration", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Rule_Type_CustomProperty() As String
        Get
            Return ResourceManager.GetString("Rule_Type_CustomProperty", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Rule_Type_Dimension() As String
        Get
            Return ResourceManager.GetString("Rule_Type_Dimension", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The plural counterpart of Rule_Type_Dimension, read from its own key.
    ''' </summary>
    Friend Shared ReadOnly Property Rule_Type_Dimensions() As String
        Get
            Return ResourceManager.GetString("Rule_Type_Dimensions", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Rule_Type_Feature() As String
        Get
            Return ResourceManager.GetString("Rule_Type_Feature", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Rule_Type_Features() As String
        Get
            Return ResourceManager.GetString("Rule_Type_Features", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Rule_Type_FileName() As String
        Get
            Return ResourceManager.GetString("Rule_Type_FileName", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The _LowerCase suffix is only part of the key. This property does no case conversion, so the
    ''' returned text is exactly what the resource table stores for the culture.
    ''' </summary>
    Friend Shared ReadOnly Property RuleResult_Delete_LowerCase() As String
        Get
            Return ResourceManager.GetString("RuleResult_Delete_LowerCase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RuleResult_False_LowerCase() As String
        Get
            Return ResourceManager.GetString("RuleResult_False_LowerCase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RuleResult_Hide_LowerCase() As String
        Get
            Return ResourceManager.GetString("RuleResult_Hide_LowerCase", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Returns the stored entry for this key unchanged; nothing in this class relates it to the
    ''' other RuleResult keys.
    ''' </summary>
    Friend Shared ReadOnly Property RuleResult_s_LowerCase() As String
        Get
            Return ResourceManager.GetString("RuleResult_s_LowerCase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RuleResult_Show_LowerCase() As String
        Get
            Return ResourceManager.GetString("RuleResult_Show_LowerCase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RuleResult_Suppress_LowerCase() As String
        Get
            Return ResourceManager.GetString("RuleResult_Suppress_LowerCase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RuleResult_True_LowerCase() As String
        Get
            Return ResourceManager.GetString("RuleResult_True_LowerCase", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Read like every other RuleResult key, with the full literal as the key. It has no link to
    ''' the RuleResult_s_LowerCase entry.
    ''' </summary>
    Friend Shared ReadOnly Property RuleResult_u_LowerCase() As String
        Get
            Return ResourceManager.GetString("RuleResult_u_LowerCase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RuleResult_Unsuppress_LowerCase() As String
        Get
            Return ResourceManager.GetString("RuleResult_Unsuppress_LowerCase", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' ShowFewerButtons and ShowMoreButtons are alternative captions kept in two entries. Toggling
    ''' between them is left to the caller.
    ''' </summary>
    Friend Shared ReadOnly Property ShowFewerButtons() As String
        Get
            Return ResourceManager.GetString("ShowFewerButtons", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ShowMoreButtons() As String
        Get
            Return ResourceManager.GetString("ShowMoreButtons", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Extension text is read from resources like every other string, so it can differ by culture.
    ''' Despite the suffix, no lower-casing happens here; the text is returned as stored.
    ''' </summary>
    Friend Shared ReadOnly Property SolidWorks_Assembly_Extension_LowerCase() As String
        Get
            Return ResourceManager.GetString("SolidWorks_Assembly_Extension_LowerCase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SolidWorks_CurrentlyEditing() As String
        Get
            Return ResourceManager.GetString("SolidWorks_CurrentlyEditing", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' A very long key whose value is read from the same culture-dependent table as every other
    ''' string.
    ''' </summary>
    Friend Shared ReadOnly Property SolidWorks_Dimension_Error_An_Unknown_Error_Occurred_Calculating_Tolerances_for_this_Dimension() As String
        Get
            ' The key is split across two literals joined with &. Both parts are constants, so the
            ' joined key is fixed, and it must equal the resource name with no space or character
            ' lost at the split, otherwise the lookup returns Nothing.
            Return ResourceManager.GetString("SolidWorks_Dimension_Error_An_Unknown_Error_Occurred_Calculating_Tolerances_for_th" &
                    "is_Dimension", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SolidWorks_Document_Not_Saved() As String
        Get
            Return ResourceManager.GetString("SolidWorks_Document_Not_Saved", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Drawing extension text, returned exactly as stored and with no case conversion, like the
    ''' assembly and part extension keys.
    ''' </summary>
    Friend Shared ReadOnly Property SolidWorks_Drawing_Extension_LowerCase() As String
        Get
            Return ResourceManager.GetString("SolidWorks_Drawing_Extension_LowerCase", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The SolidWorks_Error_ messages are independent entries. This class raises nothing; it only
    ''' returns text for whichever error the caller reports.
    ''' </summary>
    Friend Shared ReadOnly Property SolidWorks_Error_Cannot_be_done_on_a_dimension_driven_by_geometry() As String
        Get
            Return ResourceManager.GetString("SolidWorks_Error_Cannot_be_done_on_a_dimension_driven_by_geometry", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SolidWorks_Error_Failed_for_an_unknown_reason() As String
        Get
            Return ResourceManager.GetString("SolidWorks_Error_Failed_for_an_unknown_reason", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SolidWorks_Error_Model_must_be_loaded_in_order_to_set_this_value() As String
        Get
            Return ResourceManager.GetString("SolidWorks_Error_Model_must_be_loaded_in_order_to_set_this_value", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SolidWorks_Error_Not_a_valid_value_for_change_parameter() As String
        Get
            Return ResourceManager.GetString("SolidWorks_Error_Not_a_valid_value_for_change_parameter", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SolidWorks_Part_Extension_LowerCase() As String
        Get
            Return ResourceManager.GetString("SolidWorks_Part_Extension_LowerCase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SolidWorks_Unable_To_Load_Feature_Manager() As String
        Get
            Return ResourceManager.GetString("SolidWorks_Unable_To_Load_Feature_Manager", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' One of three load-failure messages for different causes. Each has its own key and its own
    ''' fallback.
    ''' </summary>
    Friend Shared ReadOnly Property SolidWorks_Unable_To_Load_File_File_Not_SW_File() As String
        Get
            Return ResourceManager.GetString("SolidWorks_Unable_To_Load_File_File_Not_SW_File", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SolidWorks_Unable_To_Load_File_Future_Version() As String
        Get
            Return ResourceManager.GetString("SolidWorks_Unable_To_Load_File_Future_Version", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SolidWorks_Unable_To_Load_File_UnKnown_Error() As String
        Get
            Return ResourceManager.GetString("SolidWorks_Unable_To_Load_File_UnKnown_Error", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SolidWorks_Unable_To_Traverse_Assembly() As String
        Get
            Return ResourceManager.GetString("SolidWorks_Unable_To_Traverse_Assembly", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Wizard load failures have a file-missing key and a general key, read separately.
    ''' </summary>
    Friend Shared ReadOnly Property SolidWorks_UnableToLoad_Wizard_File_Missing() As String
        Get
            Return ResourceManager.GetString("SolidWorks_UnableToLoad_Wizard_File_Missing", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SolidWorks_UnableToLoad_Wizard_General() As String
        Get
            Return ResourceManager.GetString("SolidWorks_UnableToLoad_Wizard_General", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Label and _NoDatabase variant are two entries, and whichever one the caller reads is looked
    ''' up fresh each time.
    ''' </summary>
    Friend Shared ReadOnly Property SWTaskPane_lblActiveDatabase() As String
        Get
            Return ResourceManager.GetString("SWTaskPane_lblActiveDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SWTaskPane_lblActiveDatabase_NoDatabase() As String
        Get
            Return ResourceManager.GetString("SWTaskPane_lblActiveDatabase_NoDatabase", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Same label-and-empty-case pairing as the database label above, under the project keys.
    ''' </summary>
    Friend Shared ReadOnly Property SWTaskPane_lblActiveProject() As String
        Get
            Return ResourceManager.GetString("SWTaskPane_lblActiveProject", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SWTaskPane_lblActiveProject_NoProject() As String
        Get
            Return ResourceManager.GetString("SWTaskPane_lblActiveProject_NoProject", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The XpressEngine_ keys are message texts named after error kinds. Reading them throws
    ''' nothing, and each falls back independently when missing from a culture.
    ''' </summary>
    Friend Shared ReadOnly Property XpressEngine_DatabaseException() As String
        Get
            Return ResourceManager.GetString("XpressEngine_DatabaseException", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property XpressEngine_DatabaseValidationException() As String
        Get
            Return ResourceManager.GetString("XpressEngine_DatabaseValidationException", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property XpressEngine_DatabaseVersionException() As String
        Get
            Return ResourceManager.GetString("XpressEngine_DatabaseVersionException", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property XpressEngine_GroupCannotOpenException() As String
        Get
            Return ResourceManager.GetString("XpressEngine_GroupCannotOpenException", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property XpressEngine_GroupMissingException() As String
        Get
            Return ResourceManager.GetString("XpressEngine_GroupMissingException", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' The "System_" segment is plain key text. The lookup treats the whole literal as an opaque
    ''' resource name.
    ''' </summary>
    Friend Shared ReadOnly Property XpressEngine_System_UnauthorizedAccessException() As String
        Get
            Return ResourceManager.GetString("XpressEngine_System_UnauthorizedAccessException", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' CaptureLogic is capitalised in this key but written captureLogic in the keys below. Lookup
    ''' is case-sensitive, so each resource entry must keep the casing its own literal uses.
    ''' </summary>
    Friend Shared ReadOnly Property XpressWizard_CaptureLogic_InvalidFileCharacters() As String
        Get
            Return ResourceManager.GetString("XpressWizard_CaptureLogic_InvalidFileCharacters", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property XpressWizard_captureLogic_Model_Deletion_Description() As String
        Get
            Return ResourceManager.GetString("XpressWizard_captureLogic_Model_Deletion_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property XpressWizard_captureLogic_Part_Failed_To_Add_Description() As String
        Get
            Return ResourceManager.GetString("XpressWizard_captureLogic_Part_Failed_To_Add_Description", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Duplicate-name and duplicate-parameter failures below are distinct keys from the general
    ''' failed-to-add entry above, and each is read independently.
    ''' </summary>
    Friend Shared ReadOnly Property XpressWizard_captureLogic_Part_Failed_To_Add_Duplicate_Name_Description() As String
        Get
            Return ResourceManager.GetString("XpressWizard_captureLogic_Part_Failed_To_Add_Duplicate_Name_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property XpressWizard_captureLogic_Part_Failed_To_Add_Duplicate_Parameter_Description() As String
        Get
            Return ResourceManager.GetString("XpressWizard_captureLogic_Part_Failed_To_Add_Duplicate_Parameter_Description", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property XpressWizard_Header_Description() As String
        Get
            Return ResourceManager.GetString("XpressWizard_Header_Description", resourceCulture)
        End Get
    End Property
    
    ''' <summary>
    ''' Last string property. Adding new text means adding an entry to the resource table and a
    ''' property here whose key literal matches that entry's name exactly, including case.
    ''' </summary>
    Friend Shared ReadOnly Property XpressWizard_Header_Title() As String
        Get
            Return ResourceManager.GetString("XpressWizard_Header_Title", resourceCulture)
        End Get
    End Property
End Class
