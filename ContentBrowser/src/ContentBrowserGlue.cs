internal partial class ContentBrowserGlue
{
	/// <summary>
	/// Event codes that the three OnCallbackEvent overloads compare against. Any event value not
	/// listed here is ignored by those handlers.
	/// </summary>
	private const ECallbackEventType LoadSelectionEvent = (ECallbackEventType)24;
	private const ECallbackEventType PendingGarbageCollectionEvent = (ECallbackEventType)55;
	private const ECallbackEventType ContentRefreshEvent = (ECallbackEventType)56;
	private const ECallbackEventType PackageEvent = (ECallbackEventType)2;
	private const ECallbackEventType ObjectModifiedEvent = (ECallbackEventType)35;
	/// <summary>
	/// Status flags passed with every object-modification notification sent on to the control.
	/// </summary>
	private const ContentBrowser.AssetStatusUpdateFlags ObjectModifiedStatusFlags = (ContentBrowser.AssetStatusUpdateFlags)1;

	/// <summary>
	/// Stores a four-lane vector register with every lane set to 0 in VectorZero. It takes no input,
	/// so repeated calls give the same result.
	/// </summary>
	internal static void InitZeroVector()
	{
		VectorZero = MakeVectorRegister(0f, 0f, 0f, 0f);
	}

	/// <summary>
	/// Stores a four-lane vector register with every lane set to 1 in VectorOne.
	/// </summary>
	internal static void InitOneVector()
	{
		VectorOne = MakeVectorRegister(1f, 1f, 1f, 1f);
	}

	/// <summary>
	/// Reports 1 whatever browser is passed; the pointer is never read. The next two methods behave
	/// the same way.
	/// </summary>
	internal static unsafe uint IsFirstBrowserOptionEnabled(FContentBrowser* browser)
	{
		return 1u;
	}

	internal static unsafe uint IsSecondBrowserOptionEnabled(FContentBrowser* browser)
	{
		return 1u;
	}

	internal static unsafe uint IsThirdBrowserOptionEnabled(FContentBrowser* browser)
	{
		return 1u;
	}

	/// <summary>
	/// Takes no browser and reports 1 on every call.
	/// </summary>
	internal static uint IsDefaultOptionEnabled()
	{
		return 1u;
	}

	/// <summary>
	/// Gives a case-insensitive ordering of two classes: negative when A sorts first, zero when
	/// equal, positive otherwise. Each side's string comes from the FString at byte 68 of the class's
	/// default object (GetDefaultObject with argument 0), so that object's layout must put it there.
	/// </summary>
	internal static unsafe int CompareClassesByName(UClass* A, UClass* B)
	{
		return appStricmp(GetStringChars((FString*)((nint)GetDefaultObject(A, 0u) + 68)), GetStringChars((FString*)((nint)GetDefaultObject(B, 0u) + 68)));
	}

	/// <summary>
	/// Returns 0 without touching out_ResultString when no control is attached or the output
	/// pointer is null. Otherwise it returns the control's own result. The slot at byte 12 must
	/// hold an allocated GCHandle, because converting a zero IntPtr to GCHandle throws before the
	/// null check runs.
	/// </summary>
	internal static unsafe int GenerateSelectedAssetString(FContentBrowser* browser, FString* out_ResultString)
	{
		var result = 0;
		var handle = (System.Runtime.InteropServices.GCHandle)new System.IntPtr(*(int*)((nint)browser + 12));
		var control = (MContentBrowserControl)handle.Target;
		if (control != null && out_ResultString != null)
		{
			result = control.GenerateSelectedAssetString(out_ResultString);
		}
		return result;
	}

	/// <summary>
	/// Turns the bool from gdh into 1 or 0 for native callers. The path string is first read out
	/// through ToManagedString.
	/// </summary>
	internal static unsafe uint AssetPathCheckPrimary(FString* AssetPathName)
	{
		return (uint)(gdh(ToManagedString(AssetPathName)) ? 1 : 0);
	}

	/// <summary>
	/// Same 1-or-0 conversion as AssetPathCheckPrimary, but using gdi.
	/// </summary>
	internal static unsafe uint AssetPathCheckSecondary(FString* AssetPathName)
	{
		return (uint)(gdi(ToManagedString(AssetPathName)) ? 1 : 0);
	}

	/// <summary>
	/// Stores the new control through the handle already held in slot 12, replacing whatever that
	/// handle pointed to. It then reads the control back through the same slot. Every later wrapper
	/// that reads slot 12 finds the control this way, so this must run before them.
	/// </summary>
	internal static unsafe uint InitContentBrowser(FContentBrowser* browser, WxContentBrowserHost* InParentBrowser, HWND__* InParentWindowHandle)
	{
		var newControl = new MContentBrowserControl(browser);
		var storeHandle = (System.Runtime.InteropServices.GCHandle)new System.IntPtr(*(int*)((nint)browser + 12));
		storeHandle.Target = newControl;
		var readHandle = (System.Runtime.InteropServices.GCHandle)new System.IntPtr(*(int*)((nint)browser + 12));
		var control = (MContentBrowserControl)readHandle.Target;
		// Returns 0 when the read-back gives nothing. Otherwise the control's own initialisation
		// decides the result.
		if (control == null)
		{
			return 0u;
		}
		return control.InitContentBrowser(InParentBrowser, InParentWindowHandle);
	}

	/// <summary>
	/// Has no null check, so it needs InitContentBrowser to have run first; a null target here
	/// throws NullReferenceException.
	/// </summary>
	internal static unsafe void Resize(FContentBrowser* browser, HWND__* hWndParent, int x, int y, int Width, int Height)
	{
		var handle = (System.Runtime.InteropServices.GCHandle)new System.IntPtr(*(int*)((nint)browser + 12));
		((MContentBrowserControl)handle.Target).Resize(hWndParent, x, y, Width, Height);
	}

	internal static unsafe void SetFocus(FContentBrowser* browser)
	{
		var handle = (System.Runtime.InteropServices.GCHandle)new System.IntPtr(*(int*)((nint)browser + 12));
		var control = (MContentBrowserControl)handle.Target;
		if (control != null)
		{
			control.SetFocus();
		}
		// Runs whether or not a control is attached, after the control has had its own focus call.
		ftr(browser);
	}

	/// <summary>
	/// Skips the per-frame update quietly when the handle in slot 8 has no target.
	/// </summary>
	internal static unsafe void Tick(FContentBrowser* browser, float DeltaTime)
	{
		var handle = (System.Runtime.InteropServices.GCHandle)new System.IntPtr(*(int*)((nint)browser + 8));
		var control = (MContentBrowserControl)handle.Target;
		if (control != null)
		{
			control.Tick();
		}
	}

	/// <summary>
	/// Passes the object list through to the control unchanged. Nothing happens when no control is
	/// attached.
	/// </summary>
	internal static unsafe void SyncToObjects(FContentBrowser* browser, fp* InObjects)
	{
		var handle = (System.Runtime.InteropServices.GCHandle)new System.IntPtr(*(int*)((nint)browser + 12));
		var control = (MContentBrowserControl)handle.Target;
		if (control != null)
		{
			control.SyncToObjects(InObjects);
		}
	}

	internal static unsafe void GoToSearch(FContentBrowser* browser)
	{
		var handle = (System.Runtime.InteropServices.GCHandle)new System.IntPtr(*(int*)((nint)browser + 12));
		var control = (MContentBrowserControl)handle.Target;
		if (control != null)
		{
			control.GoToSearch();
		}
	}

	/// <summary>
	/// Handles three events and ignores all others. The int at byte 8 is nonzero when this browser
	/// holds the selection. Selection loading and the post-refresh selection sync only run in that
	/// case. Garbage-collection notices and list refreshes run either way.
	/// </summary>
	internal static unsafe void OnCallbackEvent(FContentBrowser* browser, ECallbackEventType Event)
	{
		var handle = (System.Runtime.InteropServices.GCHandle)new System.IntPtr(*(int*)((nint)browser + 4));
		var control = (MContentBrowserControl)handle.Target;
		if (control == null)
		{
			return;
		}
		var isSelectionAuthority = *(int*)((nint)browser + 8) != 0;
		if (Event == LoadSelectionEvent)
		{
			if (isSelectionAuthority)
			{
				control.LoadSelectedObjectsIfNeeded();
			}
		}
		else if (Event == PendingGarbageCollectionEvent)
		{
			control.OnPendingGarbageCollection();
		}
		else if (Event == ContentRefreshEvent)
		{
			// Refreshes the asset list UI-only, then the package list, before any selection sync.
			// The sync then works against the refreshed lists.
			control.RequestAssetListUpdate(AssetListRefreshMode.UIOnly, 0, 1u);
			control.RequestPackageListUpdate(false, 0);
			if (*(int*)((nint)browser + 8) != 0)
			{
				control.SyncSelectedObjectsWithGlobalSelectionSet();
			}
		}
	}

	/// <summary>
	/// Acts only on PackageEvent with bit 0 of InFlags set. For example, flags 3 triggers the
	/// refreshes and flags 2 does nothing. It refreshes the asset list, the package list and
	/// source-control state in that order.
	/// </summary>
	internal static unsafe void OnCallbackEvent(FContentBrowser* browser, ECallbackEventType InType, uint InFlags)
	{
		var handle = (System.Runtime.InteropServices.GCHandle)new System.IntPtr(*(int*)((nint)browser + 4));
		var control = (MContentBrowserControl)handle.Target;
		if (control != null && InType == PackageEvent && (InFlags & 1u) != 0u)
		{
			control.RequestAssetListUpdate(AssetListRefreshMode.UIOnly, 0, 1u);
			control.RequestPackageListUpdate(false, 0);
			control.RequestSCCStateUpdate();
		}
	}

	/// <summary>
	/// Forwards InObject only for ObjectModifiedEvent, always with ObjectModifiedStatusFlags. No
	/// null check is made on InObject here.
	/// </summary>
	internal static unsafe void OnCallbackEvent(FContentBrowser* browser, ECallbackEventType Event, UObject* InObject)
	{
		var handle = (System.Runtime.InteropServices.GCHandle)new System.IntPtr(*(int*)((nint)browser + 4));
		var control = (MContentBrowserControl)handle.Target;
		if (control != null && Event == ObjectModifiedEvent)
		{
			control.OnObjectModification(InObject, ObjectModifiedStatusFlags);
		}
	}

	/// <summary>
	/// Sets the int at byte 16 to 1 even when no control is attached, so the native side records
	/// the change either way.
	/// </summary>
	internal static unsafe void OnBecameSelectionAuthority(FContentBrowser* browser)
	{
		var handle = (System.Runtime.InteropServices.GCHandle)new System.IntPtr(*(int*)((nint)browser + 12));
		var control = (MContentBrowserControl)handle.Target;
		if (control != null)
		{
			control.OnBecameSelectionAuthority();
		}
		*(int*)((nint)browser + 16) = 1;
	}

	/// <summary>
	/// The mirror of OnBecameSelectionAuthority: the int at byte 16 is cleared to 0 whether or not
	/// a control exists.
	/// </summary>
	internal static unsafe void OnYieldSelectionAuthority(FContentBrowser* browser)
	{
		var handle = (System.Runtime.InteropServices.GCHandle)new System.IntPtr(*(int*)((nint)browser + 12));
		var control = (MContentBrowserControl)handle.Target;
		if (control != null)
		{
			control.OnYieldSelectionAuthority();
		}
		*(int*)((nint)browser + 16) = 0;
	}

	/// <summary>
	/// True exactly when the int at byte 4 of the database is zero.
	/// </summary>
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static unsafe bool IsUninitialized(FGameAssetDatabase* database)
	{
		return *(int*)((nint)database + 4) == 0;
	}

	/// <summary>
	/// Puts InTags in QueryAssets' first tag-list argument and an empty list in the second.
	/// QueryAssetsWithAnyTags and QueryAssetsInCollections use the opposite slots. Results go to
	/// OutAssetFullNames by reference.
	/// </summary>
	internal static unsafe void QueryAssetsWithAllTags(FGameAssetDatabase* database, System.Collections.Generic.List<string> InTags, ref System.Collections.Generic.List<string> OutAssetFullNames)
	{
		var noTags = new System.Collections.Generic.List<string>();
		QueryAssets(database, InTags, noTags, ref OutAssetFullNames);
	}

	internal static unsafe void QueryAssetsWithAnyTags(FGameAssetDatabase* database, System.Collections.Generic.ICollection<string> InTags, ref System.Collections.Generic.List<string> OutAssetFullNames)
	{
		var noTags = new System.Collections.Generic.List<string>();
		QueryAssets(database, noTags, InTags, ref OutAssetFullNames);
	}

	/// <summary>
	/// Maps Shared to SharedCollection and every other type to PrivateCollection. It then passes
	/// the tag built by MakeSystemTag to CreateTag. The same mapping is repeated in each collection
	/// method below.
	/// </summary>
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static unsafe bool CreateCollection(FGameAssetDatabase* database, string InCollectionName, EGADCollectionType InType)
	{
		ESystemTagType tagType;
		if (InType != EGADCollectionType.Shared)
		{
			tagType = ESystemTagType.PrivateCollection;
		}
		else
		{
			tagType = ESystemTagType.SharedCollection;
		}
		return CreateTag(database, MakeSystemTag(tagType, InCollectionName));
	}

	/// <summary>
	/// Builds the collection tag the same way as CreateCollection, so a collection is found by the
	/// same name and type it was created with.
	/// </summary>
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static unsafe bool DestroyCollection(FGameAssetDatabase* database, string InCollectionName, EGADCollectionType InType)
	{
		ESystemTagType tagType;
		if (InType != EGADCollectionType.Shared)
		{
			tagType = ESystemTagType.PrivateCollection;
		}
		else
		{
			tagType = ESystemTagType.SharedCollection;
		}
		return DestroyTag(database, MakeSystemTag(tagType, InCollectionName));
	}

	/// <summary>
	/// Tags each name in InAssetFullNames with the collection's system tag through AddTagToAssets.
	/// The bool result comes straight from AddTagToAssets.
	/// </summary>
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static unsafe bool AddAssetsToCollection(FGameAssetDatabase* database, string InCollectionName, EGADCollectionType InType, System.Collections.Generic.ICollection<string> InAssetFullNames)
	{
		ESystemTagType tagType;
		if (InType != EGADCollectionType.Shared)
		{
			tagType = ESystemTagType.PrivateCollection;
		}
		else
		{
			tagType = ESystemTagType.SharedCollection;
		}
		return AddTagToAssets(database, InAssetFullNames, MakeSystemTag(tagType, InCollectionName));
	}

	/// <summary>
	/// Removes the collection's system tag from the given assets through RemoveTagFromAssets. The
	/// tag is built exactly as when adding.
	/// </summary>
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static unsafe bool RemoveAssetsFromCollection(FGameAssetDatabase* database, string InCollectionName, EGADCollectionType InType, System.Collections.Generic.ICollection<string> InAssetFullNames)
	{
		ESystemTagType tagType;
		if (InType != EGADCollectionType.Shared)
		{
			tagType = ESystemTagType.PrivateCollection;
		}
		else
		{
			tagType = ESystemTagType.SharedCollection;
		}
		return RemoveTagFromAssets(database, InAssetFullNames, MakeSystemTag(tagType, InCollectionName));
	}

	/// <summary>
	/// Builds one collection tag per name, with the list pre-sized to the input count. These tags
	/// go in QueryAssets' second slot, like QueryAssetsWithAnyTags, with an empty first list. Two
	/// names give two tags, and the query uses both.
	/// </summary>
	internal static unsafe void QueryAssetsInCollections(FGameAssetDatabase* database, System.Collections.Generic.ICollection<string> InCollectionName, EGADCollectionType InType, ref System.Collections.Generic.List<string> OutAssetFullNames)
	{
		var tagType = InType != EGADCollectionType.Shared ? ESystemTagType.PrivateCollection : ESystemTagType.SharedCollection;
		var collectionTags = new System.Collections.Generic.List<string>(InCollectionName.Count);
		foreach (var collectionName in InCollectionName)
		{
			collectionTags.Add(MakeSystemTag(tagType, collectionName));
		}
		var noTags = new System.Collections.Generic.List<string>();
		QueryAssets(database, noTags, collectionTags, ref OutAssetFullNames);
	}

	/// <summary>
	/// Looks up a single collection through QueryAssetsWithTag rather than QueryAssets. The tag is
	/// built as in the other collection methods.
	/// </summary>
	internal static unsafe void QueryAssetsInCollection(FGameAssetDatabase* database, string InCollectionName, EGADCollectionType InType, ref System.Collections.Generic.List<string> OutAssetFullNames)
	{
		ESystemTagType tagType;
		if (InType != EGADCollectionType.Shared)
		{
			tagType = ESystemTagType.PrivateCollection;
		}
		else
		{
			tagType = ESystemTagType.SharedCollection;
		}
		QueryAssetsWithTag(database, MakeSystemTag(tagType, InCollectionName), ref OutAssetFullNames);
	}

	/// <summary>
	/// Returns the address of the FString stored at byte 8 of the database. GetNameFieldString
	/// reads the same field.
	/// </summary>
	internal static unsafe FString* GetNameField(FGameAssetDatabase* database)
	{
		return (FString*)((nint)database + 8);
	}

	/// <summary>
	/// True only when the first character is '['. An empty string gives false. Tag must not be
	/// null, since Length is read first.
	/// </summary>
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static bool IsSystemTag(string Tag)
	{
		if (Tag.Length > 0 && Tag[0] == '[')
		{
			return true;
		}
		return false;
	}

	/// <summary>
	/// Reads the text between the leading '[' and the first ']', then finds its position in
	/// GADDefs.SystemTagTypeNames. That position is cast to ESystemTagType, so the array order must
	/// match the enum order. For example, "[Name]Value" has ']' at index 5, so Substring(1, 4)
	/// gives "Name". A missing ']' or a name not in the array gives Invalid.
	/// </summary>
	internal static ESystemTagType GetSystemTagType(string Tag)
	{
		if (Tag.Length > 0 && Tag[0] == '[')
		{
			var closingIndex = Tag.IndexOf(']');
			if (closingIndex != -1)
			{
				var typeIndex = System.Array.IndexOf(GADDefs.SystemTagTypeNames, Tag.Substring(1, closingIndex - 1));
				if (typeIndex != -1)
				{
					return (ESystemTagType)typeIndex;
				}
			}
		}
		return ESystemTagType.Invalid;
	}

	/// <summary>
	/// Returns the text after the first ']', or an empty string when Tag is not a system tag or has
	/// no ']'. For private collection tags, it also drops everything up to and including the
	/// character at the first delimiter position. This leaves only what follows that position.
	/// </summary>
	internal static string GetSystemTagValue(string Tag)
	{
		if (Tag.Length > 0 && Tag[0] == '[')
		{
			var closingIndex = Tag.IndexOf(']');
			if (closingIndex != -1)
			{
				var value = Tag.Substring(closingIndex + 1);
				if (IsCollectionTag(Tag, EGADCollectionType.Private))
				{
					var delimiterIndex = value.IndexOf(GADDefs.PrivateCollectionUserDelimiter);
					if (delimiterIndex != -1)
					{
						value = value.Substring(delimiterIndex + 1);
					}
				}
				return value;
			}
		}
		return string.Empty;
	}

	/// <summary>
	/// Joins '[', the type's name from SystemTagTypeNames, ']' and the value. For example, type
	/// name "N" and value "Foo" give "[N]Foo". The enum value must be a valid index into that
	/// array. Private-collection values pass through AddUserToPrivateCollectionName first, and
	/// GetSystemTagValue later cuts the value at the private delimiter.
	/// </summary>
	internal static string MakeSystemTag(ESystemTagType InSystemTagType, string TagValue)
	{
		if (InSystemTagType == ESystemTagType.PrivateCollection)
		{
			TagValue = AddUserToPrivateCollectionName(TagValue);
		}
		return '[' + GADDefs.SystemTagTypeNames[(int)InSystemTagType] + ']' + TagValue;
	}

	/// <summary>
	/// Same Shared/Private mapping as the collection methods. The tag matches only when it starts
	/// with '[' and its parsed type equals the mapped type, so an Invalid parse never matches.
	/// </summary>
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static bool IsCollectionTag(string Tag, EGADCollectionType InType)
	{
		ESystemTagType tagType;
		if (InType != EGADCollectionType.Shared)
		{
			tagType = ESystemTagType.PrivateCollection;
		}
		else
		{
			tagType = ESystemTagType.SharedCollection;
		}
		return Tag.Length > 0 && Tag[0] == '[' && GetSystemTagType(Tag) == tagType;
	}

	/// <summary>
	/// Returns the name field at byte 8 converted to a managed string by ToManagedString.
	/// </summary>
	internal static unsafe string GetNameFieldString(FGameAssetDatabase* database)
	{
		return ToManagedString((FString*)((nint)database + 8));
	}
}
