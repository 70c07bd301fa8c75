' Declares, as one part of the partial frmMain form class, the WithEvents fields through which the
' form reaches its split containers, bevel separator lines, toolbar buttons, menu items and custom
' panels. Because every field here is WithEvents, a frmMain method whose Handles clause names one
' of them is attached to whatever instance the field currently holds. While a field is still
' Nothing, those handlers receive no events, and assigning a different instance moves the wiring
' to it.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Friend WithEvents"

    ''' <summary>
    ''' The SplitContainer fields are declared one by one rather than as an array, so each can be
    ''' named on its own in a Handles clause. The numeric suffixes in these names do not run in
    ''' declaration order.
    ''' </summary>
    Friend WithEvents MainSplitter7 As System.Windows.Forms.SplitContainer
    Friend WithEvents ToolButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolButton8 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Separator lines are declared in groups of four, one per edge. The top edge uses BevelLine,
    ''' while the left, bottom and right edges use the distinct LeftBevel, BottomBevel and
    ''' RightBevel types. Suffix numbers within a group need not match: here TopSeparator16 sits
    ''' beside BottomSeparator15.
    ''' </summary>
    Friend WithEvents TopSeparator16 As BevelLine
    Friend WithEvents LeftSeparator16 As LeftBevel
    Friend WithEvents BottomSeparator15 As BottomBevel
    Friend WithEvents RightSeparator15 As RightBevel
    ''' <summary>
    ''' DirListView and OrgDirectoryPanel share the DirectoryPanel type, so one handler can serve both by
    ''' listing both events in its Handles clause, provided the signatures match.
    ''' </summary>
    Friend WithEvents DirListView As DirectoryPanel
    Friend WithEvents RightSeparator16 As RightBevel
    Friend WithEvents BottomSeparator16 As BottomBevel
    Friend WithEvents LeftSeparator17 As LeftBevel
    Friend WithEvents TopSeparator17 As BevelLine
    Friend WithEvents MainSplitter12 As System.Windows.Forms.SplitContainer
    Friend WithEvents MainSplitter13 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' The ToolStripButton fields give each button its own Handles target. A ToolStripButton
    ''' receives clicks only after it is added to a ToolStrip's Items collection.
    ''' </summary>
    Friend WithEvents ToolButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolButton12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolButton13 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolButton14 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolButton15 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolButton16 As System.Windows.Forms.ToolStripButton
    Friend WithEvents LeftSeparator18 As LeftBevel
    Friend WithEvents BottomSeparator17 As BottomBevel
    Friend WithEvents RightSeparator17 As RightBevel
    Friend WithEvents TopSeparator18 As BevelLine
    ''' <summary>
    ''' Friend lets any code in the same assembly replace this field. Assigning a new ControlHost
    ''' moves the Handles wiring to the new instance and leaves the old one unwired.
    ''' </summary>
    Friend WithEvents FileListView As ControlHost
    Friend WithEvents LeftSeparator19 As LeftBevel
    Friend WithEvents RightSeparator18 As RightBevel
    Friend WithEvents BottomSeparator18 As BottomBevel
    Friend WithEvents TopSeparator19 As BevelLine
    Friend WithEvents MainSplitter14 As System.Windows.Forms.SplitContainer
    Friend WithEvents TopSeparator20 As BevelLine
    Friend WithEvents RightSeparator19 As RightBevel
    Friend WithEvents LeftSeparator20 As LeftBevel
    Friend WithEvents BottomSeparator19 As BottomBevel
    Friend WithEvents LeftSeparator21 As LeftBevel
    Friend WithEvents TopSeparator21 As BevelLine
    Friend WithEvents RightSeparator20 As RightBevel
    Friend WithEvents BottomSeparator20 As BottomBevel
    Friend WithEvents MainSplitter6 As System.Windows.Forms.SplitContainer
    Friend WithEvents OrgDirectoryPanel As DirectoryPanel
    Friend WithEvents FindFilesSplitter As System.Windows.Forms.SplitContainer
    Friend WithEvents FindGroupPanel As FindPanel3
    ''' <summary>
    ''' The menu-item and separator fields declared after CalendarMenu are WithEvents, so each
    ''' item's Click can be bound separately. Declaring them beside CalendarMenu does not by itself
    ''' put them in that menu; membership depends on what is added to its Items collection.
    ''' </summary>
    Friend WithEvents CalendarMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CalendarWeekMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalendarMonthMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelectMultipleDaysMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalendarOptionsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ScrollMonthWheelMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FolderOptionsGroupField As ScanOptionsPanel
    Friend WithEvents WaitingGroup As LoadingOverlay
    Friend WithEvents CalendarGroupField As CalendarGroupPanel
    Friend WithEvents ScanStatusGroupField As ScanProgressPanel
    Friend WithEvents ScanSyncMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScanInitMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScanOptionsGroupField As DateSizeFilterPanel
    Friend WithEvents ProgressOverlayGroup As ProgressOverlay
    Friend WithEvents WinControlsTab2 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Three toolbars share the DirectoryToolbar type, and the ToolbarControl fields below share
    ''' another type. If one handler lists the same event from several of these toolbars, it must
    ''' use the event's sender, where the event supplies one, to tell which toolbar raised it.
    ''' </summary>
    Friend WithEvents OrgDirToolStrip As DirectoryToolbar
    Friend WithEvents HdvDirToolStrip As DirectoryToolbar
    Friend WithEvents FindDirToolStrip As DirectoryToolbar
    Friend WithEvents OrgFileToolStrip As ToolbarControl
    Friend WithEvents MainSplitter10 As System.Windows.Forms.SplitContainer
    Friend WithEvents HdvFileToolStrip As ToolbarControl
    Friend WithEvents FindFileToolStrip As ToolbarControl
    Friend WithEvents HdvPictureToolStrip As ContextMenuHost
    Friend WithEvents MainToolStrip2 As StatusToolbar
    Friend WithEvents HoverSpeedOptionsField As MouseSpeedOptions
    Friend WithEvents StatsOptionsField As FileCountPanel
    Friend WithEvents ResetMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreScreenMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReinstallMenu As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The order of these field declarations does not set z-order or tab order. Both follow how
    ''' controls are added to their parents' Controls collections and what TabIndex values they are
    ''' given.
    ''' </summary>
    Friend WithEvents SyncButton As HoverButtonControl
#End Region

End Class
