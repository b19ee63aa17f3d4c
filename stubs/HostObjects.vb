' Stand-in for the process-modeling host program: its blocks, structures, variables and unit tables,
' only as far as CycleOrganizer reaches them (late bound).
Option Strict Off

Imports System.Dynamic
Imports System.Globalization
Imports System.Reflection

Namespace Host

    ''' <summary>
    ''' A block, a stream, a structure, the flowsheet's globals, or a member created on first use.
    ''' A member it does not hold yet is created when first read or written (late bound: ctx.Name,
    ''' ctx.Name(i), ctx.Name(i, j)), so it keeps whatever is stored under it. A created member
    ''' holds a Value (Nothing until assigned) and members of its own. An indexed name whose array
    ''' already holds a declared variable (e.g. Step_Time(1)) is created as a copy of that variable.
    ''' Names of the real members below (TypeName, GetPath, Application, Value) cannot be used as
    ''' member names.
    ''' </summary>
    Public Class Block
        Inherits DynamicObject

        Friend ReadOnly Fs As Flowsheet
        Friend ReadOnly Path As String
        Friend ReadOnly Members As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_TypeName As String

        Friend Sub New(fs As Flowsheet, path As String, typeName As String)
            Me.Fs = fs
            Me.Path = path
            m_TypeName = typeName
        End Sub

        Public ReadOnly Property TypeName As String
            Get
                Return m_TypeName
            End Get
        End Property

        Public Function GetPath() As String
            Return Path
        End Function

        Public ReadOnly Property Application As Application
            Get
                Return Fs.App
            End Get
        End Property

        ''' <summary>The value of a member created on first use; Nothing until assigned.</summary>
        Public Property Value As Object

        Public Overrides Function TryGetMember(binder As GetMemberBinder, ByRef result As Object) As Boolean
            If IsRealMember(binder.Name) Then Return False
            result = Member(binder.Name)
            Return True
        End Function

        Public Overrides Function TryInvokeMember(binder As InvokeMemberBinder, args() As Object, ByRef result As Object) As Boolean
            If args.Length = 0 OrElse IsRealMember(binder.Name) Then Return False
            Dim index(args.Length - 1) As String
            For i As Integer = 0 To args.Length - 1
                index(i) = Convert.ToString(args(i), CultureInfo.InvariantCulture)
            Next
            result = Member(binder.Name & "(" & String.Join(",", index) & ")")
            Return True
        End Function

        Private Function IsRealMember(name As String) As Boolean
            Return GetType(Block).GetMember(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase).Length > 0
        End Function

        ''' <summary>The member of that key ("Name" or "Name(i,j)"), or Nothing.</summary>
        Friend Function Find(key As String) As Object
            Dim found As Object = Nothing
            Members.TryGetValue(key.Replace(" ", ""), found)
            Return found
        End Function

        ''' <summary>The member of that key, created on first use.</summary>
        Friend Function Member(key As String) As Object
            key = key.Replace(" ", "")
            Dim found As Object = Find(key)
            If found IsNot Nothing Then Return found
            Dim childPath As String = If(Path = "", key, Path & "." & key)
            If key.Contains("(") Then
                Dim arrayName As String = key.Substring(0, key.IndexOf("("c) + 1)
                For Each pair In Members
                    Dim v As Variable = TryCast(pair.Value, Variable)
                    If v IsNot Nothing AndAlso pair.Key.StartsWith(arrayName, StringComparison.OrdinalIgnoreCase) Then
                        found = v.Copy(childPath)
                        Exit For
                    End If
                Next
            End If
            If found Is Nothing Then found = New Block(Fs, childPath, "")
            Members.Add(key, found)
            Return found
        End Function

        ''' <summary>Adds the declared variables held here and under created members.</summary>
        Friend Sub CollectVariables(list As List(Of Variable))
            For Each m As Object In Members.Values
                If TypeOf m Is Variable Then list.Add(m)
                If TypeOf m Is Block Then DirectCast(m, Block).CollectVariables(list)
            Next
        End Sub
    End Class

    ''' <summary>A declared variable: value and bounds kept in base units, converted on request.</summary>
    Public Class Variable
        Private ReadOnly Fs As Flowsheet
        Private ReadOnly Path As String
        Private ReadOnly m_TypeName As String
        Friend BaseValue, BaseLower, BaseUpper As Double
        Friend CurrentUnits As String

        Friend Sub New(fs As Flowsheet, path As String, typeName As String, spec As String,
                       baseValue As Double, currentUnits As String, baseLower As Double, baseUpper As Double)
            Me.Fs = fs
            Me.Path = path
            m_TypeName = typeName
            Me.Spec = spec
            Me.BaseValue = baseValue
            Me.CurrentUnits = currentUnits
            Me.BaseLower = baseLower
            Me.BaseUpper = baseUpper
        End Sub

        Friend Function Copy(newPath As String) As Variable
            Return New Variable(Fs, newPath, m_TypeName, Spec, BaseValue, CurrentUnits, BaseLower, BaseUpper)
        End Function

        Public Function GetPath() As String
            Return Path
        End Function

        ''' <summary>The variable type, which is also its unit type (e.g. "pressure").</summary>
        Public ReadOnly Property TypeName As String
            Get
                Return m_TypeName
            End Get
        End Property

        ''' <summary>"Fixed", "Free", "Initial" or "RateInitial".</summary>
        Public Property Spec As String

        ''' <summary>In the given units ("CurrentUnits", "BaseUnits" or a unit name); base units when none.</summary>
        Public Property Value(Optional units As String = "BaseUnits") As Double
            Get
                Return ConvertFromBaseUOM(BaseValue, units)
            End Get
            Set(v As Double)
                BaseValue = ConvertToBaseUOM(v, units)
            End Set
        End Property

        Public Property Lower(Optional units As String = "BaseUnits") As Double
            Get
                Return ConvertFromBaseUOM(BaseLower, units)
            End Get
            Set(v As Double)
                BaseLower = ConvertToBaseUOM(v, units)
            End Set
        End Property

        Public Property Upper(Optional units As String = "BaseUnits") As Double
            Get
                Return ConvertFromBaseUOM(BaseUpper, units)
            End Get
            Set(v As Double)
                BaseUpper = ConvertToBaseUOM(v, units)
            End Set
        End Property

        ''' <summary>"CurrentUnits" gives the units the variable shows in, "BaseUnits" its base units.</summary>
        Public Function Units(Optional which As String = "CurrentUnits") As String
            Return FindUnit(which).Name
        End Function

        Public Function ConvertToBaseUOM(value As Double, units As String) As Double
            Dim u As Unit = FindUnit(units)
            Return value * u.Multiplier + u.Offset
        End Function

        Public Function ConvertFromBaseUOM(value As Double, units As String) As Double
            Dim u As Unit = FindUnit(units)
            Return (value - u.Offset) / u.Multiplier
        End Function

        ''' <summary>The unit names of the variable's type, base unit first.</summary>
        Public Function ValidValues(Optional what As String = "Units") As String()
            Return UnitTable().ConvertAll(Function(u) u.Name).ToArray()
        End Function

        ''' <summary>The units of the variable's type, base unit first.</summary>
        Private Function UnitTable() As List(Of Unit)
            Return Fs.UnitList.FindAll(Function(u) u.TypeName = m_TypeName)
        End Function

        Private Function FindUnit(units As String) As Unit
            Dim table As List(Of Unit) = UnitTable()
            If table.Count = 0 Then Throw New InvalidOperationException("No unit table for type " & m_TypeName & " of " & Path)
            If String.IsNullOrEmpty(units) OrElse units = "BaseUnits" Then Return table(0)
            If units = "CurrentUnits" Then units = CurrentUnits
            Dim found As Unit = table.Find(Function(u) u.Name = units)
            If found Is Nothing Then Throw New ArgumentException("Units " & units & " are not valid for " & Path)
            Return found
        End Function
    End Class

    ''' <summary>A text parameter: a string value and the values it may take.</summary>
    Public Class TextParameter
        Private ReadOnly Path As String
        Friend ReadOnly Valid As String()

        Friend Sub New(path As String, value As String, valid As String())
            Me.Path = path
            Me.Value = value
            Me.Valid = valid
        End Sub

        Public Function GetPath() As String
            Return Path
        End Function

        Public ReadOnly Property TypeName As String
            Get
                Return "string"
            End Get
        End Property

        Public Property Value As String

        Public Function ValidValues(Optional what As String = Nothing) As String()
            Return Valid
        End Function
    End Class

    ''' <summary>One unit of a unit type: base = value * Multiplier + Offset. A type's first unit is its base.</summary>
    Friend Class Unit
        Friend ReadOnly TypeName, Name As String
        Friend ReadOnly Multiplier, Offset As Double

        Friend Sub New(typeName As String, name As String, multiplier As Double, offset As Double)
            Me.TypeName = typeName
            Me.Name = name
            Me.Multiplier = multiplier
            Me.Offset = offset
        End Sub
    End Class

End Namespace
