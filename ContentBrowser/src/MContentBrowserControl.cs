/*
 * Hosts the WPF content browser inside a native editor window and acts as its backend, answering
 * the UI's questions about asset types, commands, thumbnails and packages. Editor callbacks and
 * requests mostly set dirty flags or queue objects and packages, and Tick drains them in a fixed
 * order (collections, package tree, source control, asset view) before moving the asset query
 * forward one step. The query is a state machine that runs from StartNewQuery through gathering
 * and two add phases back to Idle. Sets kept from the previous run let a later run update the view
 * in place instead of clearing it. Dispose releases the interop window first, then each native
 * container.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Runtime.InteropServices;
using System.Security;
using System.Text;
using System.Windows;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Controls;

using System.Windows.Interop;          // For HwndSource

using System.Xml.Serialization;

using ContentBrowser;
using unrealcontrols;
using ContentBrowser.AssetView;
using ContentBrowser.ObjectContainerView;
using UnrealEd;

internal unsafe partial class MContentBrowserControl : ContentBrowser.IContentBrowserBackendInterface, IDisposable
{
    /**
     * This class is used to explicitly capture the data used by the gather step of the query.
     * The relevant data is captured and then used by the step that performs the actual object gather.
     */
    public class CachedQueryDataType
    {
        /// <summary>
        /// Snapshot of the selection taken when a query starts, so the gather step works from fixed
        /// input even if the user changes the selection while the query spans several ticks.
        /// </summary>
        public ReadOnlyCollection<String> SelectedSharedCollectionNames;
        public ReadOnlyCollection<String> SelectedPrivateCollectionNames;
        public NameSet SelectedPathNames;
        public NameSet SelectedOutermostPackageNames;
        public NameSet ExplicitlySelectedOutermostPackageNames;
    };

    // Reference to the primary 'browser control'.
    protected MainControl ContentBrowserCtrl;

    // The 'browser window' that is parenting this control.
    protected WxContentBrowserHost *ParentBrowserWindow;

    // The HwndSource for interop'ing with wxWindows.
    protected HwndSource InteropWindow;

    // A reference to the native browser object.
    protected FContentBrowser *NativeBrowserPtr;

    // The browsable types.
    protected readonly MList<UGenericBrowserType *> BrowsableObjectTypeList;
    // Browser types that share thumbnails with another type.
    protected readonly TArray<UClass *> SharedThumbnailClasses;
    // Browser types that can be constructed via the browser's 'New' menu.
    protected readonly TArray<UClass *> ObjectFactoryClasses;

    // For quick lookup of what the type name is for a class.
    protected readonly TMap<UClass *, UGenericBrowserType *> BrowsableObjectTypeToClassMap;
    // For allowing GBType queries to include derived classes
    protected readonly TMap<UClass *, UGenericBrowserType *> ClassToBrowsableObjectTypeMap;

    /// <summary>
    /// Maps an asset class name to every browsable type name it belongs to; a class may appear
    /// under several type names, which is why the value is a list.
    /// </summary>
    protected Dictionary<String, List<String>> ClassNameToBrowsableTypeNameMap;
    /// <summary>
    /// Border colour per class name; classes missing from the map are drawn with black (see
    /// GetAssetVisualBorderColorForObjectTypeName).
    /// </summary>
    protected Dictionary<String, Color> ClassNameToBorderColorMap;

    protected NameSet AssetTypeNames;


    protected readonly MMemCountLabelRenderer MemCountLabelRenderer;


    protected readonly TArray<UObject *> ReferencedObjects;

    /// <summary>
    /// Current step of the asset query; anything other than Idle means a query is running, and
    /// Tick, the garbage collection hook and the deferred selection logic all branch on it.
    /// </summary>
    protected EContentBrowserQueryState QueryEngineState;
    protected bool bIsSCCStateDirty;                // Is source control state of packages out of date

    protected bool bPackageListUpdateRequested;     // Is a full tree update process requested
    protected bool bPackageListUpdateUIRequested;   // Is a full tree update process requested...needs a UI sync
    protected bool bCollectionListUpdateRequested;  // Is a full collection build requested
    protected bool bCollectionListUpdateUIRequested;    // Is a full collection build requested...needs a UI sync
    protected bool bAssetViewUpdateRequested;       // Is an asset view update process requested
    protected bool bAssetViewUpdateUIRequested;      // The update has been received, UI sync is required.
    /// <summary>
    /// When false, queries run as quick updates that patch the existing asset list; set by
    /// UpdateAssetsInView or a sync that needs it, and cleared once a query finishes.
    /// </summary>
    protected bool bDoFullAssetViewUpdate;

    // When set to true, the next request to update the asset view will result in a sync instead.
    protected bool bAssetViewSyncRequested;

    // Status flags applied to pending object modifications.
    protected uint AssetUpdateFlags;

    // Whether or not we need to build the tree the first time a call from C++ is made to populate.
    protected bool bHasInitializedTree;

    /////////////
    // Cached UIState
    protected string LastExportPath;
    protected string LastImportPath;
    protected string LastOpenPath;
    protected string LastSavePath;
    /// <summary>
    /// Index of the last chosen import file filter; InitContentBrowser resets it to 0, unlike the
    /// paths, which are read back from the editor app.
    /// </summary>
    protected int LastImportFilter;

    protected string LastPreviewedAssetFullName;

    // This structure is used to explicitly capture the data used by the gather step of the query.
    protected readonly msclr.auto_gcroot<CachedQueryDataType> CachedQueryData;
    /// <summary>
    /// Name sets for the running query and for the last finished one; IsCapableOfQuickUpdate
    /// requires both to exist before an incremental update can compare them.
    /// </summary>
    protected readonly CachedQueryAssetFullNameFNamesFromGADType CachedQueryAssetFullNameFNamesFromGAD;
    protected readonly CachedQueryAssetFullNameFNamesFromGADType LastQueryAssetFullNameFNamesFromGAD;
    /// <summary>
    /// Position inside the current add phase; reset to 0 on each phase change so progress and
    /// iteration start from the front of the next list.
    /// </summary>
    protected int CachedQueryIteratorIndex;
    protected readonly TArray<UObject *> CachedQueryObjects;

    /// <summary>
    /// Loaded-asset name sets for the running query and for the previous one; AssetQuery_ClearQuery
    /// makes sure the previous-run set exists as an empty set when none has been created yet.
    /// </summary>
    protected readonly CachedQueryLoadedAssetFullNamesType CachedQueryLoadedAssetFullNames;
    protected readonly CachedQueryLoadedAssetFullNamesType LastQueryLoadedAssetFullNames;

    // Objects and packages collected by editor callbacks, processed on the next tick.
    protected readonly TArray<UObject *> CallbackEventObjects;
    protected readonly TArray<UPackage *> CallbackEventPackages;

    // Objects to sync to on the next content browser tick.
    protected readonly TArray<UObject *> CallbackEventSyncObjects;

    /// <summary>
    /// Win32 call used once, right after the interop child window is created, to make it visible.
    /// </summary>
    [DllImport("user32.dll")]
    private static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

    /// <summary>
    /// Win32 call used by Resize to change only the size of the interop window.
    /// </summary>
    [DllImport("user32.dll")]
    private static extern bool SetWindowPos(IntPtr hWnd, IntPtr hWndInsertAfter, int X, int Y, int cx, int cy, uint uFlags);

    /// <summary>
    /// Drops the native browser pointer without freeing it, then disposes the WPF interop window;
    /// called first during Dispose.
    /// </summary>
    private void ReleaseNativeResources()
    {
        NativeBrowserPtr = null;
        DisposeOfInteropWindow();
    }

    /// <summary>
    /// Safe to call more than once: the field is nulled after disposal, so a second call does
    /// nothing.
    /// </summary>
    protected void DisposeOfInteropWindow()
    {
        if (InteropWindow != null)
        {
            InteropWindow.Dispose();
            InteropWindow = null;
        }
    }

    /// <summary>
    /// Sets up the query state and cached dialog paths, builds the browsable type and factory
    /// lists, and then creates the child HWND that hosts the WPF MainControl. The type lists are
    /// built before the control is created and handed this backend. The keyboard message hook is
    /// attached after RootVisual is set. The float/dock button is wired only when a parent browser
    /// window was supplied; otherwise it is collapsed. Always returns 1.
    /// </summary>
    public uint InitContentBrowser(WxContentBrowserHost* InParentBrowser, HWND__* InParentWindowHandle)
    {
        ParentBrowserWindow = InParentBrowser;
        QueryEngineState = EContentBrowserQueryState.Idle;
        bIsSCCStateDirty = false;

        LastExportPath = CLRTools.ToString(UnrealEdNative.GApp->GetLastDirectory(ELastDir.LD_GENERIC_EXPORT));
        LastImportPath = CLRTools.ToString(UnrealEdNative.GApp->GetLastDirectory(ELastDir.LD_GENERIC_IMPORT));
        LastOpenPath = CLRTools.ToString(UnrealEdNative.GApp->GetLastDirectory(ELastDir.LD_GENERIC_OPEN));
        LastSavePath = CLRTools.ToString(UnrealEdNative.GApp->GetLastDirectory(ELastDir.LD_GENERIC_SAVE));
        LastImportFilter = 0;

        InitBrowsableObjectTypeList();
        InitFactoryClassList();

        // The HwndSource becomes a visible child of the native parent at its origin; its size is
        // managed by Resize rather than by content, because SizeToContent is set to Manual below.
        HwndSourceParameters SourceParams = new HwndSourceParameters("ContentBrowserHost");
        SourceParams.PositionX = 0;
        SourceParams.PositionY = 0;
        SourceParams.ParentWindow = (IntPtr)InParentWindowHandle;
        SourceParams.WindowStyle = 0x40000000 | 0x10000000;    // WS_CHILD | WS_VISIBLE

        InteropWindow = new HwndSource(SourceParams);
        InteropWindow.SizeToContent = SizeToContent.Manual;

        ContentBrowserCtrl = new MainControl();
        ContentBrowserCtrl.Initialize(this);

        InteropWindow.RootVisual = ContentBrowserCtrl;
        // Without this hook the native host would treat keystrokes as dialog navigation; see
        // MessageHookFunction.
        InteropWindow.AddHook(new HwndSourceHook(MessageHookFunction));

        ContentBrowserCtrl.CloseButton.IsEnabled = true;
        ContentBrowserCtrl.CloseButton.Click += new RoutedEventHandler(OnCloseButtonClicked);

        ContentBrowserCtrl.CloneButton.IsEnabled = true;
        ContentBrowserCtrl.CloneButton.Click += new RoutedEventHandler(OnCloneButtonClicked);

        if (ParentBrowserWindow != null)
        {
            ContentBrowserCtrl.FloatOrDockButton.IsEnabled = true;
            ContentBrowserCtrl.FloatOrDockButton.Click += new RoutedEventHandler(OnFloatOrDockButtonClicked);
        }
        else
        {
            ContentBrowserCtrl.FloatOrDockButton.IsEnabled = false;
            ContentBrowserCtrl.FloatOrDockButton.Visibility = Visibility.Collapsed;
        }

        ShowWindow(InteropWindow.Handle, 5);    // SW_SHOW
        return 1;
    }

    /// <summary>
    /// Does nothing before InitContentBrowser has created the interop window, or after Dispose has
    /// removed it.
    /// </summary>
    public void SetFocus()
    {
        if (InteropWindow != null)
        {
            ContentBrowserCtrl.Focus();
        }
    }

    /// <summary>
    /// Forces the next query to be a full one, which clears MyAssets instead of quick-updating it,
    /// and then starts the query.
    /// </summary>
    public virtual void UpdateAssetsInView()
    {
        bDoFullAssetViewUpdate = true;
        StartAssetQuery();
    }

    /// <summary>
    /// Tags are limited to the asset database's maximum length and delimited by square brackets.
    /// </summary>
    public virtual TagUtils.EngineTagDefs GetTagDefs()
    {
        return new TagUtils.EngineTagDefs(GADDefs.MaxTagLength, '[', ']');
    }

    /// <summary>
    /// Joins items as "type,path" pairs separated by '|', with no separator before the first; for
    /// example, two items give "Texture2D,Pkg.A|Material,Pkg.B". An empty collection gives an empty
    /// string.
    /// </summary>
    public virtual string MarshalAssetItems(ICollection<AssetItem> InAssetItems)
    {
        StringBuilder MarshaledItems = new StringBuilder();
        foreach (AssetItem Item in InAssetItems)
        {
            if (MarshaledItems.Length > 0)
            {
                MarshaledItems.Append('|');
            }
            MarshaledItems.Append(Item.AssetType);
            MarshaledItems.Append(',');
            MarshaledItems.Append(Item.FullyQualifiedPath);
        }
        return MarshaledItems.ToString();
    }

    /// <summary>
    /// Looks up the browsable type names for the item's class and tests whether any of them is in
    /// the requested set. Archetypes also count as the type "Archetypes". The mapped list is copied
    /// before that name is added, so the shared map entry is never modified. A class with no map
    /// entry that is not an archetype matches nothing.
    /// </summary>
    public virtual bool IsAssetAnyOfBrowsableTypes(AssetItem ItemToCheck, ICollection<string> BrowsableTypeNames)
    {
        List<string> ItemTypeNames = null;
        ClassNameToBrowsableTypeNameMap.TryGetValue(ItemToCheck.AssetType, out ItemTypeNames);
        if (ItemToCheck.IsArchetype)
        {
            ItemTypeNames = (ItemTypeNames == null) ? new List<string>() : new List<string>(ItemTypeNames);
            ItemTypeNames.Add("Archetypes");
        }
        if (ItemTypeNames == null)
        {
            return false;
        }
        return TagUtils.AnyElementsInCommon(BrowsableTypeNames, ItemTypeNames);
    }

    /// <summary>
    /// Adds one "new object" menu item per factory class, with a command binding registered on the
    /// asset view. The command parameter is the factory index plus 14649, and
    /// CanExecuteNewObjectCommand subtracts the same value to recover the index. The bindings are
    /// removed again when the menu closes. Nothing is added if the factory list was never created.
    /// </summary>
    public virtual void PopulateObjectFactoryContextMenu(ContextMenu ctxMenu)
    {
        string NewObjectPrefix = UnrealEd.Utils.Localize("ContentBrowser_AssetView_NewObject");
        if (ObjectFactoryClasses.IsValid())
        {
            ctxMenu.Closed += new RoutedEventHandler(OnObjectFactoryContextMenuClosed);

            TArray<UClass*>* FactoryClassList = ObjectFactoryClasses.Get();
            for (int FactoryIndex = 0; FactoryIndex < FactoryClassList->Num(); FactoryIndex++)
            {
                UFactory* DefaultFactory = (UFactory*)(*FactoryClassList)[FactoryIndex]->GetDefaultObject(false);
                string FactoryDescription = CLRTools.ToString(DefaultFactory->Description);

                MenuItem FactoryMenuItem = new MenuItem();
                RoutedUICommand FactoryCommand = new RoutedUICommand(FactoryDescription, FactoryDescription, typeof(ObjectFactoryCommands));
                CommandBinding FactoryBinding = new CommandBinding(FactoryCommand, new ExecutedRoutedEventHandler(ExecuteMenuCommand), new CanExecuteRoutedEventHandler(CanExecuteMenuCommand));
                ContentBrowserCtrl.AssetView.CommandBindings.Add(FactoryBinding);

                FactoryMenuItem.Header = NewObjectPrefix + FactoryDescription;
                FactoryMenuItem.Command = FactoryCommand;
                FactoryMenuItem.CommandParameter = FactoryIndex + 14649;
                FactoryMenuItem.IsEnabled = true;
                ctxMenu.Items.Add(FactoryMenuItem);
            }
        }
    }

    /// <summary>
    /// Walks the bindings backwards so that RemoveAt does not shift entries that have not been
    /// visited yet; every binding with a non-null command is removed.
    /// </summary>
    public void OnObjectFactoryContextMenuClosed(object Sender, RoutedEventArgs CloseEventArgs)
    {
        CommandBindingCollection Bindings = ContentBrowserCtrl.AssetView.CommandBindings;
        for (int BindingIndex = Bindings.Count - 1; BindingIndex >= 0; BindingIndex--)
        {
            if ((RoutedCommand)Bindings[BindingIndex].Command != null)
            {
                Bindings.RemoveAt(BindingIndex);
            }
        }
    }

    public virtual void OnAssetSelectionChanged(object Sender, AssetSelectionChangedEventArgs Args)
    {
        SyncSelectedObjectsWithGlobalSelectionSet();
    }

    /// <summary>
    /// Returns the descriptions in the same order as BrowsableObjectTypeList.
    /// </summary>
    public virtual List<string> GetObjectTypeFilterList()
    {
        List<string> TypeNames = new List<string>();
        TArray<UGenericBrowserType*>* BrowserTypes = BrowsableObjectTypeList.Get();
        for (int TypeIndex = 0; TypeIndex < BrowserTypes->Num(); TypeIndex++)
        {
            TypeNames.Add(CLRTools.ToString((*BrowserTypes)[TypeIndex]->GetBrowserTypeDescription()));
        }
        return TypeNames;
    }

    /// <summary>
    /// Wraps the thumbnail's raw pixels as a 96 DPI Bgr32 bitmap. The stride is 4 bytes per pixel
    /// times the width, so a 64-pixel-wide thumbnail has a 256-byte stride. Returns null when the
    /// thumbnail holds no image data.
    /// </summary>
    public BitmapSource CreateBitmapSourceForThumbnail(FObjectThumbnail* InThumbnail)
    {
        TArray<byte>* ImageData = InThumbnail->AccessImageData();
        PixelFormat ThumbnailFormat = PixelFormats.Bgr32;
        int Stride = InThumbnail->GetImageWidth() * 4;
        BitmapSource Bitmap = null;
        if (ImageData->Num() > 0)
        {
            int BufferSize = ImageData->Num();
            IntPtr Buffer = new IntPtr(ImageData->GetData());
            Bitmap = BitmapSource.Create(InThumbnail->GetImageWidth(), InThumbnail->GetImageHeight(), 96.0, 96.0, ThumbnailFormat, null, Buffer, BufferSize, Stride);
        }
        return Bitmap;
    }

    /// <summary>
    /// Unlike CreateBitmapSourceForThumbnail, this always returns a bitmap of the thumbnail's size,
    /// and the pixels are filled in by CopyThumbnailToWriteableBitmap.
    /// </summary>
    public WriteableBitmap CreateWriteableBitmapForThumbnail(FObjectThumbnail* InThumbnail)
    {
        PixelFormat ThumbnailFormat = PixelFormats.Bgr32;
        WriteableBitmap Bitmap = new WriteableBitmap(InThumbnail->GetImageWidth(), InThumbnail->GetImageHeight(), 96.0, 96.0, ThumbnailFormat, null);
        CopyThumbnailToWriteableBitmap(InThumbnail, Bitmap);
        return Bitmap;
    }

    /// <summary>
    /// Writes the thumbnail's Bgr32 pixels over the whole bitmap, with the same 4-bytes-per-pixel
    /// stride as CreateBitmapSourceForThumbnail; a thumbnail with no image data leaves it as it is.
    /// </summary>
    public void CopyThumbnailToWriteableBitmap(FObjectThumbnail* InThumbnail, WriteableBitmap InBitmap)
    {
        TArray<byte>* ImageData = InThumbnail->AccessImageData();
        if (ImageData->Num() > 0)
        {
            Int32Rect Area = new Int32Rect(0, 0, InThumbnail->GetImageWidth(), InThumbnail->GetImageHeight());
            InBitmap.WritePixels(Area, new IntPtr(ImageData->GetData()), ImageData->Num(), InThumbnail->GetImageWidth() * 4);
        }
    }

    public virtual NameSet GetAssetTypeNames()
    {
        return AssetTypeNames;
    }

    /// <summary>
    /// Returns 1 as soon as a non-null package carries the cooked flag; null entries are skipped,
    /// and an empty array returns 0.
    /// </summary>
    public uint ContainsCookedPackageInSet(TArray<UPackage*>* Packages)
    {
        for (int PackageIndex = 0; PackageIndex < Packages->Num(); PackageIndex++)
        {
            UPackage* Package = (*Packages)[PackageIndex];
            // Cooked package flag
            if (Package != null && (Package->PackageFlags & 0x00000008) != 0)
            {
                return 1;
            }
        }
        return 0;
    }

    public virtual Color GetAssetVisualBorderColorForObjectTypeName(string InObjectTypeName)
    {
        Color BorderColor = default(Color);
        if (ClassNameToBorderColorMap.TryGetValue(InObjectTypeName, out BorderColor))
        {
            return BorderColor;
        }
        return Colors.Black;
    }

    /// <summary>
    /// Returns 1 for every package, so no save is blocked at this level.
    /// </summary>
    public uint AllowPackageSave(UPackage* PackageToSave)
    {
        return 1;
    }

    public void GetSelectedRootPackages(TArray<UPackage*>* OutPackageList)
    {
        GetSelectedRootPackages(OutPackageList, null, 1);
    }

    protected void CheckOutRootPackages(TArray<UPackage*>* Packages)
    {
        UnrealEdNative.CheckOutRootPackages(Packages);
    }

    /// <summary>
    /// Packages and PackageNames are parallel arrays, where a null package means that name is not
    /// loaded. FullyLoadPackage is enabled if any entry is either an unloaded name valid for
    /// loading or a loaded package that is not fully loaded. Unload, Save and CheckErrors need at
    /// least one loaded package. Any other command is enabled.
    /// </summary>
    protected void OnCanExecutePackageCommand(object Sender, CanExecuteRoutedEventArgs EvtArgs, TArray<UPackage*>* Packages, TArray<FString>* PackageNames)
    {
        bool bCanExecute = true;
        if (EvtArgs.Command == PackageCommands.FullyLoadPackage)
        {
            bCanExecute = false;
            for (int PackageIndex = 0; PackageIndex < Packages->Num(); PackageIndex++)
            {
                UPackage* Package = (*Packages)[PackageIndex];
                if (Package == null)
                {
                    if (IsAssetValidForLoading(CLRTools.ToString((*PackageNames)[PackageIndex])))
                    {
                        bCanExecute = true;
                        break;
                    }
                }
                else if (!Package->IsFullyLoaded())
                {
                    bCanExecute = true;
                    break;
                }
            }
        }
        else if (EvtArgs.Command == PackageCommands.UnloadPackage || EvtArgs.Command == ApplicationCommands.Save || EvtArgs.Command == PackageCommands.CheckErrors)
        {
            bCanExecute = false;
            for (int PackageIndex = 0; PackageIndex < Packages->Num(); PackageIndex++)
            {
                if ((*Packages)[PackageIndex] != null)
                {
                    bCanExecute = true;
                    break;
                }
            }
        }
        EvtArgs.CanExecute = bCanExecute;
    }

    /// <summary>
    /// Every command is disabled while source control is off or missing. Check-in and revert need a
    /// package that is checked out, check-out needs a read-only one, and add needs one not in the
    /// depot; null entries never qualify. Other commands are enabled whenever source control is
    /// enabled.
    /// </summary>
    protected void OnCanExecuteSCCCommand(object Sender, CanExecuteRoutedEventArgs EvtArgs, TArray<UPackage*>* Packages, TArray<FString>* PackageNames)
    {
        bool bCanExecute = false;
        FSourceControlIntegration* SCCIntegration = UnrealEdNative.GApp->SCCIntegration;
        if (SCCIntegration != null && SCCIntegration->IsEnabled())
        {
            if (EvtArgs.Command == SourceControlCommands.CheckInSCC)
            {
                for (int PackageIndex = 0; PackageIndex < Packages->Num(); PackageIndex++)
                {
                    UPackage* Package = (*Packages)[PackageIndex];
                    if (Package != null && Package->GetSCCState() == ESourceControlState.SCC_CheckedOut)
                    {
                        bCanExecute = true;
                        break;
                    }
                }
            }
            else if (EvtArgs.Command == SourceControlCommands.CheckOutSCC)
            {
                for (int PackageIndex = 0; PackageIndex < Packages->Num(); PackageIndex++)
                {
                    UPackage* Package = (*Packages)[PackageIndex];
                    if (Package != null && Package->GetSCCState() == ESourceControlState.SCC_ReadOnly)
                    {
                        bCanExecute = true;
                        break;
                    }
                }
            }
            else if (EvtArgs.Command == SourceControlCommands.AddToSCC)
            {
                for (int PackageIndex = 0; PackageIndex < Packages->Num(); PackageIndex++)
                {
                    UPackage* Package = (*Packages)[PackageIndex];
                    if (Package != null && Package->GetSCCState() == ESourceControlState.SCC_NotInDepot)
                    {
                        bCanExecute = true;
                        break;
                    }
                }
            }
            else if (EvtArgs.Command == SourceControlCommands.RevertSCC)
            {
                for (int PackageIndex = 0; PackageIndex < Packages->Num(); PackageIndex++)
                {
                    UPackage* Package = (*Packages)[PackageIndex];
                    if (Package != null && Package->GetSCCState() == ESourceControlState.SCC_CheckedOut)
                    {
                        bCanExecute = true;
                        break;
                    }
                }
            }
            else
            {
                bCanExecute = true;
            }
        }
        EvtArgs.CanExecute = bCanExecute;
    }

    /// <summary>
    /// Only commands owned by ObjectFactoryCommands are considered. With no parameter the command
    /// is enabled; otherwise the parameter minus 14649 must be a valid index of a non-null factory
    /// class. For example, a parameter of 14651 maps to factory 2.
    /// </summary>
    protected void CanExecuteNewObjectCommand(object Sender, CanExecuteRoutedEventArgs EventArgs)
    {
        bool bCanExecute = false;
        RoutedCommand Command = (RoutedCommand)EventArgs.Command;
        if (Command.OwnerType == typeof(ObjectFactoryCommands))
        {
            if (EventArgs.Parameter == null)
            {
                bCanExecute = true;
            }
            else
            {
                int FactoryIndex = (int)EventArgs.Parameter - 14649;
                if (ObjectFactoryClasses.IsValid() && FactoryIndex >= 0 && FactoryIndex < ObjectFactoryClasses.Get()->Num() && (*ObjectFactoryClasses.Get())[FactoryIndex] != null)
                {
                    bCanExecute = true;
                }
            }
        }
        EventArgs.CanExecute = bCanExecute;
    }

    /// <summary>
    /// When hosted in a docked browser, that browser window is shown first so that the search box
    /// being focused is visible.
    /// </summary>
    public void GoToSearch()
    {
        if (ParentBrowserWindow != null)
        {
            UnrealEdNative.GUnrealEd->GetBrowserManager()->ShowWindow(((WxBrowser*)ParentBrowserWindow)->GetDockID(), 1);
        }
        ContentBrowserCtrl.FilterPanel.GoToSearchBox();
    }

    /// <summary>
    /// Only the width and height are applied; the flags keep the current position and Z order, so
    /// x, y and the parent handle have no effect.
    /// </summary>
    public void Resize(HWND__* hWndParent, int x, int y, int Width, int Height)
    {
        SetWindowPos(InteropWindow.Handle, IntPtr.Zero, 0, 0, Width, Height, 0x0002 | 0x0004);    // SWP_NOMOVE | SWP_NOZORDER
    }

    /// <summary>
    /// Per-tick driver, skipped entirely while a play-in-editor world is active. Pending
    /// collection, package, source control and asset view requests are handled before the query
    /// step, so a request made this tick can start a query that advances on the same call. Deferred
    /// asset selection waits until no view update is pending and the query is idle, so that it
    /// selects against the finished asset list.
    /// </summary>
    public void Tick()
    {
        if (UnrealEdNative.GIsPlayInEditorWorld == 0)
        {
            ConditionalUpdateCollections();
            ConditionalUpdatePackages();
            ConditionalUpdateSCC(0);
            ConditionalUpdateAssetView();
            UpdateAssetQuery();

            bool bIsQueryInProgress = QueryEngineState != EContentBrowserQueryState.Idle;
            ContentBrowserCtrl.AssetView.FilterRefreshTick(bIsQueryInProgress);
            ContentBrowserCtrl.AssetView.AssetCanvas.UpdateAssetCanvas();

            if (!bAssetViewUpdateRequested && QueryEngineState == EContentBrowserQueryState.Idle)
            {
                ContentBrowserCtrl.AssetView.SelectDeferredAssetsIfNeeded();
            }
        }
    }

    /// <summary>
    /// A running query is restarted so that objects it has already gathered are discarded and
    /// gathered again after collection, using the same selection snapshot.
    /// </summary>
    public void OnPendingGarbageCollection()
    {
        if (QueryEngineState != EContentBrowserQueryState.Idle)
        {
            AssetQuery_RestartQuery();
        }
    }

    public void OnObjectModification(UObject* InObject)
    {
        OnObjectModification(InObject, AssetStatusUpdateFlags.LoadedStatus);
    }

    /// <summary>
    /// Adds the status flags and asks for an asset view update, a quick update unless a full one is
    /// already due, which refreshes the object's item in place. It never queues the object, because
    /// ConditionalUpdateAssetView replays the queue through this method.
    /// </summary>
    public void OnObjectModification(UObject* InObject, AssetStatusUpdateFlags InUpdateFlags)
    {
        if (InObject != null)
        {
            AssetUpdateFlags |= (uint)InUpdateFlags;
            bAssetViewUpdateRequested = true;
        }
    }

    /// <summary>
    /// Queues the objects (the native side's object array) for the next tick, where
    /// ConditionalUpdateAssetView turns the sync into an asset view update.
    /// </summary>
    public void SyncToObjects(fp* InObjects)
    {
        TArray<UObject*>* Objects = (TArray<UObject*>*)InObjects;
        if (CallbackEventSyncObjects.IsValid())
        {
            for (int ObjectIndex = 0; ObjectIndex < Objects->Num(); ObjectIndex++)
            {
                CallbackEventSyncObjects.Get()->Push((*Objects)[ObjectIndex]);
            }
            bAssetViewSyncRequested = true;
        }
    }

    public void RequestSCCStateUpdate()
    {
        bIsSCCStateDirty = true;
    }

    /// <summary>
    /// A UI-only request refreshes the displayed list; otherwise the list is also rebuilt, and
    /// ConditionalUpdateCollections then syncs the UI in the same tick.
    /// </summary>
    public void RequestCollectionListUpdate(bool bUpdateUIOnly)
    {
        bCollectionListUpdateUIRequested = true;
        if (!bUpdateUIOnly)
        {
            bCollectionListUpdateRequested = true;
        }
    }

    /// <summary>
    /// A UI-only request replays the queued modifications with the given status flags on the next
    /// tick; any other mode starts a new query. The second argument, 0 from every caller, has no
    /// use that the callers show and is ignored.
    /// </summary>
    public void RequestAssetListUpdate(AssetListRefreshMode InRefreshMode, int InReserved, uint InUpdateFlags)
    {
        AssetUpdateFlags |= InUpdateFlags;
        if (InRefreshMode == AssetListRefreshMode.UIOnly)
        {
            bAssetViewUpdateUIRequested = true;
        }
        else
        {
            bAssetViewUpdateRequested = true;
        }
    }

    /// <summary>
    /// Like RequestCollectionListUpdate: a full request also rebuilds the tree before the UI sync.
    /// The second argument, 0 from every caller, is ignored as in RequestAssetListUpdate.
    /// </summary>
    public void RequestPackageListUpdate(bool bUpdateUIOnly, int InReserved)
    {
        bPackageListUpdateUIRequested = true;
        if (!bUpdateUIOnly)
        {
            bPackageListUpdateRequested = true;
        }
    }

    /// <summary>
    /// Advances the query state machine. The checks run in sequence, so one call can move through
    /// several states, for example from StartNewQuery through gathering into AddLoadedAssets.
    /// Gathering can take several calls before it reports that it is done. A full update clears the
    /// asset list after gathering, while a quick update only removes assets that are no longer
    /// present. Both add phases receive this tick's start time and return true once they have
    /// finished their list.
    /// </summary>
    public void UpdateAssetQuery()
    {
        double StartTime = UnrealEdNative.AppSeconds();
        QueryUpdateMode UpdateMode = bDoFullAssetViewUpdate ? QueryUpdateMode.Normal : (QueryUpdateMode.Normal | QueryUpdateMode.QuickUpdate);
        bool bIsQuickUpdate = (UpdateMode & QueryUpdateMode.QuickUpdate) == QueryUpdateMode.QuickUpdate;

        if (QueryEngineState != EContentBrowserQueryState.Idle)
        {
            if (QueryEngineState == EContentBrowserQueryState.StartNewQuery)
            {
                QueryEngineState = EContentBrowserQueryState.GatherObjects;
                ContentBrowserCtrl.OnAssetPopulationStarted(bIsQuickUpdate);
            }

            if (QueryEngineState == EContentBrowserQueryState.GatherObjects && AssetQuery_GatherPackagesAndObjects())
            {
                QueryEngineState = EContentBrowserQueryState.AddLoadedAssets;
                CachedQueryIteratorIndex = 0;
                if ((UpdateMode & QueryUpdateMode.QuickUpdate) == 0)
                {
                    ContentBrowserCtrl.MyAssets.Clear();
                }
                else
                {
                    AssetQuery_RemoveMissingAssets(QueryUpdateMode.QuickUpdate);
                }
            }

            // Progress runs over loaded objects first and then the asset database names. With 10
            // loaded objects and 40 names the total is 50: index 5 in the loaded phase shows 10%,
            // and index 20 in the non-loaded phase shows (10+20)*100/50 = 60%.
            int TotalAssetCount = CachedQueryAssetFullNameFNamesFromGAD.Get()->Num() + CachedQueryObjects.Get()->Num();

            if (QueryEngineState == EContentBrowserQueryState.AddLoadedAssets)
            {
                if (AssetQuery_AddLoadedAssets(StartTime, UpdateMode))
                {
                    QueryEngineState = EContentBrowserQueryState.AddNonLoadedAssets;
                    CachedQueryIteratorIndex = 0;
                }
                else
                {
                    ContentBrowserCtrl.SetAssetUpdateProgress(CachedQueryIteratorIndex * 100.0 / TotalAssetCount);
                }
            }

            if (QueryEngineState == EContentBrowserQueryState.AddNonLoadedAssets)
            {
                if (AssetQuery_AddNonLoadedAssets(StartTime, UpdateMode))
                {
                    // Finishing a query returns the engine to Idle and clears the full-update
                    // request, so later queries are quick updates until another full one is
                    // requested.
                    AssetQuery_ClearQuery();
                    bDoFullAssetViewUpdate = false;
                    ContentBrowserCtrl.RequestFilterRefresh(RefreshType.Normal);
                    ContentBrowserCtrl.OnAssetPopulationComplete(bIsQuickUpdate);
                }
                else
                {
                    ContentBrowserCtrl.SetAssetUpdateProgress((CachedQueryObjects.Get()->Num() + CachedQueryIteratorIndex) * 100.0 / TotalAssetCount);
                }
            }

            ContentBrowserCtrl.UpdateAssetCount();
        }
    }

    /// <summary>
    /// Drops the selection snapshot and the gathered objects, and empties queued callback objects.
    /// It leaves the engine Idle at index 0. The previous-run sets are created empty when they do
    /// not yet exist, so a later quick-update check has something to compare against.
    /// </summary>
    public void AssetQuery_ClearQuery()
    {
        CachedQueryData.reset(null);

        if (!LastQueryAssetFullNameFNamesFromGAD.IsValid())
        {
            LastQueryAssetFullNameFNamesFromGAD.Reset(FAssetFullNameSet.New());
        }

        CachedQueryObjects.Reset(null);

        if (!LastQueryLoadedAssetFullNames.IsValid())
        {
            LastQueryLoadedAssetFullNames.Reset(FLoadedAssetFullNameSet.New());
        }

        if (CallbackEventObjects.IsValid())
        {
            CallbackEventObjects.Get()->Empty(0);
        }

        CachedQueryIteratorIndex = 0;
        QueryEngineState = EContentBrowserQueryState.Idle;
    }

    /// <summary>
    /// Only acts on a running query. The selection snapshot is moved into a temporary holder around
    /// AssetQuery_ClearQuery, which would otherwise reset it, and is then put back so the restarted
    /// query gathers from the same selection.
    /// </summary>
    public void AssetQuery_RestartQuery()
    {
        if (QueryEngineState != EContentBrowserQueryState.Idle)
        {
            // Keep the cached query data alive across the clear
            using (msclr.auto_gcroot<CachedQueryDataType> SavedQueryData = new msclr.auto_gcroot<CachedQueryDataType>(CachedQueryData))
            {
                AssetQuery_ClearQuery();
                CachedQueryData.reset(SavedQueryData.release());
                QueryEngineState = EContentBrowserQueryState.StartNewQuery;
                StartAssetQuery();
            }
        }
    }

    /// <summary>
    /// A full tree rebuild discards queued package events and flags a UI sync, and with the queue
    /// now empty that sync refreshes every node. A UI-only request refreshes just the queued
    /// packages, or every node when none are queued. Whatever is still queued at the end is
    /// discarded, so package events only take effect in a tick where an update flag is set.
    /// </summary>
    protected void ConditionalUpdatePackages()
    {
        if (bPackageListUpdateRequested)
        {
            bPackageListUpdateRequested = false;
            if (CallbackEventPackages.IsValid() && CallbackEventPackages.Get()->Num() > 0)
            {
                CallbackEventPackages.Get()->Empty(0);
            }
            bPackageListUpdateUIRequested = true;
            UpdatePackagesTree();
        }

        if (bPackageListUpdateUIRequested)
        {
            bPackageListUpdateUIRequested = false;
            if (CallbackEventPackages.IsValid() && CallbackEventPackages.Get()->Num() > 0)
            {
                TArray<UPackage*>* ModifiedPackages = CallbackEventPackages.Get();
                for (int PackageIndex = 0; PackageIndex < ModifiedPackages->Num(); PackageIndex++)
                {
                    UPackage* Package = (*ModifiedPackages)[PackageIndex];
                    UpdatePackagesTreeUI(UPackageToPackage(Package), Package);
                }
            }
            else
            {
                UpdatePackagesTreeUI();
            }
        }

        if (CallbackEventPackages.IsValid() && CallbackEventPackages.Get()->Num() > 0)
        {
            CallbackEventPackages.Get()->Empty(0);
        }
    }

    protected void ConditionalUpdateCollections()
    {
        if (bCollectionListUpdateRequested)
        {
            bCollectionListUpdateRequested = false;
            UpdateCollectionsList();
            bCollectionListUpdateUIRequested = true;
        }

        if (bCollectionListUpdateUIRequested)
        {
            bCollectionListUpdateUIRequested = false;
            UpdateCollectionsListUI();
        }
    }

    /// <summary>
    /// Drains the source control flag set by RequestSCCStateUpdate, or runs when forced, by
    /// refreshing every package node in the sources tree.
    /// </summary>
    protected void ConditionalUpdateSCC(int bForceUpdate)
    {
        if (bIsSCCStateDirty || bForceUpdate != 0)
        {
            bIsSCCStateDirty = false;
            UpdatePackagesTreeUI();
        }
    }

    /// <summary>
    /// Only one branch runs per tick, and a sync takes priority. It handles the queued sync objects
    /// and turns into a plain update request, so the query starts on the next tick. A UI-only
    /// request is cancelled because the coming query covers it. A UI-only update replays queued
    /// modifications using the accumulated status flags, then clears those flags.
    /// </summary>
    protected void ConditionalUpdateAssetView()
    {
        if (bAssetViewSyncRequested)
        {
            bAssetViewSyncRequested = false;
            bAssetViewUpdateRequested = true;
            bAssetViewUpdateUIRequested = false;

            if (CallbackEventSyncObjects.IsValid() && CallbackEventSyncObjects.Get()->Num() > 0)
            {
                bool bSyncNeedsFullUpdate = SyncToObjects(CallbackEventSyncObjects.Get());
                bDoFullAssetViewUpdate = bDoFullAssetViewUpdate || bSyncNeedsFullUpdate;
                CallbackEventSyncObjects.Get()->Empty(0);
            }
        }
        else if (bAssetViewUpdateRequested)
        {
            bAssetViewUpdateRequested = false;
            bAssetViewUpdateUIRequested = false;
            StartAssetQuery();
        }
        else if (bAssetViewUpdateUIRequested)
        {
            bAssetViewUpdateUIRequested = false;
            if (CallbackEventObjects.IsValid())
            {
                TArray<UObject*>* ModifiedObjects = CallbackEventObjects.Get();
                // Objects are popped from the end, so they are processed newest first; a null
                // entry stops the loop and leaves any earlier entries queued.
                while (ModifiedObjects->Num() > 0)
                {
                    UObject* ModifiedObject = ModifiedObjects->Pop();
                    if (ModifiedObject == null)
                    {
                        break;
                    }
                    OnObjectModification(ModifiedObject, (AssetStatusUpdateFlags)AssetUpdateFlags);
                }
            }
            AssetUpdateFlags = 0;
        }
    }

    protected void GetFilteredPackageList(TSet<UClass*>* ObjectTypes, TMap<UPackage*, int>* OutFilteredPackageMap, TSet<UPackage*>* OutGroupPackages, TArray<UPackage*>* OutPackageList)
    {
        UnrealEdNative.GetFilteredPackageList(ObjectTypes, OutFilteredPackageMap, OutGroupPackages, OutPackageList);
    }

    protected void UpdatePackagesTreeUI(UPackage* UnrealPackage)
    {
        UpdatePackagesTreeUI(UPackageToPackage(UnrealPackage), UnrealPackage);
    }

    /// <summary>
    /// Refreshes every container node currently in the sources tree, not just those tied to queued
    /// packages.
    /// </summary>
    public virtual void UpdatePackagesTreeUI()
    {
        List<ObjectContainerNode> PackageNodes = new List<ObjectContainerNode>();
        ContentBrowserCtrl.MySources.GetChildNodes<ObjectContainerNode>(PackageNodes);
        foreach (ObjectContainerNode PackageNode in PackageNodes)
        {
            UpdatePackagesTreeUI(PackageNode);
        }
    }

    public void OnBecameSelectionAuthority()
    {
        SyncSelectedObjectsWithGlobalSelectionSet();
        ContentBrowserCtrl.AssetView.AssetCanvas.SetSelectionAppearsAuthoritative(true);
    }

    public void OnYieldSelectionAuthority()
    {
        ContentBrowserCtrl.AssetView.AssetCanvas.SetSelectionAppearsAuthoritative(false);
    }

    /// <summary>
    /// True only when both the running query's and the previous query's asset database name sets
    /// exist.
    /// </summary>
    protected bool IsCapableOfQuickUpdate()
    {
        return CachedQueryAssetFullNameFNamesFromGAD.IsValid() && LastQueryAssetFullNameFNamesFromGAD.IsValid();
    }

    /// <summary>
    /// Maps each known source control state to the matching tree icon; any state not listed, such
    /// as an unknown value, gets the default icon. A null node is ignored.
    /// </summary>
    protected void UpdatePackageSCCState(ObjectContainerNode PackageItem, ESourceControlState PackageSCCState)
    {
        if (PackageItem != null)
        {
            switch (PackageSCCState)
            {
                case ESourceControlState.SCC_DontCare:
                    PackageItem.NodeIcon = ObjectContainerNode.TreeNodeIconType.SCC_DontCare;
                    break;
                case ESourceControlState.SCC_CheckedOut:
                    PackageItem.NodeIcon = ObjectContainerNode.TreeNodeIconType.SCC_CheckedOut;
                    break;
                case ESourceControlState.SCC_ReadOnly:
                    PackageItem.NodeIcon = ObjectContainerNode.TreeNodeIconType.SCC_ReadOnly;
                    break;
                case ESourceControlState.SCC_NotCurrent:
                    PackageItem.NodeIcon = ObjectContainerNode.TreeNodeIconType.SCC_NotCurrent;
                    break;
                case ESourceControlState.SCC_NotInDepot:
                    PackageItem.NodeIcon = ObjectContainerNode.TreeNodeIconType.SCC_NotInDepot;
                    break;
                case ESourceControlState.SCC_CheckedOutOther:
                    PackageItem.NodeIcon = ObjectContainerNode.TreeNodeIconType.SCC_CheckedOutOther;
                    break;
                default:
                    PackageItem.NodeIcon = ObjectContainerNode.TreeNodeIconType.Default;
                    break;
            }
        }
    }

    protected void UpdatePackageSCCState(ObjectContainerNode PackageItem, UPackage* UnrealPackage)
    {
        if (PackageItem != null && UnrealPackage != null)
        {
            UpdatePackageSCCState(PackageItem, UnrealPackage->GetSCCState());
        }
    }

    /// <summary>
    /// Packages with no node in the tree, and null entries, are skipped.
    /// </summary>
    protected void UpdatePackageSCCState(TArray<UPackage*>* UnrealPackages)
    {
        for (int PackageIndex = 0; PackageIndex < UnrealPackages->Num(); PackageIndex++)
        {
            UPackage* UnrealPackage = (*UnrealPackages)[PackageIndex];
            ObjectContainerNode PackageItem = UPackageToPackage(UnrealPackage);
            if (PackageItem != null && UnrealPackage != null)
            {
                UpdatePackageSCCState(PackageItem, UnrealPackage->GetSCCState());
            }
        }
    }

    /// <summary>
    /// Answers WM_GETDLGCODE by claiming all keys and characters, so that the native dialog host
    /// does not use keys such as Tab or the arrows for navigation and instead passes them to the
    /// WPF content. All other messages are left unhandled.
    /// </summary>
    protected IntPtr MessageHookFunction(IntPtr HWnd, int Msg, IntPtr WParam, IntPtr LParam, ref bool OutHandled)
    {
        IntPtr Result = IntPtr.Zero;
        OutHandled = false;
        if (Msg == 0x0087)    // WM_GETDLGCODE
        {
            OutHandled = true;
            Result = new IntPtr(0x0004 | 0x0080);    // DLGC_WANTALLKEYS | DLGC_WANTCHARS
        }
        return Result;
    }

    public virtual bool IsMapPackageAsset(string AssetPathName)
    {
        return UnrealEdNative.IsMapPackageAsset(AssetPathName);
    }

    public virtual bool IsAssetValidForLoading(string AssetPathName)
    {
        return UnrealEdNative.IsAssetValidForLoading(AssetPathName);
    }

    public virtual bool IsAssetValidForPlacing(string AssetPathName)
    {
        return UnrealEdNative.IsAssetValidForPlacing(AssetPathName);
    }

    public virtual bool IsAssetValidForTagging(string AssetFullName)
    {
        return UnrealEdNative.IsAssetValidForTagging(AssetFullName);
    }

    /// <summary>
    /// Runs only on explicit disposal. The native resources are released first, and the containers
    /// are disposed in a finally block, so they are still disposed if releasing the window throws.
    /// </summary>
    protected virtual void Dispose(bool bDisposing)
    {
        if (bDisposing)
        {
            try
            {
                ReleaseNativeResources();
            }
            finally
            {
                DisposeMembers(new IDisposable[]
                {
                    (IDisposable)CallbackEventSyncObjects,
                    (IDisposable)CallbackEventPackages,
                    (IDisposable)CallbackEventObjects,
                    (IDisposable)LastQueryLoadedAssetFullNames,
                    (IDisposable)CachedQueryLoadedAssetFullNames,
                    (IDisposable)CachedQueryObjects,
                    (IDisposable)LastQueryAssetFullNameFNamesFromGAD,
                    (IDisposable)CachedQueryAssetFullNameFNamesFromGAD,
                    (IDisposable)CachedQueryData,
                    (IDisposable)ReferencedObjects,
                    (IDisposable)ClassToBrowsableObjectTypeMap,
                    (IDisposable)BrowsableObjectTypeToClassMap,
                    (IDisposable)ObjectFactoryClasses,
                    (IDisposable)SharedThumbnailClasses,
                    (IDisposable)BrowsableObjectTypeList
                }, 0);
            }
        }
    }

    // Disposes each member in turn, continuing even if one of them throws.
    private static void DisposeMembers(IDisposable[] Members, int Index)
    {
        // Each Dispose call sits in a try whose finally disposes the next member, so every member
        // is disposed even after a failure; an exception from an earlier member still propagates
        // once the chain finishes.
        if (Index >= Members.Length)
        {
            return;
        }
        try
        {
            Members[Index].Dispose();
        }
        finally
        {
            DisposeMembers(Members, Index + 1);
        }
    }

    /// <summary>
    /// Suppresses finalization because the disposable pattern above has already released
    /// everything.
    /// </summary>
    public void Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }

}
