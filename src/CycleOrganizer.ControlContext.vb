' Manages the Cycle Organizer control's lifecycle around its host context. Setting ControlContext
' to an object caches its Application, Simulation and Flowsheet, then calls UserControl_Show. Show
' runs StartUp once, and only if the context's TypeName is "Cycle_Organizer". Setting it to
' Nothing runs Terminate, which may offer to store unsaved cycle data, then Initialize, which
' rebuilds the data stores and resets the update flags. VisibleChanged re-enters Show, and
' bUserControl_Show_Done stops StartUp from running a second time.
Option Strict Off
Option Explicit On

Imports ADSIMShared
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports System.Windows.Forms

Partial Public Class CycleOrganizer

    '++ -- UserControl : Draft version --
    Inherits UserControl

    '++ Show not run properly the first time

    Private WithEvents storeData As CustomDB

    Public Property ControlContext() As Object
        Get
            ControlContext = m_ControlContext
        End Get
        Set(ByVal vNewValue As Object)
            ' Terminate runs before m_ControlContext is cleared because it only offers to store
            ' dirty data while ControlContext is still set.
            If vNewValue Is Nothing Then
                UserControl_Terminate()
                ' A context attached later starts the control again on fresh data.
                UserControl_Initialize()
                ' Clearing the done flag lets the next context that is attached run StartUp again.
                bUserControl_Show_Done = False

                m_ControlContext = Nothing

                oApp = Nothing
                oSim = Nothing
                oFlow = Nothing
            Else
                m_ControlContext = vNewValue

                oApp = m_ControlContext.Application
                oSim = oApp.Simulation
                oFlow = oSim.Flowsheet

                bInitialise = True
                UserControl_Show()
            End If

            ' Raised after either branch, so listeners see the new context or Nothing.
            RaiseEvent ControlContextChange()
        End Set
    End Property


    Private Sub CycleOrganizer_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            bInitialise = True
            UserControl_Show()
        End If
    End Sub


    Public Property OCXhWnd() As Integer
        Get
            OCXhWnd = mOCXhWnd
        End Get
        Set(ByVal value As Integer)
            Call SetWindowText(value, "Cycle Organizer")
            mOCXhWnd = value
        End Set
    End Property

    Private Sub UserControl_Show()
        If ControlContext Is Nothing Then Exit Sub

        ' StartUp runs once per context; later calls from VisibleChanged return here.
        If bUserControl_Show_Done = True Then Exit Sub
        ' Any other host type only shows a warning and leaves the done flag false, so each later
        ' Show call, such as one on becoming visible, warns again.
        If ControlContext.TypeName.ToString.Equals("Cycle_Organizer") = True Then
            StartUp()
            bUserControl_Show_Done = True
        Else
            MsgBox("This form can only be used" & vbCrLf & "in conjunction with the" & vbCrLf & "Cycle Organizer!", vbExclamation, "Cycle Organizer")
        End If

    End Sub

    '++ EVENT : Initialize (While the main form is initialising)
    Private Sub UserControl_Initialize()
        '++ Initialise the refresh process!
        bDependsUpdate = False
        bStepUpdate = False
        bCycleUpdate = False
        AMCurrentVars = New AMVarStore
        COData = New CycleData
        cManipClipboard = New Dictionary(Of Object, Object)
    End Sub

    Private Sub UserControl_ReadProperties(ByVal PropBag As Object)
        ' Writes the field directly rather than through the setter, so no objects are cached and
        ' Show does not run here.
        m_ControlContext = PropBag.ReadProperty("ControlContext", Nothing)
    End Sub

    Private Sub UserControl_Terminate()
        If Not ControlContext Is Nothing Then
            ' Any one of the three dirty or error flags brings up the prompt; any answer other
            ' than Yes drops the changes.
            If COData.CyclesDirty Or COData.CyclesErrors Or COData.bDirty Then
                storeData = New CustomDB("Store Data", "There is modified data within the Cycle Organizer that has not been stored. All changes will be lost if they are not stored." & vbCrLf & _
                                                            vbCrLf & "Do you wish to store it?")

                If storeData.ShowDialog() = DialogResult.Yes Then
                    COData.StoreData(ControlContext)
                End If
                storeData.Dispose()
            End If
        End If

        ' The Nothing check covers a clipboard that was never created before it is emptied and
        ' released.
        If cManipClipboard IsNot Nothing AndAlso Not cManipClipboard.Count = 0 Then cManipClipboard.Clear()
        cManipClipboard = Nothing
        COData = Nothing
        AMCurrentVars = Nothing
        oCSSInfo = Nothing
    End Sub

    '++ EVENT : Write Properties
    Private Sub UserControl_WriteProperties(ByVal PropBag As Object)
        PropBag.WriteProperty("ControlContext", m_ControlContext)
    End Sub


    '+++++++++++++++++
    Private Sub CycleOrganizer_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

    End Sub

End Class
