' Stand-in for the Windows Media Player ActiveX control (AxWMPLib / WMPLib), which these machines
' lack and no registry serves. It holds only what Form1 uses. It plays on a clock and draws no
' video: the length of a file is read from its AVI main header.

Namespace WMPLib

    Public Enum WMPPlayState
        wmppsUndefined = 0
        wmppsStopped = 1
        wmppsPaused = 2
        wmppsPlaying = 3
    End Enum

    ' The player's transport: play starts or resumes the clock, pause holds it, and at the end of
    ' the file the player stops at position 0.
    Public Class WMPControls

        Private ReadOnly player As AxWMPLib.AxWindowsMediaPlayer
        Private ReadOnly clock As New System.Diagnostics.Stopwatch
        Private WithEvents ticker As New System.Windows.Forms.Timer With {.Interval = 20}
        Private length As Double

        Friend Sub New(ByVal player As AxWMPLib.AxWindowsMediaPlayer)
            Me.player = player
        End Sub

        ' Seconds from the start of the file.
        Public ReadOnly Property currentPosition() As Double
            Get
                Return clock.Elapsed.TotalSeconds
            End Get
        End Property

        Public Sub play()
            clock.Start()
            ticker.Start()
            player.SetState(WMPPlayState.wmppsPlaying)
        End Sub

        Public Sub pause()
            clock.Stop()
            ticker.Stop()
            player.SetState(WMPPlayState.wmppsPaused)
        End Sub

        ' A new file of the given length in seconds starts at its beginning.
        Friend Sub Open(ByVal length As Double)
            Me.length = length
            If clock.IsRunning Then clock.Restart() Else clock.Reset()
        End Sub

        Private Sub ticker_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ticker.Tick
            If currentPosition >= length Then
                clock.Reset()
                ticker.Stop()
                player.SetState(WMPPlayState.wmppsStopped)
            End If
        End Sub

    End Class

End Namespace

Namespace AxWMPLib

    Public Class _WMPOCXEvents_PlayStateChangeEvent
        Public newState As Integer

        Public Sub New(ByVal newState As Integer)
            Me.newState = newState
        End Sub
    End Class

    Public Class AxWindowsMediaPlayer
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Private state As WMPLib.WMPPlayState = WMPLib.WMPPlayState.wmppsUndefined

        Public Event PlayStateChange(ByVal sender As Object, ByVal e As _WMPOCXEvents_PlayStateChangeEvent)

        Public ReadOnly Property Ctlcontrols() As WMPLib.WMPControls

        Public Property OcxState() As System.Windows.Forms.AxHost.State

        Public Sub New()
            Ctlcontrols = New WMPLib.WMPControls(Me)
        End Sub

        Public ReadOnly Property playState() As WMPLib.WMPPlayState
            Get
                Return state
            End Get
        End Property

        ' Setting the file rewinds to its start. An AVI file opens with RIFF, AVI, LIST, hdrl and
        ' avih; the avih data holds the microseconds per frame at byte 32 and the frames at 48.
        Public WriteOnly Property URL() As String
            Set(ByVal value As String)
                Using reader As New System.IO.BinaryReader(System.IO.File.OpenRead(value))
                    reader.ReadBytes(32)
                    Dim microSecondsPerFrame As Double = reader.ReadUInt32()
                    reader.ReadBytes(12)
                    Ctlcontrols.Open(microSecondsPerFrame * reader.ReadUInt32() / 1000000)
                End Using
            End Set
        End Property

        Friend Sub SetState(ByVal newState As WMPLib.WMPPlayState)
            state = newState
            RaiseEvent PlayStateChange(Me, New _WMPOCXEvents_PlayStateChangeEvent(newState))
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
