''' <summary>
''' Holds one cycle's description, steps and control settings, plus unsaved-change and error flags.
''' </summary>
Friend Class CycleInfo

    Private mvarDescription As String
    Private mvarSteps As Steps
    Private mvarCycleControls As CycleControls
    Private mvarTaskControls As TaskControls
    Public bDirty As Boolean
    Public bErrors As Boolean

    Public Property TaskControls() As TaskControls
        Get
            TaskControls = mvarTaskControls
        End Get
        Set(ByVal Value As TaskControls)
            mvarTaskControls = Value
        End Set
    End Property

    Public Property CycleControls() As CycleControls
        Get
            CycleControls = mvarCycleControls
        End Get
        Set(ByVal Value As CycleControls)
            mvarCycleControls = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = mvarDescription
        End Get
        Set(ByVal Value As String)
            mvarDescription = Value
        End Set
    End Property

    Public Property Steps() As Steps
        Get
            ' Steps is created on first read, so this getter never returns Nothing.
            If mvarSteps Is Nothing Then
                mvarSteps = New Steps
            End If
            Steps = mvarSteps
        End Get
        Set(ByVal Value As Steps)
            ' Assigning Nothing is allowed; the next read of Steps then builds a fresh, empty
            ' Steps instead of returning Nothing.
            mvarSteps = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the controls, description and flags get defaults here; Steps stays unset until first
    ''' read.
    ''' </summary>
    Private Sub Class_Initialize()
        mvarCycleControls = New CycleControls
        mvarTaskControls = New TaskControls
        ' This placeholder text stays until a real description is assigned.
        mvarDescription = "Undefined Cycle Description"
        bDirty = False
        bErrors = False
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub
    Private Sub Class_Terminate()
        mvarTaskControls = Nothing
        mvarCycleControls = Nothing
        mvarSteps = Nothing
    End Sub


End Class
