Option Strict Off

''' <summary>
''' The flowsheet's variables by path, grouped by specification ("FIXED", "FREE", "INITIAL",
''' "RATEINITIAL").
''' </summary>
Public Class AMVarStore

    Private ReadOnly mVars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mGroups As New Dictionary(Of String, Dictionary(Of String, Object))(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Stores every variable of the host collection; ProgressBar (or Nothing) follows the work.
    ''' </summary>
    Public Sub ParseAMCollection(ByVal Variables As Object, ByVal ProgressBar As Object)
        Dim lCount As Integer
        mVars.Clear()
        mGroups.Clear()
        If ProgressBar IsNot Nothing Then
            ProgressBar.Minimum = 0
            ProgressBar.Maximum = Variables.Count
            ProgressBar.Value = 0
        End If
        For Each oVar As Object In Variables
            Dim sPath As String = oVar.GetPath
            Dim sGroup As String = UCase(oVar.Spec)
            mVars(sPath) = oVar
            If Not mGroups.ContainsKey(sGroup) Then mGroups.Add(sGroup, New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase))
            mGroups(sGroup)(sPath) = oVar
            lCount += 1
            If ProgressBar IsNot Nothing Then ProgressBar.Value = lCount
        Next
    End Sub

    ''' <summary>
    ''' The paths of a group as an Object array, empty when the group is.
    ''' </summary>
    Public Function SelectKeys(ByVal Group As String) As Object
        SelectKeys = SelectGroup(Group).Keys.Cast(Of Object).ToArray()
    End Function

    Public Function SelectGroup(ByVal Group As String) As Dictionary(Of String, Object)
        If Not mGroups.ContainsKey(Group) Then Return New Dictionary(Of String, Object)
        SelectGroup = mGroups(Group)
    End Function

    Public Function Resolve(ByVal VarPath As String) As Object
        Resolve = mVars(VarPath)
    End Function

    Public Function GetBaseUOM(ByVal VarPath As String) As String
        GetBaseUOM = Resolve(VarPath).Units("BaseUnits")
    End Function

    ''' <summary>
    ''' Base = value * multiplier + offset, so the multiplier is base(1) - base(0).
    ''' </summary>
    Public Function GetUOMMultiplier(ByVal VarPath As String, ByVal Units As String) As Double
        GetUOMMultiplier = Resolve(VarPath).ConvertToBaseUOM(1, Units) - GetUOMOffset(VarPath, Units)
    End Function

    Public Function GetUOMOffset(ByVal VarPath As String, ByVal Units As String) As Double
        GetUOMOffset = Resolve(VarPath).ConvertToBaseUOM(0, Units)
    End Function

End Class
