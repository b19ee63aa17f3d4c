Option Strict Off

''' <summary>
''' Helpers shared by the modeling forms: error reporting, number formatting, name checks, help and
''' unit lists. Host objects arrive typed Object and are reached late bound.
''' </summary>
Public Module General

    Public Enum CheckNameErrors
        NameValid = 0
        NameEmpty = 1
        NameBadStart = 2
        NameBadCharacter = 3
    End Enum

    ''' <summary>
    ''' Shows the current error's number and text with the procedure it happened in.
    ''' </summary>
    Public Sub DisplayError(ByVal ProcName As String)
        MsgBox("Error " & Err.Number & " in " & ProcName & ":" & vbNewLine & Err.Description, MsgBoxStyle.Critical, "Error")
    End Sub

    ''' <summary>
    ''' The value rounded to SigFigs significant figures, e.g. (3, 1234.5) gives "1230".
    ''' </summary>
    Public Function SigFigFormat(ByVal SigFigs As Integer, ByVal Value As Double) As String
        SigFigFormat = CStr(CDbl(Value.ToString("G" & SigFigs)))
    End Function

    ''' <summary>
    ''' A valid name is a letter followed by letters, digits or underscores.
    ''' </summary>
    Public Function CheckName(ByVal Name As String) As CheckNameErrors
        If String.IsNullOrEmpty(Name) Then Return CheckNameErrors.NameEmpty
        If Not Char.IsLetter(Name(0)) Then Return CheckNameErrors.NameBadStart
        For Each c As Char In Name
            If Not (Char.IsLetterOrDigit(c) Or c = "_"c) Then Return CheckNameErrors.NameBadCharacter
        Next
        CheckName = CheckNameErrors.NameValid
    End Function

    ''' <summary>
    ''' Asks the host to show help topic ID of HelpFile.
    ''' </summary>
    Public Sub CallHelp2(ByVal DataStore As Object, ByVal HelpFile As String, ByVal ID As Integer, ByVal Window As String)
        DataStore.Application.Simulation.ShowContextHelp(HelpFile, ID)
    End Sub

    ''' <summary>
    ''' Fills the combo with the variable's valid units and shows its current units.
    ''' </summary>
    Public Sub LoadValidUOMs(ByVal Combo As ComboBox, ByVal Variable As Object)
        Combo.Items.Clear()
        For Each sUnit As Object In Variable.ValidValues("Units")
            Combo.Items.Add(sUnit)
        Next
        Combo.Text = Variable.Units("CurrentUnits")
    End Sub

    Public Sub LoadValidValues(ByVal Combo As ComboBox, ByVal Variable As Object)
        Combo.Items.Clear()
        For Each sValue As Object In Variable.ValidValues
            Combo.Items.Add(sValue)
        Next
    End Sub

    Public Function ValidUOM(ByVal Units As String, ByVal Variable As Object) As Boolean
        For Each sUnit As Object In Variable.ValidValues("Units")
            If sUnit = Units Then Return True
        Next
        ValidUOM = False
    End Function

End Module
