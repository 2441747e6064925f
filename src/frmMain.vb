' Holds the designer half of the main form: it declares the grids, split containers, detail text
' boxes, list box, menu items and graph controls, and it disposes the designer-owned components.
' It also declares the form's constants and a few private state fields. The Integer fields start
' at 0 and boolGraphRefresh starts at False.
Option Explicit On

Imports System
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Dispose still runs if disposing the components throws.
        Try
            ' When disposing is False, the call comes from finalization, so managed components are
            ' left alone. components is Nothing when the designer created no container-held
            ' components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form disposal releases the window handle and the child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach event handlers to these controls. Friend lets other
    ''' code in the same assembly reach them.
    ''' </summary>
    Friend WithEvents lblDatabaseTable As System.Windows.Forms.Label
    Friend WithEvents scDatabase As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' The grids use the project's DataGridViewEX type instead of the stock DataGridView, so grid
    ''' behaviour depends on that class.
    ''' </summary>
    Friend WithEvents dgvDatabaseView As BESTTIME_MASTER_for_TRACK.DataGridViewEX
    Friend WithEvents pnlIndivisualDetail As System.Windows.Forms.Panel
    Friend WithEvents scIndivisualView1 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvIndivisual As BESTTIME_MASTER_for_TRACK.DataGridViewEX
    Friend WithEvents dgvIndivisualLap As BESTTIME_MASTER_for_TRACK.DataGridViewEX
    Friend WithEvents scRaceView1 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvRace As BESTTIME_MASTER_for_TRACK.DataGridViewEX
    Friend WithEvents pnlRaceDetail As System.Windows.Forms.Panel
    Friend WithEvents txtRaceDetail1 As System.Windows.Forms.TextBox
    Friend WithEvents lblRaceDetail1 As System.Windows.Forms.Label
    Friend WithEvents txtRaceDetail2 As System.Windows.Forms.TextBox
    Friend WithEvents lblRaceDetail2 As System.Windows.Forms.Label
    Friend WithEvents txtRaceDetail3 As System.Windows.Forms.TextBox
    Friend WithEvents lblRaceDetail3 As System.Windows.Forms.Label
    Friend WithEvents txtIndivisualDetail4 As System.Windows.Forms.TextBox
    Friend WithEvents lblIndivisualDetail4 As System.Windows.Forms.Label
    Friend WithEvents txtIndivisualDetail3 As System.Windows.Forms.TextBox
    Friend WithEvents lblIndivisualDetail3 As System.Windows.Forms.Label
    Friend WithEvents txtIndivisualDetail2 As System.Windows.Forms.TextBox
    Friend WithEvents lblIndivisualDetail2 As System.Windows.Forms.Label
    Friend WithEvents txtIndivisualDetail1 As System.Windows.Forms.TextBox
    Friend WithEvents lblIndivisualDetail1 As System.Windows.Forms.Label
    Friend WithEvents lbDatabaseTable As System.Windows.Forms.ListBox
    Friend WithEvents msSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmiRestore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlGraph As System.Windows.Forms.Panel
    Friend WithEvents pnlGraphView As System.Windows.Forms.Panel
    Friend WithEvents cbGraphSex As System.Windows.Forms.ComboBox
    Friend WithEvents lblGraphSex As System.Windows.Forms.Label
    Friend WithEvents cbGraphGroup As System.Windows.Forms.ComboBox
    Friend WithEvents lblGraphGroup As System.Windows.Forms.Label
    Friend WithEvents lblGraphName As System.Windows.Forms.Label
    Friend WithEvents picGraphView As System.Windows.Forms.PictureBox
    Friend WithEvents dgvGraphName As BESTTIME_MASTER_for_TRACK.DataGridViewEX
    Friend WithEvents lblGraphRecord1 As System.Windows.Forms.Label
    Friend WithEvents lblGraphScope1 As System.Windows.Forms.Label
    ''' <summary>
    ''' A MaskedTextBox limits what can be typed to its Mask pattern, which is set outside this
    ''' declaration.
    ''' </summary>
    Friend WithEvents mtxtGraphScope1 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lblGraphScope2 As System.Windows.Forms.Label
    Friend WithEvents mtxtGraphScope2 As System.Windows.Forms.MaskedTextBox

    ''' <summary>
    ''' 定数
    ''' </summary>
    Private Const MIN_YEAR As Integer = 1900
    ''' <summary>
    ''' Together with MIN_YEAR, this gives an inclusive range of 200 years, from 1900 through 2099.
    ''' </summary>
    Private Const MAX_YEAR As Integer = 2099
    ''' <summary>
    ''' This is the hint text telling the user that the ESC key cancels.
    ''' </summary>
    Private Const CANCEL_STRING As String = "ESCキーでキャンセル"

    ''' <summary>
    ''' These are sizes in pixels, the layout unit of Windows Forms: 136 wide and 19 high.
    ''' </summary>
    Private Const FILTER_WIDTH As Integer = 136
    Private Const FILTER_HEIGHT As Integer = 19

    ''' <summary>
    ''' These fields hold form state between events. Each keeps its default value until code assigns
    ''' it.
    ''' </summary>
    Private intFrozenIndex As Integer
    Private boolGraphRefresh As Boolean
    Private intColumnIndex As Integer
    Private intKeyID As Integer
    Private intLapKeyID As Integer

End Class
