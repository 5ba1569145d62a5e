' Declares one more part of the configuration form's partial class: control fields for a
' search-and-replace tool page, a file-count limit and an event-log option, plus private state
' fields. Every control field is declared WithEvents, so handlers in the same class can bind to it
' with Handles clauses. A declaration here only reserves the reference, which stays Nothing until
' a control is assigned to it. The private fields hold two menu helper objects, three TreeDBClass
' references and a Boolean flag, and none of them is initialised in these declarations.
Imports System.Text.RegularExpressions
Imports eDocArrangement2Lib

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' While a WithEvents field refers to a control, that control's events reach the Handles-bound
    ''' handlers; assigning a different control to the field moves those bindings to the new object.
    ''' </summary>
    Friend WithEvents ToolReplaceListPanel2 As System.Windows.Forms.Panel
    Friend WithEvents ToolReplaceListLabel2 As System.Windows.Forms.Label
    Friend WithEvents ToolReplaceListPanel1 As System.Windows.Forms.Panel
    Friend WithEvents btnToolReplaceListAddReplace As System.Windows.Forms.Button
    Friend WithEvents ToolReplaceListLabel1 As System.Windows.Forms.Label
    Friend WithEvents PanelToolReplace As System.Windows.Forms.Panel
    Friend WithEvents ToolReplacePanel1 As System.Windows.Forms.Panel
    Friend WithEvents tabToolReplace As System.Windows.Forms.TabControl
    Friend WithEvents tabToolReplaceMain As System.Windows.Forms.TabPage
    Friend WithEvents ToolReplacePanel4 As System.Windows.Forms.Panel
    ''' <summary>
    ''' The seven search-result column fields declared further down are separate objects from this
    ''' grid, and they only appear in it once they are added to its Columns collection.
    ''' </summary>
    Friend WithEvents gridToolReplaceSearchResult As System.Windows.Forms.DataGridView
    Friend WithEvents ToolReplacePanel3 As System.Windows.Forms.Panel
    Friend WithEvents txtToolReplaceReplaceString As System.Windows.Forms.TextBox
    Friend WithEvents ToolReplacePanel6 As System.Windows.Forms.Panel
    Friend WithEvents btnToolReplacePreview As System.Windows.Forms.Button
    Friend WithEvents ToolReplacePanel7 As System.Windows.Forms.Panel
    Friend WithEvents btnToolReplaceReplace As System.Windows.Forms.Button
    Friend WithEvents ToolReplaceLabel3 As System.Windows.Forms.Label
    Friend WithEvents ToolReplacePanel2 As System.Windows.Forms.Panel
    Friend WithEvents txtToolReplaceSearchString As System.Windows.Forms.TextBox
    Friend WithEvents ToolReplacePanel8 As System.Windows.Forms.Panel
    Friend WithEvents chkToolReplaceSearchRegexp As System.Windows.Forms.CheckBox
    Friend WithEvents ToolReplacePanel5 As System.Windows.Forms.Panel
    Friend WithEvents btnToolReplaceSearch As System.Windows.Forms.Button
    Friend WithEvents ToolReplaceLabel2 As System.Windows.Forms.Label
    Friend WithEvents tabToolReplaceTargetType As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The three fields that follow, one checkbox column and two text columns, are the column
    ''' objects intended for this target grid.
    ''' </summary>
    Friend WithEvents gridToolReplaceTargetPanel As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' The Global qualifier makes the type resolve from the root namespace, so a namespace named
    ''' System inside the project cannot shadow it.
    ''' </summary>
    Friend WithEvents PanelListCheck As Global.System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents PanelListTargetPanel As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PanelListPanelType As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolReplaceLabel1 As System.Windows.Forms.Label
    Friend WithEvents PanelToolFolder As System.Windows.Forms.Panel
    Friend WithEvents ToolFolderLabel1 As System.Windows.Forms.Label
    Friend WithEvents ToolReplaceSearchResultCheckBox As Global.System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ToolReplaceSearchResultTargetItemName As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolReplaceSearchResultTargetPanel As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolReplaceSearchResultTargetItemValue As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolReplaceSearchResultReplaceValue As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolReplaceSearchResultReplaceResult As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolReplaceSearchResultPath As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolReplacePanel9 As System.Windows.Forms.Panel
    Friend WithEvents txtToolReplaceTargetItemName As System.Windows.Forms.TextBox
    Friend WithEvents ToolReplaceLabel4 As System.Windows.Forms.Label
    Friend WithEvents ToolReplaceListPanel3 As System.Windows.Forms.Panel
    Friend WithEvents ToolReplaceListLabel3 As System.Windows.Forms.Label
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents PanelMaximumNumberOfFile As System.Windows.Forms.Panel
    Friend WithEvents Label20 As System.Windows.Forms.Label
    ''' <summary>
    ''' This free-text box sits beside chkMaximumNumberOfFile, and any numeric limit taken from it
    ''' has to be parsed from its Text string.
    ''' </summary>
    Friend WithEvents txtMaximumNumberOfFile As System.Windows.Forms.TextBox
    Friend WithEvents chkMaximumNumberOfFile As System.Windows.Forms.CheckBox
    Friend WithEvents chkDoNotOutputEventLog As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' The menu helpers are plain Private fields without WithEvents, so their events cannot be
    ''' bound with Handles clauses.
    ''' </summary>
    Private mContextMenu As AppConfigMenuClass

    Private mMacroContextMenu As AppMacroMenuClass

    ''' <summary>
    ''' This single declaration creates two independent TreeDBClass fields, mSetting and
    ''' mProcSetting, and both start as Nothing.
    ''' </summary>
    Private mSetting, mProcSetting As TreeDBClass

    ''' <summary>
    ''' As a Boolean field, this flag reads False until code sets it.
    ''' </summary>
    Private _mClickedCloseButton As Boolean

    ''' <summary>
    ''' This is a third TreeDBClass reference, distinct from mSetting and mProcSetting.
    ''' </summary>
    Private mSettingTool As TreeDBClass
    Private mAppToolReplaceFormCommon As AppToolReplaceFormCommonClass

End Class
