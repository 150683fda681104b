' Holds the state of the main application window: the designer-built controls it wires through
' WithEvents, the constants for recent files and CSV import/export, and fields for saved window
' bounds, grid column colours and the current sort column. The controls are a tree view and
' splitter on a side panel, a tab control with variable and log pages, a menu strip, toolbar
' buttons, a status label, a tray icon and a timer. The form implements ILandadorFormMain, so it
' can be reached through that interface as well as directly.
Imports Landador.Utility
Imports System.IO
Imports Landador.Controlli.TreeViewEx
Imports System.Xml.Serialization
Imports System.ServiceProcess
Imports Landador.ModbusSlaveUI
Imports Landador.ModbusSlave
Imports System.Resources
Imports System.Threading
Imports Landador.Database
Imports System.Runtime.InteropServices
Imports C1.Win.C1FlexGrid
Imports System.Deployment.Application
Imports Landador.McLog
Imports Landador.Driver

Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    Implements ILandadorFormMain

    Private Const NO_NAME As String = "__NO_NAME__"

    ''' <summary>
    ''' Application object the form works with; it stays Nothing until something assigns it, so any
    ''' use must come after that.
    ''' </summary>
    Private mLandadorApplication As LandadorApplication
    ''' <summary>
    ''' Click counter; as an Integer field it starts at zero each time a new form instance is
    ''' created.
    ''' </summary>
    Private mClicks As Integer

    'file più recenti
    Private Const MAX_FILE_RECENTI As Integer = 20

    'Applicazione ridotta a icona
    Private mLeft As Integer
    Private mTop As Integer
    Private mWidth As Integer
    Private mHeight As Integer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with a Handles clause attach automatically when a control is
    ''' assigned to its field; assigning a new control moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents pnlSX As System.Windows.Forms.Panel
    Friend WithEvents TV As Landador.Controlli.TreeViewEx
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend WithEvents Timer1Secondo As System.Windows.Forms.Timer
    Friend WithEvents TabControl As Landador.Controlli.TabControlEx
    Friend WithEvents tpVariabili As System.Windows.Forms.TabPage
    Friend WithEvents tpLog As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Tray icon shown in the Windows notification area while its Visible property is True.
    ''' </summary>
    Friend WithEvents NI As System.Windows.Forms.NotifyIcon
    Friend WithEvents mnuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents msFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileNuovo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileApri As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSalva As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSalvaConNome As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msFileProgettiRecenti As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msFileImporta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileGeneraDBF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msFileEsci As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditTaglia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditCopia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditIncolla As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msEditProprietà As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditElimina As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddConnessione As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddDispositivo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddVariabile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumenti As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msAddModbusSlave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddMapping As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsModbusSlave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsMapping As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSep5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ctlLogger As Landador.McLog.LoggerControl
    Friend WithEvents msAddSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msAddDatabase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddMappingDatabase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsDatabase As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsMappingDatabase As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSep6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msStrumentiTopMost As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiutoUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents slVer As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' These later declarations use the short type names, which resolve through the
    ''' System.Windows.Forms namespace that a Windows Forms project imports by default.
    ''' </summary>
    Friend WithEvents msStrumentiOpzioniOPC As ToolStripMenuItem
    Friend WithEvents cmSep3 As ToolStripSeparator
    Friend WithEvents cmLogSingolo As ToolStripMenuItem
    Friend WithEvents cmLogAll As ToolStripMenuItem

    ''' <summary>
    ''' If assigned to a Windows Forms Timer Interval, which is in milliseconds, 200 means a tick
    ''' every fifth of a second.
    ''' </summary>
    Private Const IntervalTimerChiusura As Integer = 200

    ''' <summary>
    ''' Paired colours let grid columns that can be edited stand out from those shown with the
    ''' standard colour.
    ''' </summary>
    Private mColoreColonneModificabili As System.Drawing.Color
    Private mColoreStandard As System.Drawing.Color

    'dialog import/export da file csv
    Private Const FilterCSV As String = "File CSV (*.csv)|*.csv"

    'costanti per l'importazione/esportazione delle variabili
    Private Const IMP_EXP_INTESTAZIONE As String = "Name;RefreshTime;" & _
                                                    "Tipo;Indirizzo;TipoDati;Bit;" & _
                                                    "Attivo;Description"
    ''' <summary>
    ''' Must agree with the header above: splitting IMP_EXP_INTESTAZIONE on ";" yields eight column
    ''' names, from Name through Description, so each CSV row is expected to carry eight fields in
    ''' that order.
    ''' </summary>
    Private Const IMP_EXP_SEP As String = ";"

    ''' <summary>
    ''' Index of the grid column currently sorted; as an Integer field it starts at 0, the first
    ''' column, until it is set.
    ''' </summary>
    Private mSortingCol As Integer

End Class
End Namespace
