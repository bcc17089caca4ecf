Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class frmGeometryEditorStrings

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ObleRa.frmGeometryEditorStrings", GetType(frmGeometryEditorStrings).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The existing items in the clipboard will be removed.
        '''</summary>
        Friend Shared ReadOnly Property msgDeleteAllItems() As String
            Get
                Return ResourceManager.GetString("msgDeleteAllItems", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The selected geometry will be removed from the clipboard.
        '''</summary>
        Friend Shared ReadOnly Property msgDeleteGeometry() As String
            Get
                Return ResourceManager.GetString("msgDeleteGeometry", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Editing of geometry &apos;{0}&apos; is restricted to {1}.
        '''</summary>
        Friend Shared ReadOnly Property msgEditRestriction() As String
            Get
                Return ResourceManager.GetString("msgEditRestriction", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Error with current edit geometry.
        '''</summary>
        Friend Shared ReadOnly Property msgGeometryError() As String
            Get
                Return ResourceManager.GetString("msgGeometryError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Invalid (partly) geometry definition entry.
        '''</summary>
        Friend Shared ReadOnly Property msgInvalidInput() As String
            Get
                Return ResourceManager.GetString("msgInvalidInput", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The selected table has no geometry fields.
        '''</summary>
        Friend Shared ReadOnly Property msgNoGeomField() As String
            Get
                Return ResourceManager.GetString("msgNoGeomField", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to There are no geometris in the current internal geometry cache.
        '''</summary>
        Friend Shared ReadOnly Property msgNoGeomInfos() As String
            Get
                Return ResourceManager.GetString("msgNoGeomInfos", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Error saving geometry.
        '''</summary>
        Friend Shared ReadOnly Property msgSaveError() As String
            Get
                Return ResourceManager.GetString("msgSaveError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Geometry maniulation does not support geometries greater than π.
        '''</summary>
        Friend Shared ReadOnly Property msgWarning() As String
            Get
                Return ResourceManager.GetString("msgWarning", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to XXXX.
        '''</summary>
        Friend Shared ReadOnly Property strManualFilenname() As String
            Get
                Return ResourceManager.GetString("strManualFilenname", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Delete all items.
        '''</summary>
        Friend Shared ReadOnly Property tleDeleteAllItems() As String
            Get
                Return ResourceManager.GetString("tleDeleteAllItems", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Delete selected geometry.
        '''</summary>
        Friend Shared ReadOnly Property tleDeleteGeometry() As String
            Get
                Return ResourceManager.GetString("tleDeleteGeometry", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Edit restriciton.
        '''</summary>
        Friend Shared ReadOnly Property tleEditRestriction() As String
            Get
                Return ResourceManager.GetString("tleEditRestriction", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Geometry edit (Geojson).
        '''</summary>
        Friend Shared ReadOnly Property tleGeojsonEditor() As String
            Get
                Return ResourceManager.GetString("tleGeojsonEditor", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Geometry error.
        '''</summary>
        Friend Shared ReadOnly Property tleGeometryError() As String
            Get
                Return ResourceManager.GetString("tleGeometryError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Invalid input.
        '''</summary>
        Friend Shared ReadOnly Property tleInvalidInput() As String
            Get
                Return ResourceManager.GetString("tleInvalidInput", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No geometry field.
        '''</summary>
        Friend Shared ReadOnly Property tleNoGeomField() As String
            Get
                Return ResourceManager.GetString("tleNoGeomField", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No geometries.
        '''</summary>
        Friend Shared ReadOnly Property tleNoGeomInfos() As String
            Get
                Return ResourceManager.GetString("tleNoGeomInfos", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Save error.
        '''</summary>
        Friend Shared ReadOnly Property tleSaveError() As String
            Get
                Return ResourceManager.GetString("tleSaveError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Warning.
        '''</summary>
        Friend Shared ReadOnly Property tleWarning() As String
            Get
                Return ResourceManager.GetString("tleWarning", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Geometry edit (WKT).
        '''</summary>
        Friend Shared ReadOnly Property tleWKTEditor() As String
            Get
                Return ResourceManager.GetString("tleWKTEditor", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Revert changes.
        '''</summary>
        Friend Shared ReadOnly Property ttpCancel() As String
            Get
                Return ResourceManager.GetString("ttpCancel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copy geometry to clipboard.
        '''</summary>
        Friend Shared ReadOnly Property ttpCopy() As String
            Get
                Return ResourceManager.GetString("ttpCopy", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Cut geometry to clipboard (remove from this geometry).
        '''</summary>
        Friend Shared ReadOnly Property ttpCut() As String
            Get
                Return ResourceManager.GetString("ttpCut", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Remove selected item.
        '''</summary>
        Friend Shared ReadOnly Property ttpDelete() As String
            Get
                Return ResourceManager.GetString("ttpDelete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Delete all items in clipboard.
        '''</summary>
        Friend Shared ReadOnly Property ttpDeleteAllClipboartItems() As String
            Get
                Return ResourceManager.GetString("ttpDeleteAllClipboartItems", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Delete selected item from clipboard.
        '''</summary>
        Friend Shared ReadOnly Property ttpDeleteClipboartItem() As String
            Get
                Return ResourceManager.GetString("ttpDeleteClipboartItem", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Down.
        '''</summary>
        Friend Shared ReadOnly Property ttpDown() As String
            Get
                Return ResourceManager.GetString("ttpDown", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fieldnames associated with geometry types.
        '''</summary>
        Friend Shared ReadOnly Property ttpGeometryFieldname() As String
            Get
                Return ResourceManager.GetString("ttpGeometryFieldname", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select a geometry part of the main geometry and get information displayed.
        '''</summary>
        Friend Shared ReadOnly Property ttpInfo() As String
            Get
                Return ResourceManager.GetString("ttpInfo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Paste geometry before currently selected geometry.
        '''</summary>
        Friend Shared ReadOnly Property ttpInsertBefore() As String
            Get
                Return ResourceManager.GetString("ttpInsertBefore", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select geometry data file.
        '''</summary>
        Friend Shared ReadOnly Property ttpManual() As String
            Get
                Return ResourceManager.GetString("ttpManual", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Open Geojson editor.
        '''</summary>
        Friend Shared ReadOnly Property ttpOpenGeojsonEditor() As String
            Get
                Return ResourceManager.GetString("ttpOpenGeojsonEditor", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Open WKT editor.
        '''</summary>
        Friend Shared ReadOnly Property ttpOpenWKTEditor() As String
            Get
                Return ResourceManager.GetString("ttpOpenWKTEditor", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Basic settings.
        '''</summary>
        Friend Shared ReadOnly Property ttpOptions() As String
            Get
                Return ResourceManager.GetString("ttpOptions", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Show preview of clipboard geometires (from selected item in clipboard).
        '''</summary>
        Friend Shared ReadOnly Property ttpPreviewClipboardOnOff() As String
            Get
                Return ResourceManager.GetString("ttpPreviewClipboardOnOff", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select preview color.
        '''</summary>
        Friend Shared ReadOnly Property ttpPreviewColor() As String
            Get
                Return ResourceManager.GetString("ttpPreviewColor", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Choose clipboard preview color.
        '''</summary>
        Friend Shared ReadOnly Property ttpPreviewColorClipboard() As String
            Get
                Return ResourceManager.GetString("ttpPreviewColorClipboard", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Toggle selected geometry preview on/off.
        '''</summary>
        Friend Shared ReadOnly Property ttpPreviewOnOff() As String
            Get
                Return ResourceManager.GetString("ttpPreviewOnOff", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Replace selected geometry with new geometry.
        '''</summary>
        Friend Shared ReadOnly Property ttpReplace() As String
            Get
                Return ResourceManager.GetString("ttpReplace", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reverse order.
        '''</summary>
        Friend Shared ReadOnly Property ttpReverse() As String
            Get
                Return ResourceManager.GetString("ttpReverse", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Save changes.
        '''</summary>
        Friend Shared ReadOnly Property ttpSave() As String
            Get
                Return ResourceManager.GetString("ttpSave", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select an item from clipboard and get information displayed.
        '''</summary>
        Friend Shared ReadOnly Property ttpSelectClipboartItem() As String
            Get
                Return ResourceManager.GetString("ttpSelectClipboartItem", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Up.
        '''</summary>
        Friend Shared ReadOnly Property ttpUp() As String
            Get
                Return ResourceManager.GetString("ttpUp", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
