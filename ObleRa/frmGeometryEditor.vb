Imports Intergraph.GeoMedia.PClient
Imports Intergraph.GeoMedia.PView

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmGeometryEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These labels are constants, not resource entries, so they do not change with the culture the
    ''' resource manager applies to the controls.
    ''' </summary>
    Private Const cProductname As String = "GeoMedia"
    ''' <summary>
    ''' Fixed English text, so it stays the same whichever resource culture is applied to the
    ''' controls.
    ''' </summary>
    Private Const cNoGeometryLabel As String = "no geometry"
    Private Const cPropertyLabelCenterpoint As String = "Center point"
    ''' <summary>
    ''' The trailing space lets a name follow directly, as "Exterior: " &amp; "Ring" gives
    ''' "Exterior: Ring".
    ''' </summary>
    Private Const cPropertyLabelExteriorPrefix As String = "Exterior: "
    ''' <summary>
    ''' The leading space separates the suffix from the text before it, as "Ring" &amp; "
    ''' (readonly)" gives "Ring (readonly)".
    ''' </summary>
    Private Const cPropertyLabelReadOnlySuffix As String = " (readonly)"
    Private Const cPropertyLabelRotation As String = "Rotation [deg]"

    ''' <summary>
    ''' PostMessage queues the message on the target window's thread and returns at once, without
    ''' waiting for it to be handled.
    ''' </summary>
    Private Declare Function PostMessage Lib "user32" Alias _
    "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, _
    ByVal wParam As Integer, ByVal lParam As Integer) As Long
    ''' <summary>
    ''' Win32 message number for WM_COMMAND.
    ''' </summary>
    Private Const WM_COMMAND = &H111

    ' Member variables
    Private objSelectedRecordObject As Object
    ''' <summary>
    ''' These three fields start at the type defaults (Nothing, 0 and False) and keep them until
    ''' something assigns them.
    ''' </summary>
    Private strGeometryfieldname As String
    Private intGeometrySubtype As gmgstGeometrySubtype
    Private bolGeometryIsReadonly As Boolean

    ' Contains the TreeNode of the clipboard that is currently shown in the tree view
    Dim tnClipboardNode As System.Windows.Forms.TreeNode

    ' Live preview renderer
    Private objPreviewService As GeometryDigitizeService

    ' Vector preview compound styles
    Private stydefCompoundStyle As StyleDefinition
    ''' <summary>
    ''' One style set is for the selected object's preview and one is for the clipboard's, so the
    ''' two can be drawn in different colours.
    ''' </summary>
    Private stydefCompoundStyleMainGeometry As StyleDefinition
    ''' <summary>
    ''' Third style of the selected-object set; the clipboard set below has the same three roles,
    ''' one field each.
    ''' </summary>
    Private stydefTextStyle As StyleDefinition

    ''' <summary>
    ''' Each field here is the clipboard counterpart of the selected-object field in the same
    ''' position above.
    ''' </summary>
    Private stydefCompoundStyleClipboard As StyleDefinition
    Private stydefCompoundStyleClipboardMainGeometry As StyleDefinition
    Private stydefTextStyleClipboard As StyleDefinition

    ''' <summary>
    ''' Every control field stays Nothing until InitializeComponent has run.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is the first thing InitializeComponent creates, so it is Nothing only if the
        ' constructor failed before that line.
        Try
            ' When called from the finalizer, disposing is False, and other managed objects must
            ' not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs even if disposing the components throws, so the base form still releases its
            ' handle and child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGeometryEditor))
        Me.tvSelectedGeometry = New System.Windows.Forms.TreeView
        Me.cmContextMenuSelectedObject = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuCut = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuInsertBefore = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuReplace = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuSeperator = New System.Windows.Forms.ToolStripSeparator
        Me.cmnuPointUp = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuPointDown = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuReverseDirection = New System.Windows.Forms.ToolStripMenuItem
        Me.tvGeometryClipboard = New System.Windows.Forms.TreeView
        Me.cmContextMenuClipboardlist = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuSelectClipboardItem = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuDeleteClipboardItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.cmnuDeleteAllClipboardItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.cmnuOpenWKTEditor = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuOpenGeoJSONEditor = New System.Windows.Forms.ToolStripMenuItem
        Me.lblGeometryFieldname = New System.Windows.Forms.Label
        Me.lblClipboard = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnOptions = New System.Windows.Forms.Button
        Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.ZenvitecStatusBar = New System.Windows.Forms.StatusStrip
        Me.StatusBarLabelZenvitec = New System.Windows.Forms.ToolStripStatusLabel
        Me.chkShowSelectedGeometry = New System.Windows.Forms.CheckBox
        Me.chkShowClipboardGeometry = New System.Windows.Forms.CheckBox
        Me.btnCopy = New System.Windows.Forms.Button
        Me.btnCut = New System.Windows.Forms.Button
        Me.btnInsertBefore = New System.Windows.Forms.Button
        Me.btnReplace = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnPointUp = New System.Windows.Forms.Button
        Me.btnPointDown = New System.Windows.Forms.Button
        Me.btnReverse = New System.Windows.Forms.Button
        Me.btnSelectClipboardItem = New System.Windows.Forms.Button
        Me.btnDeleteClipboardItem = New System.Windows.Forms.Button
        Me.btnDeleteAllClipboardItem = New System.Windows.Forms.Button
        Me.btnPreviewColorClipboard = New System.Windows.Forms.Button
        Me.btnPreviewColorSelectObject = New System.Windows.Forms.Button
        Me.picManual = New System.Windows.Forms.PictureBox
        Me.picInfo = New System.Windows.Forms.PictureBox
        Me.btnOpenWKTEditor = New System.Windows.Forms.Button
        Me.btnOpenGeoJSONEditor = New System.Windows.Forms.Button
        Me.ColorDialogPreview = New System.Windows.Forms.ColorDialog
        Me.cmContextMenuSelectedObject.SuspendLayout()
        Me.cmContextMenuClipboardlist.SuspendLayout()
        Me.ZenvitecStatusBar.SuspendLayout()
        CType(Me.picManual, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tvSelectedGeometry
        '
        resources.ApplyResources(Me.tvSelectedGeometry, "tvSelectedGeometry")
        Me.tvSelectedGeometry.ContextMenuStrip = Me.cmContextMenuSelectedObject
        Me.tvSelectedGeometry.HideSelection = False
        Me.tvSelectedGeometry.Name = "tvSelectedGeometry"
        '
        'cmContextMenuSelectedObject
        '
        Me.cmContextMenuSelectedObject.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuCopy, Me.cmnuCut, Me.cmnuInsertBefore, Me.cmnuReplace, Me.cmnuDelete, Me.cmnuSeperator, Me.cmnuPointUp, Me.cmnuPointDown, Me.cmnuReverseDirection})
        Me.cmContextMenuSelectedObject.Name = "cmContextMenu"
        resources.ApplyResources(Me.cmContextMenuSelectedObject, "cmContextMenuSelectedObject")
        '
        'cmnuCopy
        '
        resources.ApplyResources(Me.cmnuCopy, "cmnuCopy")
        Me.cmnuCopy.Name = "cmnuCopy"
        '
        'cmnuCut
        '
        resources.ApplyResources(Me.cmnuCut, "cmnuCut")
        Me.cmnuCut.Name = "cmnuCut"
        '
        'cmnuInsertBefore
        '
        resources.ApplyResources(Me.cmnuInsertBefore, "cmnuInsertBefore")
        Me.cmnuInsertBefore.Name = "cmnuInsertBefore"
        '
        'cmnuReplace
        '
        resources.ApplyResources(Me.cmnuReplace, "cmnuReplace")
        Me.cmnuReplace.Name = "cmnuReplace"
        '
        'cmnuDelete
        '
        resources.ApplyResources(Me.cmnuDelete, "cmnuDelete")
        Me.cmnuDelete.Name = "cmnuDelete"
        '
        'cmnuSeperator
        '
        Me.cmnuSeperator.Name = "cmnuSeperator"
        resources.ApplyResources(Me.cmnuSeperator, "cmnuSeperator")
        '
        'cmnuPointUp
        '
        resources.ApplyResources(Me.cmnuPointUp, "cmnuPointUp")
        Me.cmnuPointUp.Name = "cmnuPointUp"
        '
        'cmnuPointDown
        '
        resources.ApplyResources(Me.cmnuPointDown, "cmnuPointDown")
        Me.cmnuPointDown.Name = "cmnuPointDown"
        '
        'cmnuReverseDirection
        '
        resources.ApplyResources(Me.cmnuReverseDirection, "cmnuReverseDirection")
        Me.cmnuReverseDirection.Name = "cmnuReverseDirection"
        '
        'tvGeometryClipboard
        '
        resources.ApplyResources(Me.tvGeometryClipboard, "tvGeometryClipboard")
        Me.tvGeometryClipboard.ContextMenuStrip = Me.cmContextMenuClipboardlist
        Me.tvGeometryClipboard.ForeColor = System.Drawing.Color.Silver
        Me.tvGeometryClipboard.HideSelection = False
        Me.tvGeometryClipboard.LabelEdit = True
        Me.tvGeometryClipboard.Name = "tvGeometryClipboard"
        Me.tvGeometryClipboard.ShowRootLines = False
        '
        'cmContextMenuClipboardlist
        '
        Me.cmContextMenuClipboardlist.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuSelectClipboardItem, Me.cmnuDeleteClipboardItem, Me.ToolStripSeparator1, Me.cmnuDeleteAllClipboardItem, Me.ToolStripSeparator2, Me.cmnuOpenWKTEditor, Me.cmnuOpenGeoJSONEditor})
        Me.cmContextMenuClipboardlist.Name = "cmContextMenu"
        resources.ApplyResources(Me.cmContextMenuClipboardlist, "cmContextMenuClipboardlist")
        '
        'cmnuSelectClipboardItem
        '
        resources.ApplyResources(Me.cmnuSelectClipboardItem, "cmnuSelectClipboardItem")
        Me.cmnuSelectClipboardItem.Name = "cmnuSelectClipboardItem"
        '
        'cmnuDeleteClipboardItem
        '
        resources.ApplyResources(Me.cmnuDeleteClipboardItem, "cmnuDeleteClipboardItem")
        Me.cmnuDeleteClipboardItem.Name = "cmnuDeleteClipboardItem"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'cmnuDeleteAllClipboardItem
        '
        resources.ApplyResources(Me.cmnuDeleteAllClipboardItem, "cmnuDeleteAllClipboardItem")
        Me.cmnuDeleteAllClipboardItem.Name = "cmnuDeleteAllClipboardItem"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'cmnuOpenWKTEditor
        '
        Me.cmnuOpenWKTEditor.Name = "cmnuOpenWKTEditor"
        resources.ApplyResources(Me.cmnuOpenWKTEditor, "cmnuOpenWKTEditor")
        '
        'cmnuOpenGeoJSONEditor
        '
        Me.cmnuOpenGeoJSONEditor.Name = "cmnuOpenGeoJSONEditor"
        resources.ApplyResources(Me.cmnuOpenGeoJSONEditor, "cmnuOpenGeoJSONEditor")
        '
        'lblGeometryFieldname
        '
        resources.ApplyResources(Me.lblGeometryFieldname, "lblGeometryFieldname")
        Me.lblGeometryFieldname.Name = "lblGeometryFieldname"
        '
        'lblClipboard
        '
        resources.ApplyResources(Me.lblClipboard, "lblClipboard")
        Me.lblClipboard.Name = "lblClipboard"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        Me.btnSave.TabStop = False
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnOptions
        '
        resources.ApplyResources(Me.btnOptions, "btnOptions")
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.UseVisualStyleBackColor = True
        '
        'ZenvitecStatusBar
        '
        Me.ZenvitecStatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusBarLabelZenvitec})
        resources.ApplyResources(Me.ZenvitecStatusBar, "ZenvitecStatusBar")
        Me.ZenvitecStatusBar.Name = "ZenvitecStatusBar"
        '
        'StatusBarLabelZenvitec
        '
        resources.ApplyResources(Me.StatusBarLabelZenvitec, "StatusBarLabelZenvitec")
        Me.StatusBarLabelZenvitec.Name = "StatusBarLabelZenvitec"
        '
        'chkShowSelectedGeometry
        '
        resources.ApplyResources(Me.chkShowSelectedGeometry, "chkShowSelectedGeometry")
        Me.chkShowSelectedGeometry.Checked = True
        Me.chkShowSelectedGeometry.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowSelectedGeometry.Name = "chkShowSelectedGeometry"
        Me.chkShowSelectedGeometry.TabStop = False
        Me.chkShowSelectedGeometry.UseVisualStyleBackColor = True
        '
        'chkShowClipboardGeometry
        '
        resources.ApplyResources(Me.chkShowClipboardGeometry, "chkShowClipboardGeometry")
        Me.chkShowClipboardGeometry.Checked = True
        Me.chkShowClipboardGeometry.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowClipboardGeometry.Name = "chkShowClipboardGeometry"
        Me.chkShowClipboardGeometry.TabStop = False
        Me.chkShowClipboardGeometry.UseVisualStyleBackColor = True
        '
        'btnCopy
        '
        resources.ApplyResources(Me.btnCopy, "btnCopy")
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.TabStop = False
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnCut
        '
        resources.ApplyResources(Me.btnCut, "btnCut")
        Me.btnCut.Name = "btnCut"
        Me.btnCut.TabStop = False
        Me.btnCut.UseVisualStyleBackColor = True
        '
        'btnInsertBefore
        '
        resources.ApplyResources(Me.btnInsertBefore, "btnInsertBefore")
        Me.btnInsertBefore.Name = "btnInsertBefore"
        Me.btnInsertBefore.TabStop = False
        Me.btnInsertBefore.UseVisualStyleBackColor = True
        '
        'btnReplace
        '
        resources.ApplyResources(Me.btnReplace, "btnReplace")
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.TabStop = False
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.TabStop = False
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnPointUp
        '
        resources.ApplyResources(Me.btnPointUp, "btnPointUp")
        Me.btnPointUp.Name = "btnPointUp"
        Me.btnPointUp.TabStop = False
        Me.btnPointUp.UseVisualStyleBackColor = True
        '
        'btnPointDown
        '
        resources.ApplyResources(Me.btnPointDown, "btnPointDown")
        Me.btnPointDown.Name = "btnPointDown"
        Me.btnPointDown.TabStop = False
        Me.btnPointDown.UseVisualStyleBackColor = True
        '
        'btnReverse
        '
        resources.ApplyResources(Me.btnReverse, "btnReverse")
        Me.btnReverse.Name = "btnReverse"
        Me.btnReverse.TabStop = False
        Me.btnReverse.UseVisualStyleBackColor = True
        '
        'btnSelectClipboardItem
        '
        resources.ApplyResources(Me.btnSelectClipboardItem, "btnSelectClipboardItem")
        Me.btnSelectClipboardItem.Name = "btnSelectClipboardItem"
        Me.btnSelectClipboardItem.TabStop = False
        Me.btnSelectClipboardItem.UseVisualStyleBackColor = True
        '
        'btnDeleteClipboardItem
        '
        resources.ApplyResources(Me.btnDeleteClipboardItem, "btnDeleteClipboardItem")
        Me.btnDeleteClipboardItem.Name = "btnDeleteClipboardItem"
        Me.btnDeleteClipboardItem.TabStop = False
        Me.btnDeleteClipboardItem.UseVisualStyleBackColor = True
        '
        'btnDeleteAllClipboardItem
        '
        resources.ApplyResources(Me.btnDeleteAllClipboardItem, "btnDeleteAllClipboardItem")
        Me.btnDeleteAllClipboardItem.Name = "btnDeleteAllClipboardItem"
        Me.btnDeleteAllClipboardItem.TabStop = False
        Me.btnDeleteAllClipboardItem.UseVisualStyleBackColor = True
        '
        'btnPreviewColorClipboard
        '
        resources.ApplyResources(Me.btnPreviewColorClipboard, "btnPreviewColorClipboard")
        Me.btnPreviewColorClipboard.BackColor = My.MySettings.Default.PreviewColorClipboard
        Me.btnPreviewColorClipboard.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", My.MySettings.Default, "PreviewColorClipboard", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.btnPreviewColorClipboard.Name = "btnPreviewColorClipboard"
        Me.btnPreviewColorClipboard.TabStop = False
        Me.btnPreviewColorClipboard.UseVisualStyleBackColor = False
        '
        'btnPreviewColorSelectObject
        '
        Me.btnPreviewColorSelectObject.BackColor = My.MySettings.Default.PreviewColorSelectObject
        Me.btnPreviewColorSelectObject.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", My.MySettings.Default, "PreviewColorSelectObject", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.btnPreviewColorSelectObject, "btnPreviewColorSelectObject")
        Me.btnPreviewColorSelectObject.Name = "btnPreviewColorSelectObject"
        Me.btnPreviewColorSelectObject.TabStop = False
        Me.btnPreviewColorSelectObject.UseVisualStyleBackColor = False
        '
        'picManual
        '
        resources.ApplyResources(Me.picManual, "picManual")
        Me.picManual.Name = "picManual"
        Me.picManual.TabStop = False
        '
        'picInfo
        '
        resources.ApplyResources(Me.picInfo, "picInfo")
        Me.picInfo.Name = "picInfo"
        Me.picInfo.TabStop = False
        '
        'btnOpenWKTEditor
        '
        resources.ApplyResources(Me.btnOpenWKTEditor, "btnOpenWKTEditor")
        Me.btnOpenWKTEditor.Name = "btnOpenWKTEditor"
        Me.btnOpenWKTEditor.TabStop = False
        Me.btnOpenWKTEditor.UseVisualStyleBackColor = True
        '
        'btnOpenGeoJSONEditor
        '
        resources.ApplyResources(Me.btnOpenGeoJSONEditor, "btnOpenGeoJSONEditor")
        Me.btnOpenGeoJSONEditor.Name = "btnOpenGeoJSONEditor"
        Me.btnOpenGeoJSONEditor.TabStop = False
        Me.btnOpenGeoJSONEditor.UseVisualStyleBackColor = True
        '
        'frmGeometryEditor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnOpenGeoJSONEditor)
        Me.Controls.Add(Me.btnOpenWKTEditor)
        Me.Controls.Add(Me.picInfo)
        Me.Controls.Add(Me.picManual)
        Me.Controls.Add(Me.btnDeleteAllClipboardItem)
        Me.Controls.Add(Me.btnDeleteClipboardItem)
        Me.Controls.Add(Me.btnSelectClipboardItem)
        Me.Controls.Add(Me.chkShowClipboardGeometry)
        Me.Controls.Add(Me.chkShowSelectedGeometry)
        Me.Controls.Add(Me.btnPreviewColorClipboard)
        Me.Controls.Add(Me.btnPreviewColorSelectObject)
        Me.Controls.Add(Me.ZenvitecStatusBar)
        Me.Controls.Add(Me.btnOptions)
        Me.Controls.Add(Me.btnReverse)
        Me.Controls.Add(Me.btnPointDown)
        Me.Controls.Add(Me.btnPointUp)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnReplace)
        Me.Controls.Add(Me.btnInsertBefore)
        Me.Controls.Add(Me.btnCut)
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblClipboard)
        Me.Controls.Add(Me.lblGeometryFieldname)
        Me.Controls.Add(Me.tvGeometryClipboard)
        Me.Controls.Add(Me.tvSelectedGeometry)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGeometryEditor"
        Me.ShowInTaskbar = False
        Me.cmContextMenuSelectedObject.ResumeLayout(False)
        Me.cmContextMenuClipboardlist.ResumeLayout(False)
        Me.ZenvitecStatusBar.ResumeLayout(False)
        Me.ZenvitecStatusBar.PerformLayout()
        CType(Me.picManual, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' WithEvents makes assigning a new control to the field move the Handles subscriptions from
    ''' the old control to the new one.
    ''' </summary>
    Friend WithEvents tvSelectedGeometry As System.Windows.Forms.TreeView
    ''' <summary>
    ''' LabelEdit lets the user rename nodes in place, and HideSelection False keeps the selected
    ''' node highlighted while a button has the focus.
    ''' </summary>
    Friend WithEvents tvGeometryClipboard As System.Windows.Forms.TreeView
    ''' <summary>
    ''' Both context menus and the tooltip are created inside components, so they are released by
    ''' components.Dispose rather than through Controls.
    ''' </summary>
    Friend WithEvents cmContextMenuSelectedObject As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' The menu shows these items in the order passed to AddRange in InitializeComponent, not in
    ''' the order of these fields: Copy, Cut, InsertBefore, Replace, Delete, a separator, PointUp,
    ''' PointDown, ReverseDirection.
    ''' </summary>
    Friend WithEvents cmnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuInsertBefore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblGeometryFieldname As System.Windows.Forms.Label
    Friend WithEvents lblClipboard As System.Windows.Forms.Label
    ''' <summary>
    ''' btnCancel and btnOptions keep the default TabStop of True; btnSave and the editing buttons
    ''' set it False, so the Tab key skips them.
    ''' </summary>
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents ToolTips As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Both context menus are given the same Name, "cmContextMenu", so they can be told apart only
    ''' through these fields.
    ''' </summary>
    Friend WithEvents cmContextMenuClipboardlist As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuSelectClipboardItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuDeleteClipboardItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuDeleteAllClipboardItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ToolStripSeparator1 separates the single-item actions from delete-all, and
    ''' ToolStripSeparator2 separates the WKT and GeoJSON editor items.
    ''' </summary>
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuReplace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuSeperator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuPointUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuPointDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuReverseDirection As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Its layout is suspended while its one label is added, and PerformLayout runs after
    ''' ResumeLayout so the strip sizes to that label.
    ''' </summary>
    Friend WithEvents ZenvitecStatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusBarLabelZenvitec As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' BackColor is bound to the matching preview colour setting with OnPropertyChanged, so
    ''' assigning BackColor updates the setting at once.
    ''' </summary>
    Friend WithEvents btnPreviewColorSelectObject As System.Windows.Forms.Button
    Friend WithEvents btnPreviewColorClipboard As System.Windows.Forms.Button
    Friend WithEvents ColorDialogPreview As System.Windows.Forms.ColorDialog
    ''' <summary>
    ''' Both check boxes set Checked and CheckState together and start ticked.
    ''' </summary>
    Friend WithEvents chkShowSelectedGeometry As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowClipboardGeometry As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' These buttons match the items of cmContextMenuSelectedObject one for one; TabStop is False
    ''' for each of them.
    ''' </summary>
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnCut As System.Windows.Forms.Button
    Friend WithEvents btnInsertBefore As System.Windows.Forms.Button
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnPointUp As System.Windows.Forms.Button
    Friend WithEvents btnPointDown As System.Windows.Forms.Button
    Friend WithEvents btnReverse As System.Windows.Forms.Button
    ''' <summary>
    ''' These three buttons match cmnuSelectClipboardItem, cmnuDeleteClipboardItem and
    ''' cmnuDeleteAllClipboardItem.
    ''' </summary>
    Friend WithEvents btnSelectClipboardItem As System.Windows.Forms.Button
    Friend WithEvents btnDeleteClipboardItem As System.Windows.Forms.Button
    Friend WithEvents btnDeleteAllClipboardItem As System.Windows.Forms.Button
    ''' <summary>
    ''' Both picture boxes are put through ISupportInitialize BeginInit and EndInit around their
    ''' resource setup in InitializeComponent.
    ''' </summary>
    Friend WithEvents picManual As System.Windows.Forms.PictureBox
    Friend WithEvents picInfo As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' This button and btnOpenGeoJSONEditor match the two editor items at the end of the clipboard
    ''' context menu.
    ''' </summary>
    Friend WithEvents btnOpenWKTEditor As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuOpenWKTEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuOpenGeoJSONEditor As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Added to Controls first, this button has index 0 and so sits at the front of the z-order;
    ''' tvSelectedGeometry, added last, sits at the back.
    ''' </summary>
    Friend WithEvents btnOpenGeoJSONEditor As System.Windows.Forms.Button
End Class
