// Stand-in for the CAD host's application API (SolidWorks.Interop.sldworks): the interfaces, with
// only the members, events and shapes the add-in uses. The classes behind them are in SldWorks.cs,
// ModelDoc.cs and Objects.cs.
using System.Runtime.CompilerServices;

namespace SolidWorks.Interop.sldworks
{
    // The host's events return an Integer; the host calls each handler on its own and ignores what
    // a handler throws (see Events.Raise).
    public delegate int NotifyHandler();
    public delegate int FileNotifyHandler(string FileName);
    public delegate int FileNewNotify2Handler(object NewDoc, int DocType, string TemplateName);
    public delegate int DestroyNotify2Handler(int DestroyType);
    public delegate int FileSavePostNotifyHandler(int saveType, string FileName);
    public delegate int DynamicHighlightNotifyHandler(bool bHighlightState);

    public interface SldWorks
    {
        event NotifyHandler ActiveModelDocChangeNotify;
        event FileNotifyHandler FileOpenPreNotify;
        event FileNotifyHandler FileOpenPostNotify;
        event FileNewNotify2Handler FileNewNotify2;

        object ActiveDoc { get; }
        ModelDoc2 IActiveDoc2 { get; }
        ModelDoc2 OpenDoc6(string FileName, int Type, int Options, string Configuration, ref int Errors, ref int Warnings);
        object ActivateDoc2(string Name, bool Silent, ref int Errors);
        void CloseDoc(string Name);
        void QuitDoc(string Name);
        void ExitApp();
        bool SetUserPreferenceIntegerValue(int UserPreferenceValue, int Value);
        bool ReplaceReferencedDocument(string ReferencingDocument, string ReferencedDocument, string NewReference);
        int SendMsgToUser2(string Message, int Icon, int Buttons);
        string GetExecutablePath();
        string GetCurrentLanguage();
        bool Command(int Command, object Args);
        string RevisionNumber();
        bool SetAddinCallbackInfo(int ModuleHandle, object AddinCallbacks, int Cookie);
        CommandManager GetCommandManager(int Cookie);
        TaskpaneView CreateTaskpaneView3(object Bitmap, string ToolTip);
        string GetLocalizedMenuName(int MenuId);
        int AddMenuItem4(int DocumentType, int Cookie, string MenuItem, int Position, string MenuCallback, string MenuEnableMethod, string HintString, string BitmapFilePath);
        bool RemoveMenu(int DocType, string MenuItemString, string CallbackFcnAndModule);
        int GetProcessID();
    }

    public interface ModelDoc2
    {
        int GetType();
        string GetPathName();
        string GetTitle();
        object GetActiveConfiguration();
        Configuration IGetActiveConfiguration();
        int GetConfigurationCount();
        object GetConfigurationNames();
        bool ShowConfiguration2(string ConfigurationName);
        object Parameter(string Name);
        Dimension IParameter(string Name);
        /// <summary>
        /// C# can declare a property with parameters only as an indexer, so CustomInfo2, a property
        /// taking a configuration and a field name in the host's API, is the default indexer under
        /// that name here.
        /// </summary>
        [IndexerName("CustomInfo2")]
        string this[string Configuration, string FieldName] { get; set; }
        bool AddCustomInfo3(string Configuration, string FieldName, int FieldType, string FieldValue);
        FeatureManager FeatureManager { get; }
        ModelDocExtension Extension { get; }
        SelectionMgr ISelectionManager { get; }
        UserUnit IGetUserUnit(int UnitType);
        int GetFeatureCount();
        Feature IFirstFeature();
        void ClearSelection2(bool All);
        bool EditSuppress2();
        bool EditUnsuppress2();
        bool DeleteSelection(bool Confirm);
        void HideComponent2();
        void ShowComponent2();
        bool ForceRebuild3(bool TopOnly);
        void ViewZoomtofit2();
        bool Save3(int Options, ref int Errors, ref int Warnings);
        int Save2(bool Silent);
        bool SaveAs4(string Name, int Version, int Options, ref int Errors, ref int Warnings);
        void SetSaveFlag();
    }

