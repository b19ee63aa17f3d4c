#Region "Imports"
Imports Microsoft.VisualBasic.Compatibility
#End Region

Partial Public Class CycleOrganizer
    Inherits System.Windows.Forms.UserControl

#Region "CUT/COPY/PASTE CONTROLS"
    ''' <summary>
    ''' This is a per-instance field, not Shared, so entries cut or copied in one CycleOrganizer are
    ''' not visible to another instance.
    ''' </summary>
    Private cManipClipboard As New Dictionary(Of Object, Object)
    Private iRow As Integer = 0                 ' Row clipboard
    Private iCol As Integer = 0                 ' Column clipboard
#End Region
#Region "Private - Grid Initialisation Variables"
    Private bInitialise As Boolean = False      ' Flag - UserControl Initialisation
    'set to true if the grid has been initialised so that
    'if values are changed programmatically this does not fire validation in the follow events
    Private bGridInitialise As Boolean = False  ' Flag - Grids Initialisation
    Private bUserControl_Show_Done As Boolean = False   ' User Control Show() has been done.
#End Region

    ''' <summary>
    ''' With Just My Code enabled, the debugger treats this constructor as non-user code and steps
    ''' over it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' UserControl_Initialize runs only after InitializeComponent, because the designer-created
        ' controls are Nothing until InitializeComponent has created them.
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        UserControl_Initialize()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is False when called from the finalizer, and managed components must not be
        ' touched then.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Dispose always runs, even when no components container was created.
        MyBase.Dispose(Disposing)
    End Sub

End Class
