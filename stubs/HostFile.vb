' Stand-in for the process-modeling host program: loading and saving its flowsheet, in a plain text
' format of this stand-in's own (one record a line, fields separated by tabs; see Header).
Option Strict Off

Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Host

    Partial Public Class Application
        ''' <summary>The file the flowsheet was opened from (and is saved to).</summary>
        Public Property FilePath As String

        Private Shared ReadOnly Header As String() = {
            "# Flowsheet of the modeling host stand-in. One record a line, fields separated by tabs; # lines and blank lines are skipped.",
            "# state/runmode value; option name value; unit type name multiplier offset (base = value * multiplier + offset,",
            "# a type's first unit is its base); block/stream/structure path type; var path type spec value units lower upper",
            "# (value and bounds in base units); param path value validvalues...; member path valuetype value (a path without a",
            "# dot is a global; a member is created on first use, valuetype e.g. Boolean, Int32, Double, String;",
            "# strings escape \ tab CR LF as \\ \t \r \n); script name / task name active eventtask: text lines",
            "# each prefixed with |, then end."}

        ''' <summary>Reads a flowsheet file.</summary>
        Public Shared Function Open(path As String) As Application
            Dim app As New Application With {.FilePath = path}
            Dim sim As Simulation = app.Simulation
            Dim fs As Flowsheet = sim.Flowsheet
            Dim lines As String() = File.ReadAllLines(path)
            Dim i As Integer = 0
            Do While i < lines.Length
                Dim f As String() = lines(i).Split(ControlChars.Tab)
                Dim key As String = Nothing
                i += 1
                Select Case f(0)
                    Case "state" : sim.State = f(1)
                    Case "runmode" : sim.RunMode = f(1)
                    Case "option"
                        If f(1) = "MA48.UseTranspose" Then sim.Options.MA48.UseTranspose = CInt(f(2))
                        If f(1) = "Nonlinear.MaxVarStep" Then sim.Options.Nonlinear.MaxVarStep = Num(f(2))
                    Case "unit" : fs.UnitList.Add(New Unit(f(1), f(2), Num(f(3)), Num(f(4))))
                    Case "block" : fs.BlockList.Add(New Block(fs, f(1), f(2)))
                    Case "stream" : fs.StreamList.Add(New Block(fs, f(1), f(2)))
                    Case "structure" : fs.AddStructure(f(2), f(1))
                    Case "var"
                        fs.Owner(f(1), key).Members(key) = New Variable(fs, f(1), f(2), f(3), Num(f(4)), f(5), Num(f(6)), Num(f(7)))
                    Case "param"
                        Dim valid As String() = f.Skip(3).Select(AddressOf Unescape).ToArray()
                        fs.Owner(f(1), key).Members(key) = New TextParameter(f(1), Unescape(f(2)), valid)
                    Case "member"
                        fs.Owner(f(1), key).Member(key).Value = ParseValue(f(2), If(f.Length > 3, f(3), ""))
                    Case "script", "task"
                        Dim text As New List(Of String)
                        Do While lines(i) <> "end"
                            text.Add(lines(i).Substring(1))
                            i += 1
                        Loop
                        i += 1
                        If f(0) = "script" Then
                            fs.Scripts(f(1)) = String.Join(vbCrLf, text)
                        Else
                            fs.TaskList.Add(New Task(f(1), String.Join(vbCrLf, text), CBool(f(2)), CBool(f(3))))
                        End If
                End Select
            Loop
            Return app
        End Function

        ''' <summary>Writes the flowsheet back to the file it came from, or to path (which it then keeps).</summary>
        Public Sub Save(Optional path As String = Nothing)
            If path IsNot Nothing Then FilePath = path
            Dim sim As Simulation = Simulation
            Dim fs As Flowsheet = sim.Flowsheet
            Dim w As New List(Of String)(Header)
            w.Add(Line("state", sim.State))
            w.Add(Line("runmode", sim.RunMode))
            w.Add(Line("option", "MA48.UseTranspose", CStr(sim.Options.MA48.UseTranspose)))
            w.Add(Line("option", "Nonlinear.MaxVarStep", Num(sim.Options.Nonlinear.MaxVarStep)))
            For Each u As Unit In fs.UnitList
                w.Add(Line("unit", u.TypeName, u.Name, Num(u.Multiplier), Num(u.Offset)))
            Next
            WriteBlocks("block", fs.BlockList, w)
            WriteBlocks("stream", fs.StreamList, w)
            WriteBlocks("structure", fs.Containers.SelectMany(Function(c) c.Structures), w)
            w.Add("")
            WriteMembers(fs.GlobalBlock, w)
            w.Add("")
            For Each s In fs.Scripts
                w.Add(Line("script", s.Key))
                WriteText(s.Value, w)
            Next
            For Each t As Task In fs.TaskList
                w.Add(Line("task", t.Name, CStr(t.Active), CStr(t.IsEventTask)))
                WriteText(t.Text, w)
            Next
            File.WriteAllLines(FilePath, w)
        End Sub

        Private Shared Sub WriteBlocks(kind As String, blocks As IEnumerable(Of Block), w As List(Of String))
            For Each b As Block In blocks
                w.Add("")
                w.Add(Line(kind, b.Path, b.TypeName))
                WriteMembers(b, w)
            Next
        End Sub

        Private Shared Sub WriteMembers(b As Block, w As List(Of String))
            For Each m As Object In b.Members.Values
                If TypeOf m Is Variable Then
                    Dim v As Variable = m
                    w.Add(Line("var", v.GetPath(), v.TypeName, v.Spec, Num(v.BaseValue), v.CurrentUnits, Num(v.BaseLower), Num(v.BaseUpper)))
                ElseIf TypeOf m Is TextParameter Then
                    Dim p As TextParameter = m
                    w.Add(Line("param", p.GetPath(), Escape(p.Value)) & String.Concat(p.Valid.Select(Function(s) vbTab & Escape(s))))
                Else
                    Dim c As Block = m
                    If c.Value IsNot Nothing Then w.Add(Line("member", c.Path, c.Value.GetType().Name, FormatValue(c.Value)))
                    WriteMembers(c, w)
                End If
            Next
        End Sub

        Private Shared Sub WriteText(text As String, w As List(Of String))
            For Each s As String In text.Replace(vbCrLf, vbLf).Split(ControlChars.Lf)
                w.Add("|" & s)
            Next
            w.Add("end")
        End Sub

        Private Shared Function Line(ParamArray fields As String()) As String
            Return String.Join(vbTab, fields)
        End Function

        Private Shared Function Num(d As Double) As String
            Return d.ToString("R", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Num(s As String) As Double
            Return Double.Parse(s, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A member's value as text; its type name (e.g. Boolean, Int32, Double, String) is written beside it.</summary>
        Private Shared Function FormatValue(v As Object) As String
            If TypeOf v Is String Then Return Escape(v)
            If TypeOf v Is Double OrElse TypeOf v Is Single Then Return DirectCast(v, IFormattable).ToString("R", CultureInfo.InvariantCulture)
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function ParseValue(typeName As String, s As String) As Object
            If typeName = "String" Then Return Unescape(s)
            Return Convert.ChangeType(s, Type.GetType("System." & typeName), CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Escape(s As String) As String
            Return s.Replace("\", "\\").Replace(vbTab, "\t").Replace(vbCr, "\r").Replace(vbLf, "\n")
        End Function

        Private Shared Function Unescape(s As String) As String
            Return Regex.Replace(s, "\\(.)",
                Function(m)
                    Select Case m.Groups(1).Value
                        Case "t" : Return vbTab
                        Case "r" : Return vbCr
                        Case "n" : Return vbLf
                        Case Else : Return m.Groups(1).Value
                    End Select
                End Function)
        End Function
    End Class

End Namespace
