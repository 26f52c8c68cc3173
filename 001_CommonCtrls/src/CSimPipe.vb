Imports System.Timers

Public Class CSimPipe

#Region "Declarations"
    ''' <summary>
    ''' Matches the Elapsed handler's signature so Invoke can call that handler again on the UI
    ''' thread.
    ''' </summary>
    Private delegate Sub TimerTick(ByVal a_sender as Object, ByVal a_e as EventArgs)
    Public Enum eAnimationDirection
        Forwards
        Backwards
    End Enum
#End Region

#Region "Fields"

    Private m_Direction As eAnimationDirection = eAnimationDirection.Forwards
    Private m_AnimationVelocity As Double = 0
    Private WithEvents m_AnimationTimer as New Timers.Timer
    Private m_AnimationRunning As Boolean = False
    private m_ZeroFlow as Boolean = False
    ''' <summary>
    ''' Index of the next frame to show, 0 to 2; it is not reset on stop or direction change, so the
    ''' cycle resumes mid-sequence.
    ''' </summary>
    Private m_AnimationState as Integer = 0
#End Region

#Region "Constructors"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyInitialize()

    End Sub

#End Region

#Region "Methods"

    Private Sub MyInitialize()

        PictureBox1.Image = My.Resources.PipeEmpty

    End Sub

    Private Sub UpdateAnimation()

        If m_AnimationRunning and (not m_ZeroFlow) Then

            ' Each call shows the current frame and advances the index, so three ticks complete
            ' one cycle: state 0 shows frame 1, state 1 shows frame 2, and state 2 shows frame 3
            ' and wraps back to 0.
            If m_Direction = eAnimationDirection.Forwards Then
                'Forwards
                Select Case m_AnimationState
                    Case 0
                        PictureBox1.Image = My.Resources.PipeFlowF1
                        m_AnimationState = 1
                    Case 1
                        PictureBox1.Image = My.Resources.PipeFlowF2
                        m_AnimationState = 2
                    Case 2
                        PictureBox1.Image = My.Resources.PipeFlowF3
                        m_AnimationState = 0
                End Select
            Else
                'Backwards
                Select Case m_AnimationState
                    Case 0
                        PictureBox1.Image = My.Resources.PipeFlowB1
                        m_AnimationState = 1
                    Case 1
                        PictureBox1.Image = My.Resources.PipeFlowB2
                        m_AnimationState = 2
                    Case 2
                        PictureBox1.Image = My.Resources.PipeFlowB3
                        m_AnimationState = 0
                End Select
            End If
        Else
            PictureBox1.Image = My.Resources.PipeEmpty
        End If

    End Sub

    Public Sub StartAnimation()

        m_AnimationRunning = True
        m_AnimationTimer.Start()
        ' Draws the first frame immediately instead of waiting one full interval.
        UpdateAnimation()

    End Sub

    Public Sub StopAnimation()

        m_AnimationRunning = False
        m_AnimationTimer.Stop()
        UpdateAnimation()

    End Sub
#End Region

#Region "Properties"

    Public Property AnimationDirection() As eAnimationDirection
        Get
            Return (m_Direction)
        End Get
        Set(ByVal Value As eAnimationDirection)
            m_Direction = Value
            UpdateAnimation()
        End Set
    End Property

    Public Property AnimationVelocity() As Double
        Get
            Return(m_AnimationVelocity)
        End Get
        Set (ByVal Value As Double)

            m_AnimationVelocity = Value
            
            ' Zero skips the interval formula, which would divide by zero; the timer keeps running
            ' but each tick shows the empty image.
            If Value = 0 Then
                m_ZeroFlow = True
            Else
                m_ZeroFlow = False
                ' Interval in milliseconds falls as velocity rises and approaches 100 ms: velocity
                ' 1 gives 900 + 100 = 1000 ms, and velocity 3 gives 300 + 100 = 400 ms.
                m_AnimationTimer.Interval = CInt(0.9 / Value * 1000) + 100
            End If
            
            UpdateAnimation()
        End Set
    End Property

#End Region

#Region "Handlers"

    'Events
    Private Sub CSimPipe_Resize( sender as Object, e as EventArgs) Handles Me.Resize
        ' Pins the control at 450 by 300, so any resize is immediately undone.
        Size = new Size(450, 300)
    End Sub

    Private Sub m_AnimationTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_AnimationTimer.Elapsed

        ' Without a SynchronizingObject, Elapsed is raised on a thread-pool thread, so the handler
        ' calls itself again through Invoke to run UpdateAnimation on the control's thread.
        ' Exceptions from Invoke, such as after the handle is destroyed, are discarded.
        If Me.InvokeRequired Then
            Try
                Me.Invoke(New TimerTick(AddressOf m_AnimationTimer_Tick), New Object() {sender, e})
            Catch ex As Exception

            End Try
        Else
            UpdateAnimation()
        End If

    End Sub

#End Region

End Class
