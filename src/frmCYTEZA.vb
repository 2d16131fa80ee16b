' Defines the designer half of a partial WinForms form, holding its menu items, check box, picture
' box and tooltip, plus the private state that its other half works with. That state includes a
' QBFC13Lib session manager, tree-node fields for drag and drop, two lists of mapping objects, and
' a Win32 SendMessage import. Dispose frees the designer's component container before the base
' form disposes.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCYTEZA
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the component
        ' container throws.
        Try
            ' Components are only disposed on an explicit Dispose call, and only when the
            ' container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls, and assigning a new object to a
    ''' field moves those handlers to it.
    ''' </summary>
    Friend WithEvents FromFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FromRepositoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReleaseNotesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCytezaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManageCytezaSourceToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManageModelDefinitionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateCYTEZAModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateCYTEZAModelToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ByAccountNumberToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ByCategoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ByTaxLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteReportingModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DetailedHelpVideosToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ckZeroBal As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ByParentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private strCYTEZARepositorydsn As String
    Private mQBSession As QBFC13Lib.QBSessionManager
    Private mQBFunctions As QBFunctions
    ''' <summary>
    ''' Node references let tree handlers compare the current selection with the earlier one.
    ''' </summary>
    Private showNodeSelected As System.Windows.Forms.TreeNode
    Private previousNode As System.Windows.Forms.TreeNode
    ''' <summary>
    ''' The drag fields keep a dragged node's text, list id and source node for use when it is
    ''' dropped.
    ''' </summary>
    Private dragedItemText As String
    Private dragedItemListid As String
    Public CYTEZAMgmt As CYTEZAManagement
    Public draggedFrom As System.Windows.Forms.TreeNode
    Private mahaMultistepStatus As frmMultiStepStatus
    Public lPartnerSettings As PartnerSettings
    Private ovCYTEZAMappings As System.Collections.Generic.List(Of vCYTEZAMappings)
    Private ovCYTEZARollupMappings As System.Collections.Generic.List(Of CYTEZARollupMappings)
    Private imageSave As Integer
    Private strDestName As String
    Private strSelectedNode As String
    Private PrevNodeSelected As System.Windows.Forms.TreeNode
    Private strCYTEZAPath As String

    ''' <summary>
    ''' Declare Ansi binds to the SendMessageA export, with wParam and lParam passed as 32-bit
    ''' Integers.
    ''' </summary>
    Private Declare Ansi Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
End Class
