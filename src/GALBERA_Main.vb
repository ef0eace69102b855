' Declares the state, native imports, controls, construction and disposal of the application's
' main Windows Forms window. Option Strict and Option Explicit make every narrowing conversion
' explicit and every variable declared in this part of the class. Working state lives in private
' fields: a GPS source, a satellite collection, map bitmaps with pan and zoom offsets, export
' coordinates and files, and a form state that starts as stopped. Controls and event sources are
' declared WithEvents so that methods with Handles clauses bind to them, and none of the control
' fields is set until the constructor has run InitializeComponent.
#Region " Option Statements "

Option Strict On
Option Explicit On

#End Region

#Region " Imports Statements "

Imports System
Imports System.Windows.Forms

Imports System.Runtime.InteropServices


Imports System.IO
Imports JWHH.Utils
Imports Utility

#End Region

Partial Public Class GALBERA_Main
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ' Interop functions 
    Private Declare Function ShellExecuteEx Lib "coredll" (ByRef ex As ShellExecuteInfo) As Integer
    ''' <summary>
    ''' Native import from coredll, the Windows CE core library; each pointer obtained from
    ''' LocalAlloc must be passed here once, or its block stays allocated.
    ''' </summary>
    Private Declare Sub LocalFree Lib "coredll" (ByVal ptr As IntPtr)
    ''' <summary>
    ''' Returns a pointer to a block of size bytes, or IntPtr.Zero when the allocation fails, so
    ''' callers must check the result before writing to it.
    ''' </summary>
    Private Declare Function LocalAlloc Lib "coredll" (ByVal flags As Integer, _
                        ByVal size As Integer) As IntPtr

    ''' <summary>
    ''' A Visual Basic Collection is indexed from 1, so loops over it must run from 1 to Count
    ''' rather than from 0.
    ''' </summary>
    Private moSatelites As Collection
    Private mnSatOffset As Integer = 0
    Private moLastSatUpdate As UpdateSatellite
    ''' <summary>
    ''' A TextWriter buffers its output, so text written here may not reach the file until the
    ''' writer is flushed or closed.
    ''' </summary>
    Private moFile As TextWriter
    Private moFileLog As TextWriter
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so string methods can be called on it before
    ''' any value is assigned.
    ''' </summary>
    Private msCurrentMarker As String = ""
    Private mbHasChangedMarker As Boolean = False

    Friend WithEvents lstLog As System.Windows.Forms.ListBox


    ''' <summary>
    ''' Because this field is WithEvents, assigning a new GPS object unhooks handlers from the old
    ''' one and hooks them to the new one; while the field is Nothing, no GPS events arrive.
    ''' </summary>
    Private WithEvents moGPS As OpenNETCF.IO.Serial.GPS.GPS
    Private moInvoker As UISafeInvoker

    ''' <summary>
    ''' The form begins in the stopped state, before any GPS connection is made.
    ''' </summary>
    Private menuFormState As eFormState = eFormState.eFormState_Stopped

    Private WithEvents moPower As PsionTeklogix.Power.PowerManagement
    Private mbolJustSuspended As Boolean

    ''' <summary>
    ''' Starts as Nothing, so handlers bound to this field receive no events until a map object is
    ''' assigned.
    ''' </summary>
    Private WithEvents moMap As YahooMap = Nothing

    ''' <summary>
    ''' Decimal holds base-ten digits exactly, so coordinates kept here compare equal without the
    ''' rounding drift that Double values can show.
    ''' </summary>
    Private pdCurrentMapLong As Decimal
    Private pdCurrentMapLat As Decimal

    ''' <summary>
    ''' Export starts disabled, whatever the options later select.
    ''' </summary>
    Private penuCurrentExportType As GALBERA_Options.eExportType = GALBERA_Options.eExportType.eExportType_Disabled
    Private pdCurrentExportLong As Decimal
    Private pdCurrentExportLat As Decimal
    Private pdCurrentExportAlt As Decimal

    Private moOptions As GALBERA_Options

    Private msExportFile As String
    Private msExportFileLog As String

    Private moServer As SimpleTCP

    Private msKMLSatteliteInformation As String = ""

    ' zoom information
    Private moDraggingStart As System.Drawing.Point = Nothing
    Private mbolIsDragging As Boolean

    Private moLargeMapBitmap As Bitmap = Nothing
    Private mnOffsetX As Integer
    Private mnOffsetY As Integer

    Private mnOffsetXOrig As Integer
    Private mnOffsetYOrig As Integer

    ''' <summary>
    ''' mnZoomIndex is initialised from this constant, so changing it moves both the upper limit of
    ''' the range and the zoom level a new map starts at.
    ''' </summary>
    Private Const kMaxZoomIndex As Integer = 4
    Private mdZoomDeltaX As Double
    Private mdZoomDeltaY As Double
    ''' <summary>
    ''' The zoom index starts equal to kMaxZoomIndex, so a freshly loaded map begins at the top of
    ''' the zoom range.
    ''' </summary>
    Private mnZoomIndex As Integer = kMaxZoomIndex
    Private moBmpZoom As Bitmap


    Private WithEvents moKeyboard As Utility.HotKeys

    Private moMapTiming As FreqTimer
    Private mbolIsExporting As Boolean = False


    Private meFormStartColor As Color

    Private mbolHaveSetWAAS As Boolean = False

    ''' <summary>
    ''' An unassigned Date holds the type's minimum value, so any elapsed-time comparison against
    ''' this field sees a very large interval before the first assignment.
    ''' </summary>
    Private mdLastExport As Date


    Friend WithEvents cmdExportManual As System.Windows.Forms.Button
    ''' <summary>
    ''' A System.Windows.Forms.Timer raises Tick on the UI thread, so its handlers may read and
    ''' update controls directly.
    ''' </summary>
    Friend WithEvents tmrLayout As System.Windows.Forms.Timer
    Friend WithEvents tmrExport As System.Windows.Forms.Timer
    Friend WithEvents pnSatelliteDOP As System.Windows.Forms.Panel

    Friend WithEvents txtVDOP As System.Windows.Forms.TextBox
    Friend WithEvents txtPDOP As System.Windows.Forms.TextBox
    Friend WithEvents txtHDOP As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents mnuSataliteDOP As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAntaris As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAntarisQuerySBAS As System.Windows.Forms.MenuItem


    ''' <summary>
    ''' Code running on a separate thread must not touch controls directly; Windows Forms controls
    ''' may only be used from the thread that created them.
    ''' </summary>
    Private moExportThread As Threading.Thread
    Friend WithEvents picMap As System.Windows.Forms.PictureBox
    Friend WithEvents cmdDebugSerial As System.Windows.Forms.Button

    Friend WithEvents atxMapStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents pnMap As System.Windows.Forms.Panel
    Friend WithEvents pnDebug As System.Windows.Forms.Panel

    ''' <summary>
    ''' The menu fields below are plain references to menu items, which only respond to clicks
    ''' through handlers bound by Handles clauses.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebug As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMap As System.Windows.Forms.MenuItem
    Friend WithEvents pnGPSControls As System.Windows.Forms.Panel
    Friend WithEvents txtNumSat As System.Windows.Forms.TextBox
    Friend WithEvents txtDirection As System.Windows.Forms.TextBox
    Friend WithEvents txtSpeed As System.Windows.Forms.TextBox
    Friend WithEvents txtAltitude As System.Windows.Forms.TextBox
    Friend WithEvents txtLongitude As System.Windows.Forms.TextBox
    Friend WithEvents txtLatitude As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblSpeed As System.Windows.Forms.Label
    Friend WithEvents lblDirection As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnStartStop As System.Windows.Forms.Panel
    Friend WithEvents lblSerialPort As System.Windows.Forms.Label
    Friend WithEvents nudComPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdGPSStartStop As System.Windows.Forms.Button
    Friend WithEvents mnuRefreshMap As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainMap As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbortLoad As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuZoomIn As System.Windows.Forms.MenuItem
    Friend WithEvents mnuZoomOut As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Ten strength panels are declared, numbered 1 to 10, each paired with lblSatNumN and
    ''' lblSatSNRN labels of the same number.
    ''' </summary>
    Friend WithEvents pnStrength3 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength2 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength1 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength4 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength5 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength6 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength7 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength8 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength9 As System.Windows.Forms.Panel
    Friend WithEvents pnStrength10 As System.Windows.Forms.Panel
    Friend WithEvents lblSatNum1 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR1 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR6 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum6 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR4 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum4 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR3 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum3 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR2 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum2 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR7 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum7 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR8 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum8 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR9 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum9 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR10 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum10 As System.Windows.Forms.Label
    Friend WithEvents lblSatSNR5 As System.Windows.Forms.Label
    Friend WithEvents lblSatNum5 As System.Windows.Forms.Label
    Friend WithEvents pnSatalite As System.Windows.Forms.Panel
    Friend WithEvents mnuSatalite As System.Windows.Forms.MenuItem
    Friend WithEvents mnuColdReset As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents cmdSatMinus As System.Windows.Forms.Button
    Friend WithEvents cmdSatAdd As System.Windows.Forms.Button
    Friend WithEvents cmdDebugMap As System.Windows.Forms.Button
    Friend WithEvents cmdList As System.Windows.Forms.Button
    Friend WithEvents picSats As System.Windows.Forms.PictureBox
    Friend WithEvents mnuSatalitePOS As System.Windows.Forms.MenuItem
    Friend WithEvents pnSatalitePOS As System.Windows.Forms.Panel
    Friend WithEvents pnStats As System.Windows.Forms.Panel

    ''' <summary>
    ''' Starts as Nothing, kept apart from moLastSatUpdate.
    ''' </summary>
    Private moUpdateSat As UpdateSatellite = Nothing

    ''' <summary>
    ''' MyBase.New must run first so the base form exists before InitializeComponent creates the
    ''' child controls; until that call returns, every control field is Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The base Form.Dispose releases the window handle and disposes the child controls; disposing
    ''' is True when called through Dispose and False when called from the finaliser.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
