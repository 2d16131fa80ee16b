' Holds the designer-managed half of the main form: grid columns, menu items, an event log and
' tooltips declared WithEvents so handlers can bind to them, plus public state such as customer,
' partner and consultant ids, a trial flag and data-source availability flags. The constructor
' only builds the controls, and Dispose releases the designer's component container before the
' base form cleans up.
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Windows.Forms
Imports Intuit.Ipp.Core
Imports Intuit.Ipp.Data
Imports Intuit.Ipp.Exception
Imports Intuit.Ipp.QueryFilter
Imports Intuit.Ipp.Security
Imports QBAccount
Imports RDALIB
Imports System.ComponentModel
Imports System.Diagnostics

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MyMainForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private WithEvents myEventLog As System.Diagnostics.EventLog
    Private WithEvents myToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents ModuleName As DataGridViewTextBoxColumn
    Friend WithEvents ActiveFileGUID As DataGridViewTextBoxColumn
    Friend WithEvents partnerid As DataGridViewTextBoxColumn
    Friend WithEvents NewModelFormToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TeamstersReportsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TrusteeeReportToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FinalizeToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' Left as Nothing here. Code that reads License, CYTEZAMgmt or lPartnerSettings before they are
    ''' assigned gets a NullReferenceException.
    ''' </summary>
    Public License As LicenseManagement
    ''' <summary>
    ''' Field initializers run before the constructor body, so this status form exists even before
    ''' InitializeComponent has created any controls.
    ''' </summary>
    Public gMultistepStatus As New frmMultiStepStatus
    Private CYTEZAMgmt As CYTEZAManagement

    Public QQubeAvailable As Boolean = False
    Public QODBCAvailable As Boolean = False
    Private m_strSettingName As String
    Public iCustId As Integer = 0
    Public iPartnerId As Integer = 0
    Public iConsultantId As Integer = 0
    Public isTrialMode As Boolean = False
    Public lPartnerSettings As PartnerSettings

    Private bisOEM As Boolean = False
    Private strahadatabase As String = ""
    Private strSummaryLevel As String = ""
    Private frmisInitized As Boolean = False
    Private cytezaAutoloadModel As Boolean = False
    Private strOrderBy As String = "DESC" 'default for this form to show last year data at top of grid
    Private strUpdateVersion As String

    Private ReadOnly strThisRunningVersion As String = String.Format(My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & "." & My.Application.Info.Version.Build.ToString & "." & My.Application.Info.Version.Revision.ToString)

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from finalization, where other managed objects
        ' must not be touched. A form with no designer components leaves components as Nothing,
        ' hence the check.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
