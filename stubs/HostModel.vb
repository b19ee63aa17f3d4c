' Stand-in for the process-modeling host program: its application, simulation and flowsheet,
' only the members CycleOrganizer calls (late bound). Open and Save are in HostFile.vb.
Option Strict Off

Imports System.Text.RegularExpressions

Namespace Host

    Partial Public Class Application
        Public ReadOnly Property Simulation As Simulation

        Friend Sub New()
            Simulation = New Simulation(Me)
        End Sub

        ''' <summary>Prints the text on standard output, one line.</summary>
        Public Sub Msg(text As String)
            Console.WriteLine(text)
        End Sub
    End Class

    Public Class Simulation
        ''' <summary>"Ready", "Paused", "Running" ...</summary>
        Public Property State As String = "Ready"
        ''' <summary>"Dynamic", "Steady State" ...</summary>
        Public Property RunMode As String = "Dynamic"
        Public ReadOnly Property Options As New Options
        Public ReadOnly Property Flowsheet As Flowsheet

        Friend Sub New(app As Application)
            Flowsheet = New Flowsheet(app)
        End Sub

        ''' <summary>Creates a structure in the container of its type and returns it.</summary>
        Public Function CreateStructure(typeName As String, name As String) As Object
            Return Flowsheet.AddStructure(typeName, name)
        End Function

        Public Sub ShowContextHelp(file As String, id As Object)
            Console.WriteLine("Help: " & file & " " & CStr(id))
        End Sub
    End Class

    Public Class Options
        Public ReadOnly Property MA48 As New MA48Options
        Public ReadOnly Property Nonlinear As New NonlinearOptions
    End Class

    Public Class MA48Options
        Public Property UseTranspose As Integer
    End Class

    Public Class NonlinearOptions
        Public Property MaxVarStep As Double = 100
    End Class

    Public Class StructureContainer
        Public ReadOnly Property Name As String
        Public ReadOnly Property Structures As New List(Of Block)

        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class Task
        Public ReadOnly Property Name As String
        Public Property Active As Boolean
        Public ReadOnly Property IsEventTask As Boolean
        ''' <summary>The task's text, lines joined by CR LF.</summary>
        Public ReadOnly Property Text As String

        Friend Sub New(name As String, text As String, active As Boolean, isEventTask As Boolean)
            Me.Name = name
            Me.Text = text
            Me.Active = active
            Me.IsEventTask = isEventTask
        End Sub
    End Class

    Public Class Flowsheet
        Friend ReadOnly App As Application
        Friend ReadOnly UnitList As New List(Of Unit)
        Friend ReadOnly BlockList As New List(Of Block)
        Friend ReadOnly StreamList As New List(Of Block)
        Friend ReadOnly Containers As New List(Of StructureContainer)
        Friend ReadOnly GlobalBlock As Block
        Friend ReadOnly Scripts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Friend ReadOnly TaskList As New List(Of Task)

        Friend Sub New(app As Application)
            Me.App = app
            GlobalBlock = New Block(Me, "", "Global")
        End Sub

        Public ReadOnly Property Blocks As List(Of Block)
            Get
                Return BlockList
            End Get
        End Property

        Public ReadOnly Property Streams As List(Of Block)
            Get
                Return StreamList
            End Get
        End Property

        Public ReadOnly Property StructureContainers As List(Of StructureContainer)
            Get
                Return Containers
            End Get
        End Property

        ''' <summary>The global variables (Cyclic, CyclicSSTol ...), members by name.</summary>
        Public ReadOnly Property [Global] As Object
            Get
                Return GlobalBlock
            End Get
        End Property

        ''' <summary>A copy, so tasks may be deleted while walking it.</summary>
        Public ReadOnly Property Tasks As Task()
            Get
                Return TaskList.ToArray()
            End Get
        End Property

        Public Sub UpdateVariables()
        End Sub

        ''' <summary>
        ''' The declared variables of all blocks and streams whose path matches: "~" stands for
        ''' any path, "*" for any text within a name. No pattern gives them all.
        ''' </summary>
        Public Function FindMatchingVariables(Optional pattern As String = "~") As Collection
            Dim rx As New Regex("^" & Regex.Escape(pattern).Replace("\*", "[^.]*").Replace("~", ".*") & "$", RegexOptions.IgnoreCase)
            Dim all As New List(Of Variable)
            For Each b As Block In BlockList.Concat(StreamList)
                b.CollectVariables(all)
            Next
            Dim found As New Collection
            For Each v As Variable In all
                If rx.IsMatch(v.GetPath()) Then found.Add(v)
            Next
            Return found
        End Function

        ''' <summary>Library scripts are not available here: only says that it was invoked.</summary>
        Public Sub InvokeLibraryScript(library As String, name As String)
            Console.WriteLine("Library script " & library & "." & name & " invoked (not available in this stand-in).")
        End Sub

        ''' <summary>The variable, block, structure, global or task of that path; an error when there is none.</summary>
        Public Function Resolve(path As String) As Object
            Dim parts As List(Of String) = SplitPath(path)
            Dim found As Object = TopLevel(parts(0))
            If found Is Nothing Then found = GlobalBlock.Find(parts(0))
            If found Is Nothing AndAlso parts.Count = 1 Then found = TaskList.Find(Function(t) t.Name.Equals(path, StringComparison.OrdinalIgnoreCase))
            For i As Integer = 1 To parts.Count - 1
                If TypeOf found Is Block Then found = DirectCast(found, Block).Find(parts(i)) Else found = Nothing
            Next
            If found Is Nothing Then Throw New ArgumentException("Nothing in the flowsheet has the path " & path)
            Return found
        End Function

        Public Function GetScriptText(name As String) As String
            If Not Scripts.ContainsKey(name) Then Throw New ArgumentException("There is no script named " & name)
            Return Scripts(name)
        End Function

        ''' <summary>Adds an inactive task; it is an event task when its first line holds the word "Runs".</summary>
        Public Function CreateTask(name As String, text As String) As Task
            If TaskList.Exists(Function(t) t.Name.Equals(name, StringComparison.OrdinalIgnoreCase)) Then
                Throw New ArgumentException("A task named " & name & " already exists")
            End If
            Dim firstLine As String = text.Split({vbCr, vbLf}, StringSplitOptions.None)(0)
            Dim task As New Task(name, text, False, Regex.IsMatch(firstLine, "\bRuns\b", RegexOptions.IgnoreCase))
            TaskList.Add(task)
            Return task
        End Function

        Public Sub DeleteTask(name As String)
            If TaskList.RemoveAll(Function(t) t.Name.Equals(name, StringComparison.OrdinalIgnoreCase)) = 0 Then
                Throw New ArgumentException("There is no task named " & name)
            End If
        End Sub

        Friend Function AddStructure(typeName As String, name As String) As Block
            If TopLevel(name) IsNot Nothing Then Throw New ArgumentException("The flowsheet already holds " & name)
            Dim container As StructureContainer = Containers.Find(Function(c) c.Name = typeName)
            If container Is Nothing Then
                container = New StructureContainer(typeName)
                Containers.Add(container)
            End If
            Dim s As New Block(Me, name, typeName)
            container.Structures.Add(s)
            Return s
        End Function

        ''' <summary>The block, stream or structure of that name, or Nothing.</summary>
        Friend Function TopLevel(name As String) As Block
            For Each b As Block In BlockList.Concat(StreamList).Concat(Containers.SelectMany(Function(c) c.Structures))
                If b.Path.Equals(name, StringComparison.OrdinalIgnoreCase) Then Return b
            Next
            Return Nothing
        End Function

        ''' <summary>The block that holds (or will hold) that path, its last part given in key.</summary>
        Friend Function Owner(path As String, ByRef key As String) As Block
            Dim parts As List(Of String) = SplitPath(path)
            key = parts(parts.Count - 1)
            If parts.Count = 1 Then Return GlobalBlock
            Dim owned As Block = TopLevel(parts(0))
            If owned Is Nothing Then owned = GlobalBlock.Member(parts(0))
            For i As Integer = 1 To parts.Count - 2
                owned = owned.Member(parts(i))
            Next
            Return owned
        End Function

        ''' <summary>Splits a path at the dots outside parentheses, dropping spaces.</summary>
        Friend Shared Function SplitPath(path As String) As List(Of String)
            Dim parts As New List(Of String)
            Dim depth As Integer = 0
            Dim part As String = ""
            For Each c As Char In path.Replace(" ", "")
                If c = "("c Then depth += 1
                If c = ")"c Then depth -= 1
                If c = "."c AndAlso depth = 0 Then
                    parts.Add(part)
                    part = ""
                Else
                    part &= c
                End If
            Next
            parts.Add(part)
            Return parts
        End Function
    End Class

End Namespace