    public interface IPartDoc
    {
        object FeatureByName(string Name);
        Feature IFeatureByName(string Name);
    }

    public interface PartDoc : IPartDoc
    {
        event NotifyHandler DestroyNotify;
        event DestroyNotify2Handler DestroyNotify2;
        event DynamicHighlightNotifyHandler DynamicHighlightNotify;
        event FileSavePostNotifyHandler FileSavePostNotify;
        event NotifyHandler ModifyNotify;
        event NotifyHandler NewSelectionNotify;
    }

    public interface IAssemblyDoc
    {
        object FeatureByName(string Name);
        Feature IFeatureByName(string Name);
    }

    public interface AssemblyDoc : IAssemblyDoc
    {
        event NotifyHandler ActiveConfigChangePostNotify;
        event NotifyHandler DestroyNotify;
        event FileSavePostNotifyHandler FileSavePostNotify;
        event NotifyHandler NewSelectionNotify;
    }

    public interface DrawingDoc
    {
        Feature IFeatureByName(string Name);
        event NotifyHandler DestroyNotify;
        event FileSavePostNotifyHandler FileSavePostNotify;
    }

    public interface IConfiguration
    {
        object GetRootComponent();
        Component2 IGetRootComponent2();
    }

    public interface Configuration : IConfiguration { }

    public interface Component
    {
        object GetChildren();
        string GetPathName();
    }

    public interface Component2
    {
        object GetChildren();
        string GetPathName();
        string Name { get; }
        string ReferencedConfiguration { get; set; }
        bool Select(bool Append);
    }

    public interface Feature
    {
        string Name { get; }
        string GetTypeName();
        string GetTypeName2();
        Feature IGetNextFeature();
        Feature IGetFirstSubFeature();
        Feature IGetNextSubFeature();
        bool Select2(bool Append, int Mark);
        bool IsSuppressed();
    }

    public interface Face
    {
        Feature IGetFeature();
    }

    public interface IDimension
    {
        int SetUserValueIn2(object DocHandle, double UserValue, int WhichConfigurations);
        bool SetToleranceType(int NewType);
        bool SetToleranceValues(double TolMin, double TolMax);
    }

    public interface Dimension : IDimension
    {
        // "D1" for the dimension "D1@Sketch1".
        string Name { get; }
        // "D1@Sketch1@Bracket.Part": the fully resolved name SolidWorksHelper.RemoveComponentFromDimensionAddress cuts.
        string FullName { get; }
    }

    public interface DisplayDimension
    {
        Dimension GetDimension2(int Index);
    }

    public interface FeatureManager
    {
        bool EnableFeatureTree { get; set; }
        bool MoveSizeFeatures { get; set; }
    }

    public interface ModelDocExtension
    {
        CustomPropertyManager CustomPropertyManager(string ConfigName);
        bool SelectByID2(string Name, string Type, double X, double Y, double Z, bool Append, int Mark, object Callout, int SelectOption);
    }

    public interface CustomPropertyManager
    {
        object GetNames();
        int Add2(string FieldName, int FieldType, string FieldValue);
    }

    public interface SelectionMgr
    {
        int GetSelectedObjectCount();
        Component2 GetSelectedObjectsComponent3(int Index, int Mark);
        int GetSelectedObjectType3(int Index, int Mark);
        object GetSelectedObject6(int Index, int Mark);
    }

    /// <summary>
    /// Empty in this stub, while the host's UserUnit carries the unit settings of a document, such
    /// as its units and decimal places.
    /// </summary>
    public interface UserUnit { }

    /// <summary>
    /// Empty in this stub, while the host's CommandManager creates and removes the add-in's command
    /// groups, toolbars and tabs.
    /// </summary>
    public interface CommandManager { }

    public interface TaskpaneView
    {
        bool DisplayWindowFromHandlex64(long HWnd);
        bool DisplayWindowFromHandle(int HWnd);
        bool DeleteView();
    }
}
