' Holds the fields and teardown for a Windows Forms checkout window: its event-wired controls, a
' fixed color palette, the current activity mode and process step, row and quantity tracking, grid
' font size, zone identity, a loading flag, and references to a sync client, a database helper and
' client settings. Dispose releases the component container before the base form tears itself
' down, and the constructor only calls InitializeComponent. The form starts in check-out mode at
' the zone-setting step, with row and quantity both at -1.
Imports System.Data.SqlClient
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCheckout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form's Dispose still runs even if disposing the
        ' component container throws.
        Try
            ' Managed components are released only on an explicit Dispose call (disposing True),
            ' and only if the container was ever created, since it may be Nothing.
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
    ''' WithEvents lets handlers attach through Handles clauses, and assigning a new control to one
    ''' of these fields moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents mnuModeCheckIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuModeCheckOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuModeCheckInUniqueItems As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShortcuts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CompleteUserGuideToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BasicUserGuideToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GetHelpFromRalvariaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GetLatestXPressToolsVersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents imgList16x16 As System.Windows.Forms.ImageList
    Friend WithEvents btnQtySubtract As System.Windows.Forms.Button
    Friend WithEvents tmrFilterItems As System.Windows.Forms.Timer
    Friend WithEvents lblCurrentZone As System.Windows.Forms.LinkLabel
    Friend WithEvents picReadyToSetZone As System.Windows.Forms.PictureBox
    Friend WithEvents SyncNowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pbConnected As System.Windows.Forms.PictureBox
    Friend WithEvents numOval As NumberOval
    Friend WithEvents tmrMaximize As System.Windows.Forms.Timer
    Friend WithEvents colQty As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTag As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDescription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCatalog As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colItemType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StatusName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIssuedTo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StatusID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colItemId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CatalogItemID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnIncreaseFontSize As Button
    Friend WithEvents btnDecreaseFontSize As Button
    Friend WithEvents mnuUseImages As ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As ToolStripMenuItem

    Private ColorLightBlue As Color = Color.FromArgb(201, 233, 240)
    Private ColorBlue As Color = Color.FromArgb(129, 210, 225)
    Private ColorLightOrange As Color = Color.FromArgb(250, 218, 177)
    Private ColorOrange As Color = Color.FromArgb(255, 192, 128)
    Private ColorDarkBrown As Color = Color.FromArgb(64, 0, 0)
    Private ColorDarkBlue As Color = Color.FromArgb(0, 68, 87)
    ''' <summary>
    ''' Starts empty.
    ''' </summary>
    Private m_BackColorOrig As Color
    Private Const COLOR_STEP As Integer = 15

    ''' <summary>
    ''' Check-out is the default mode until something else assigns this field.
    ''' </summary>
    Private m_modeCurrent As ACTIVITY_TYPES = ACTIVITY_TYPES.CHECK_OUT
    ''' <summary>
    ''' Zone setting is the first process step a new form is in.
    ''' </summary>
    Private m_processStep As PROCESS_STEP = PROCESS_STEP.SETTING_ZONE

    Private SIZE_PIC_USER As New Size(712, 255)
    Private SIZE_PIC_ITEM As New Size(613, 154)

    Private m_bUserCheckedOutItemsDisplayed As Boolean = False


    ''' <summary>
    ''' -1 can never be a grid row index, so it marks "no row" until a real index is stored.
    ''' </summary>
    Private m_CurrentRow As Integer = -1
    ''' <summary>
    ''' -1 likewise marks that no quantity has been read.
    ''' </summary>
    Private m_CurrentQty As Integer = -1 ' quantity reader input--may or may not be used depending on Settings flags
    Private m_bKeyPressedInSearchBox As Boolean = False

    ''' <summary>
    ''' Starting point size for the grid font.
    ''' </summary>
    Private m_iGridFontSize As Integer = 10

    Private m_iZoneId As Integer
    Private m_sZoneName As String

    ''' <summary>
    ''' Starts True while the form is being set up.
    ''' </summary>
    Private m_bLoading As Boolean = True

    ' when new quantity scanned, append first digit instead of prepending for next digit
    Dim m_boolXPTQTYAppendNext As Boolean = False
    Dim m_bQtyEnabled As Boolean = False

    ' sync client
    Private m_RalvariaSync As Ralvaria.DatabaseSyncClient.cDatabaseSync

    ''' <summary>
    ''' Both references start as Nothing and must be assigned before any member is used.
    ''' </summary>
    Private m_db As Ralvaria.Utilities.cDb = Nothing
    Private m_settings As cClientSettings = Nothing
    ''' <summary>
    ''' KeyValuePair is a structure, so this starts as key 0 with a Nothing value rather than being
    ''' Nothing itself.
    ''' </summary>
    Private m_SelectedEntity As KeyValuePair(Of Integer, String)

    ''' <summary>
    ''' InitializeComponent has to run before any code touches the control fields, which stay
    ''' Nothing until it does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
