' Declares the designer-created fields of a Windows Forms user control for editing cycles and
' their steps, together with the state it keeps between calls. The state includes late-bound host
' objects, a variable store, help constants, ramp-choice text, update and loading flags, and a
' clipboard dictionary for specification variables. The control raises ControlContextChange for
' its host, and two user32 functions are declared for sending keystrokes and setting window text
' by handle.
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports ADSIMShared
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), ProgId("SELROLOR380.CycleOrganizer"), ToolboxBitmap(GetType(CycleOrganizer), "CycleOrganizer.ToolboxBitmap")> _
Partial Public Class CycleOrganizer
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents fraStep1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkCycleOption_4 As System.Windows.Forms.CheckBox
    Friend WithEvents cboCycleOption As System.Windows.Forms.ComboBox
    Friend WithEvents chkCycleOption_3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCycleOption_2 As System.Windows.Forms.CheckBox
    Friend WithEvents txtCycleOption_3 As System.Windows.Forms.TextBox
    Friend WithEvents chkCycleOption_1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCycleOption_0 As System.Windows.Forms.CheckBox
    Friend WithEvents txtCycleOption_2 As System.Windows.Forms.TextBox
    Friend WithEvents txtCycleOption_1 As System.Windows.Forms.TextBox
    Friend WithEvents txtCycleOption_0 As System.Windows.Forms.TextBox
    Friend WithEvents lblNextCycle_4 As System.Windows.Forms.Label
    Friend WithEvents lblCycleOption_3 As System.Windows.Forms.Label
    Friend WithEvents lblCycleOption_2 As System.Windows.Forms.Label
    Friend WithEvents lblCycleOption_1 As System.Windows.Forms.Label
    Friend WithEvents lblCycleOption_0 As System.Windows.Forms.Label
    Friend WithEvents fraCycle0 As System.Windows.Forms.GroupBox
    Friend WithEvents fraCycle1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTimeNodes As System.Windows.Forms.TextBox
    Friend WithEvents cboStepDepend As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The _0 to _4 suffixes tell apart parallel radio buttons, and WinForms lets only one radio
    ''' button in the same parent be checked at a time.
    ''' </summary>
    Friend WithEvents optStepControl_4 As System.Windows.Forms.RadioButton
    Friend WithEvents cboStepMonComp As System.Windows.Forms.ComboBox
    Friend WithEvents cboStepMonVar As System.Windows.Forms.ComboBox
    Friend WithEvents txtStepExp As System.Windows.Forms.TextBox
    Friend WithEvents cboStepCompVar As System.Windows.Forms.ComboBox
    Friend WithEvents txtStepMonVarVal As System.Windows.Forms.TextBox
    Friend WithEvents cboStepMonVarUOM As System.Windows.Forms.ComboBox
    Friend WithEvents cboStepTimeUOM As System.Windows.Forms.ComboBox
    Friend WithEvents txtStepTime As System.Windows.Forms.TextBox
    Friend WithEvents optStepControl_3 As System.Windows.Forms.RadioButton
    Friend WithEvents optStepControl_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optStepControl_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optStepControl_0 As System.Windows.Forms.RadioButton
    Friend WithEvents txtStepName As System.Windows.Forms.TextBox
    Friend WithEvents lblTimeNodes As System.Windows.Forms.Label
    Friend WithEvents lblCSS As System.Windows.Forms.Label
    Friend WithEvents lblRefInt As System.Windows.Forms.Label
    Friend WithEvents lblOther As System.Windows.Forms.Label
    Friend WithEvents lblEvent As System.Windows.Forms.Label
    Friend WithEvents lblStepName As System.Windows.Forms.Label
    Friend WithEvents fraStep0 As System.Windows.Forms.GroupBox
    Friend WithEvents chkStepOpt2 As System.Windows.Forms.CheckBox
    Friend WithEvents txtStepOpt As System.Windows.Forms.TextBox
    Friend WithEvents MIDeleteVariables As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents stbMain_Status As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbMain_Active As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbMain_Progress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents mnuManiSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuManiSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents grpCycle As System.Windows.Forms.GroupBox
    Friend WithEvents tbsSteps As System.Windows.Forms.TabControl
    Friend WithEvents pnlStep As System.Windows.Forms.Panel
    Friend WithEvents tbsCycles As System.Windows.Forms.TabControl
    Friend WithEvents pnlCycle As System.Windows.Forms.Panel

    ''' <summary>
    ''' A host subscribes to this event; the ControlContextChangeEventHandler delegate fixes the
    ''' signature of its handlers.
    ''' </summary>
    Public Event ControlContextChange As ControlContextChangeEventHandler

    ''' <summary>
    ''' This is typed Object, so the compiler checks no members used on the context.
    ''' </summary>
    Private m_ControlContext As Object

    Private COData As CycleData

    ''' <summary>
    ''' This is an Integer so it matches the hWnd parameter type of the SetWindowText declaration
    ''' below.
    ''' </summary>
    Private mOCXhWnd As Integer

    ''' <summary>
    ''' These host objects are typed Object, so calls on them are resolved only at run time and the
    ''' compiler does not check them.
    ''' </summary>
    Private oSim As Object
    Private oApp As Object
    Private oFlow As Object
    ''' <summary>
    ''' This is the only host reference with a concrete type from ADSIMShared, so its members are
    ''' checked at compile time.
    ''' </summary>
    Private AMCurrentVars As ADSIMShared.AMVarStore

    ''' <summary>
    ''' The help file name, window name and topic number are grouped as constants, so every help
    ''' request uses the same values.
    ''' </summary>
    Private Const sHelpFile As String = "ADSref"
    Private Const sHelpWin As String = "ref"
    Private Const lHelpID As Integer = 510

    ''' <summary>
    ''' This literal marks the absence of a choice as text.
    ''' </summary>
    Private Const sNone As String = "None"

    ''' <summary>
    ''' Until it is assigned, this field is Nothing; Dictionary.Add throws on a duplicate key, while
    ''' the indexer overwrites the existing value.
    ''' </summary>
    Private cCSSSpecVars As Dictionary(Of String, String)    '  clipboard for use in copying specification variable information


    ''' <summary>
    ''' These are the ramp choices as fixed strings, so the same text is used wherever a ramp
    ''' setting is written or compared.
    ''' </summary>
    Private Const RAMPLED_NO As String = "No"
    Private Const RAMPLED_LINEAR As String = "Linear"
    Private Const RAMPLED_S As String = "S"

    ''' <summary>
    ''' Each flag starts False, the Visual Basic default for a Boolean field.
    ''' </summary>
    Private bCycleUpdate As Boolean
    Private bStepUpdate As Boolean
    Private bDependsUpdate As Boolean

    ''' <summary>
    ''' This starts at 0 until it is assigned.
    ''' </summary>
    Private lSigFig As Integer

    Private bIsCSS As Boolean
    Private oCSSInfo As Object

    ''' <summary>
    ''' This starts False.
    ''' </summary>
    Private bLoadingComboBox As Boolean

    ''' <summary>
    ''' Declared Unicode, although it takes no strings, this Win32 call synthesizes one key event
    ''' from a virtual-key code, a scan code, flags and extra information.
    ''' </summary>
    Private Declare Unicode Sub keybd_event Lib "user32.dll" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    ''' <summary>
    ''' The Unicode declaration matches the W alias, so the text is marshalled as UTF-16.
    ''' </summary>
    Private Declare Unicode Function SetWindowText Lib "user32.dll" Alias "SetWindowTextW" (ByVal hWnd As Integer, ByVal lpString As String) As Integer

End Class
