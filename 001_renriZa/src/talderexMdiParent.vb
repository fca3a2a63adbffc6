' Holds the designer half of a partial Windows Forms class: the panels, labels, buttons, menus and
' tab control it lays out, plus private fields for the rest of the class. Dispose releases the
' designer's component container, then always passes control to the base Form. Fields declared
' WithEvents can have their events bound through Handles clauses, including a BackgroundWorker and
' an optionlist instance. The type-level Imports of Component, Marshal and Thread let their shared
' members be called without qualifying them, and the MySQL and Crystal Reports imports bring those
' libraries' types into scope.
Imports System.ComponentModel.Component
Imports System.Runtime.InteropServices.Marshal
Imports System.Threading.Thread

Imports MySql.Data.MySqlClient
Imports CrystalDecisions.CrystalReports.Engine

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Form's Dispose run even if disposing the container
        ' throws.
        Try
            ' When disposing is False, the call comes from finalization, so managed objects are
            ' left alone. The container is also skipped when it was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlSideBase As System.Windows.Forms.Panel
    Friend WithEvents pnlHome As System.Windows.Forms.Panel
    Friend WithEvents pnlSeperate1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Uses the project's own TabControlEx type rather than the stock TabControl, and holds tabHome
    ''' as one of its pages.
    ''' </summary>
    Friend WithEvents TabForms As renriZa.TabControlEx
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents tabHome As System.Windows.Forms.TabPage
    Friend WithEvents pnlMainMenuBase As System.Windows.Forms.Panel
    Friend WithEvents pnlSeperator3 As System.Windows.Forms.Panel
    Friend WithEvents pnlClient As System.Windows.Forms.Panel
    Friend WithEvents pnlSeperate2 As System.Windows.Forms.Panel
    Friend WithEvents btnExpandMenuSide As System.Windows.Forms.Button
    Friend WithEvents pnlExpandMainMenu As System.Windows.Forms.Panel
    Friend WithEvents btnExpandMainMenu As System.Windows.Forms.Button
    Friend WithEvents pnlExpandGroupMenu As System.Windows.Forms.Panel
    Friend WithEvents pnlFavourite As System.Windows.Forms.Panel
    Friend WithEvents btnExpandGroupMenu As System.Windows.Forms.Button
    Friend WithEvents pnlExpandMenuSide As System.Windows.Forms.Panel
    Friend WithEvents pnlRequire As System.Windows.Forms.Panel
    Friend WithEvents pnlRelated As System.Windows.Forms.Panel
    Friend WithEvents pnlTools As System.Windows.Forms.Panel
    Friend WithEvents pnlSearch As System.Windows.Forms.Panel
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Owns the three close items declared just below.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CloseAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseAllButToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseThisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlRecent As System.Windows.Forms.Panel
    Friend WithEvents pnlDocuments As System.Windows.Forms.Panel
    Friend WithEvents pnlTransactions_List As System.Windows.Forms.Panel
    Friend WithEvents pnlTransactions As System.Windows.Forms.Panel
    Friend WithEvents pnlMasters_List As System.Windows.Forms.Panel
    Friend WithEvents pnlMasters As System.Windows.Forms.Panel
    Friend WithEvents pnlFinancial As System.Windows.Forms.Panel
    Friend WithEvents pnlDocuments_List As System.Windows.Forms.Panel
    Friend WithEvents pnlClientLogo As System.Windows.Forms.Panel
    Friend WithEvents pnlClientDetails As System.Windows.Forms.Panel
    Friend WithEvents lblClientDetails As System.Windows.Forms.Label
    Friend WithEvents lblClientCompany As System.Windows.Forms.Label
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents pnlipLogo As System.Windows.Forms.Panel
    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents pnlFeatures As System.Windows.Forms.Panel
    Friend WithEvents pnlLoading As System.Windows.Forms.Panel
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents lnklblralviriaerp As System.Windows.Forms.LinkLabel
    Friend WithEvents Button1 As System.Windows.Forms.Button

    Private talderexGV As renriZaVariables
    Public lstMasterCodeList1 As lstMasterCodeList
    ''' <summary>
    ''' Being WithEvents, this field lets Handles clauses bind to its events. Assigning a new
    ''' instance moves those bindings to the new object.
    ''' </summary>
    Private WithEvents optionlist1 As optionlist
    ''' <summary>
    ''' This is an array reference that stays Nothing until it is assigned or ReDim'd, so reading it
    ''' before then fails.
    ''' </summary>
    Private mdiFrmCall() As String
    Private userSpec As talderexRAFiles
    Private menuFile As String
    Private menulist As List(Of talderexRAFiles)
    Private menuSpec As talderexRAFiles
    Private editList As List(Of talderexRAFiles)
    Private tabCaption As String
    ''' <summary>
    ''' The viewer and the ReportDocument both start as Nothing and must be created before any
    ''' report can be shown.
    ''' </summary>
    Private crViewer As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Private myReport As ReportDocument


    ''' <summary>
    ''' WithEvents lets the DoWork, ProgressChanged and RunWorkerCompleted handlers attach with
    ''' Handles.
    ''' </summary>
    Private WithEvents bw As System.ComponentModel.BackgroundWorker
    Private proceedtoRun As Boolean
    ''' <summary>
    ''' Like any Integer field, it starts at 0, which is also a valid tab index.
    ''' </summary>
    Private _hotTabIndex As Integer
    Private generalStringVar As String

    ''' <summary>
    ''' This menu is not declared WithEvents, so its handlers can only be attached with AddHandler,
    ''' unlike ContextMenuStrip1.
    ''' </summary>
    Private cmMenuLink As ContextMenuStrip


End Class
