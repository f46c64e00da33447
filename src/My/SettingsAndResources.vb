Namespace My

	' La classe suivante vous permet de traiter des événements spécifiques à la classe Settings :
	'  L'événement SettingChanging est déclenché avant l'enregistrement d'un paramètre.
	'  L'événement PropertyChanged est déclenché après l'enregistrement d'un paramètre.
	'  L'événement SettingsLoaded est déclenché après le chargement des paramètres.
	'  L'événement SettingsSaving est déclenché avant que les paramètres soient enregistrés.
	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.11.0.0"), _
	 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
	Partial Friend NotInheritable Class MySettings
		Inherits Global.System.Configuration.ApplicationSettingsBase

		''' <summary>
		''' One shared instance is created when the type is first used. It is wrapped by
		''' Synchronized so that reads and writes of setting values from several threads go through
		''' a lock.
		''' </summary>
		Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

		''' <summary>
		''' Every caller gets this same instance, so a value changed through it is seen by the whole
		''' program. Changes are only persisted when Save is called on it.
		''' </summary>
		Public Shared ReadOnly Property [Default]() As MySettings
			Get
				Return defaultInstance
			End Get
		End Property

	End Class

End Namespace

Namespace My.Resources

#Region "My.Resources"
	''' <summary>
	'''A strongly-typed resource class, for looking up localized strings, etc.
	''' </summary>
	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
	 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
	 Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
	Friend Module Resources

		''' <summary>
		''' This starts as Nothing and is filled on first access to ResourceManager. Code should
		''' always go through that property rather than read this field directly.
		''' </summary>
		Private resourceMan As Global.System.Resources.ResourceManager

		''' <summary>
		''' When this is Nothing, each lookup uses the current thread's CurrentUICulture. Leaving it
		''' unset is therefore the normal state, not an error.
		''' </summary>
		Private resourceCulture As Global.System.Globalization.CultureInfo

		''' <summary>
		'''  Returns the cached ResourceManager instance used by this class.
		''' </summary>
		<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
		Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
			Get
				' The lazy creation is not locked, so two threads may each build a manager at the
				' same time. The last assignment wins, which is harmless because both managers
				' read the same embedded resources.
				If Object.ReferenceEquals(resourceMan, Nothing) Then
					' The base name must match the embedded resource file name exactly. If the
					' root namespace or file name changes without updating this string, every
					' image lookup below throws MissingManifestResourceException.
					Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("WinID_V5.Resources", GetType(Resources).Assembly)
					resourceMan = temp
				End If
				' Later calls reuse the cached manager instead of reloading the resource set.
				Return resourceMan
			End Get
		End Property

		''' <summary>
		'''  Overrides the current thread's CurrentUICulture property for all
		'''  resource lookups using this strongly typed resource class.
		''' </summary>
		<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
		Friend Property Culture() As Global.System.Globalization.CultureInfo
			Get
				Return resourceCulture
			End Get
			Set(ByVal value As Global.System.Globalization.CultureInfo)
				' The culture set here applies to every later lookup in this module, for all
				' threads. Setting it back to Nothing returns to the per-thread UI culture.
				resourceCulture = value
			End Set
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property _1369840135_DeleteRed() As System.Drawing.Bitmap
			Get
				' The key must match the resource name exactly, so renaming the property alone
				' breaks nothing, but renaming the key does. An unknown key makes GetObject return
				' Nothing instead of throwing, so callers must handle a missing image. The same
				' pattern applies to every image property below.
				Dim obj As Object = ResourceManager.GetObject("_1369840135_DeleteRed", resourceCulture)
				' CType passes Nothing through unchanged. It throws InvalidCastException if the
				' stored entry is not a Bitmap, for example when an icon or a string is stored
				' under this name.
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property BackToOrig() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("BackToOrig", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property Cancel() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("Cancel", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property copy() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("copy", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property Database2424() As System.Drawing.Bitmap
			Get
				' Database2424 and Database48 are separate entries, one per size. Each key must
				' exist on its own.
				Dim obj As Object = ResourceManager.GetObject("Database2424", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property Database48() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("Database48", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property diskette() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("diskette", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property Edit() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("Edit", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property Epuration() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("Epuration", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property Equiv() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("Equiv", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property Excel() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("Excel", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property ExportExcel2020() As System.Drawing.Bitmap
			Get
				' The 2020 and 2424 variants of the export and import images are looked up
				' independently. Adding one size does not provide the other.
				Dim obj As Object = ResourceManager.GetObject("ExportExcel2020", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property ExportExcel2424() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("ExportExcel2424", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property Folder() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("Folder", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property ImportExcel2020() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("ImportExcel2020", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property ImportExcel2424() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("ImportExcel2424", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property LicenceQDV6() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("LicenceQDV6", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property LicenceQDV7() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("LicenceQDV7", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property NewBase() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("NewBase", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property NothingBase() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("NothingBase", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property Parameters() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("Parameters", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property Pourcentage() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("Pourcentage", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property RefreshFixed() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("RefreshFixed", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property SelectionAll() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("SelectionAll", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property SelectionCancel() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("SelectionCancel", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property ToUpdateBase() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("ToUpdateBase", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property TreatAll() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("TreatAll", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property Undo() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("Undo", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property Web() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("Web", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property web_blanc() As System.Drawing.Bitmap
			Get
				' web_blanc and web_blanc1 are distinct keys that are fetched separately. Removing
				' either entry makes its property return Nothing.
				Dim obj As Object = ResourceManager.GetObject("web_blanc", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		'''  Recherche une ressource localisée de type System.Drawing.Bitmap.
		''' </summary>
		Friend ReadOnly Property web_blanc1() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("web_blanc1", resourceCulture)
				Return CType(obj, System.Drawing.Bitmap)
			End Get
		End Property
	End Module
#End Region
End Namespace
