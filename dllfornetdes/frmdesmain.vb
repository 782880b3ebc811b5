' Declares the fields and disposal logic of a Windows Forms window. The constructor runs
' InitializeComponent, and the WithEvents fields hold the window's buttons, tree view, text boxes,
' pictures, panels and context-menu items. Private Boolean, integer and string fields keep state
' shared across the class's members. A PowerPacks ShapeContainer and an array of LineShape objects
' are exposed publicly, and constants mirror Windows size-message values.
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Drawing2D

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmdesmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The constructor does nothing but call InitializeComponent, so all control setup happens
    ''' there.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if disposing the component container
        ' throws.
        Try
            ' Managed components are released only on an explicit Dispose, where disposing is
            ' True; a finalizer call passes False and skips them, and the Nothing check covers a
            ' form that never created a container.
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
    ''' With WithEvents, handlers declared with Handles clauses attach whenever a control is
    ''' assigned to the field and detach when it is replaced.
    ''' </summary>
    Friend WithEvents cmdopenconffile As System.Windows.Forms.Button
    Friend WithEvents cmdexpconf As System.Windows.Forms.Button
    Friend WithEvents cmdexit As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents treDevices As System.Windows.Forms.TreeView
    Friend WithEvents txtnetdes As System.Windows.Forms.TextBox
    Friend WithEvents popupmenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuconfdev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnudevprop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuremcon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuremdev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents picnetwork As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents mnunew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblnetworkdes As System.Windows.Forms.Label
    Friend WithEvents panel_devicemodelinfo As System.Windows.Forms.Panel
    Friend WithEvents picdevmodel As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents buthide As Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtnetlabel As System.Windows.Forms.TextBox

#Region "Global Private Variables"
    Private nodeclick As Boolean
    Private picedit As Boolean
    Private blncancelclk As Boolean

    Private mnusave_file As Boolean
    Private init_txtclk, init_txtclk1 As Boolean
    Private useddev As String(,)
    Private dv, r, s, p As Integer
    Private linex, liney As Integer
    Private dbclickx, dbclicky As Integer
    Private conmove As Boolean
    Private picdrag As Boolean

    Private line_draw As Boolean
    Private line_startx As Integer
    Private line_starty As Integer

    Private picmove As Boolean
    Private seldev As String
    ''' <summary>
    ''' Starting as an empty string rather than Nothing lets string operations on strico work before
    ''' any other assignment.
    ''' </summary>
    Private strico As String = ""
    Private pic_refresh As Boolean
    Private rec As Integer
    Private pre_dev_num As Integer

    Private dragdevice As String

    Private strint_text As String()

#End Region

    ''' <summary>
    ''' LineShape objects draw only once they are added to a ShapeContainer such as ShapeCon.
    ''' </summary>
    Public Line1() As Microsoft.VisualBasic.PowerPacks.LineShape
    Public ShapeCon As Microsoft.VisualBasic.PowerPacks.ShapeContainer

#Region "Variables for code analysis"
    Private strdevmodelimgpath As String
#End Region

#Region "Variables for curosor position"
    Dim localmouseposition As Point
#End Region

#Region "New Form Resized"

    Private Const SC_RESTORE As Integer = 0
    ''' <summary>
    ''' WM_SIZE is the Windows message sent after a window's size changes.
    ''' </summary>
    Private Const WM_SIZE As Integer = &H5&
    ''' <summary>
    ''' SIZE_MINIMIZED and SIZE_MAXIMIZED are the wParam values WM_SIZE carries for those window
    ''' states.
    ''' </summary>
    Private Const SIZE_MINIMIZED As Integer = 1&
    Private Const SIZE_MAXIMIZED As Integer = 2&

#End Region

End Class
