Imports System.Net
Imports System.Drawing.Drawing2D

Public Class Form1
	''' <summary>
	''' WithEvents lets downloader_DownloadFileCompleted receive this client's completion event; the
	''' form holds the client for its whole lifetime.
	''' </summary>
	Dim WithEvents downloader As New WebClient
    ''' <summary>
    ''' The custom bar is created in code, not in the designer, so the constructor places it and
    ''' adds it to Controls.
    ''' </summary>
    Private newProgressBar1 As New NewProgressBar

	''' <summary>
	''' Configures the custom bar after InitializeComponent, once the designer controls exist.
	''' </summary>
	Public Sub New()
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        '  For Drawing ProgressBar 
        newProgressBar1.Location = New Point(97, 80)
        newProgressBar1.Size = New Size(435, 38)

        ' Adding the bar to Controls makes the form its parent, so the form disposes it, and with
        ' it the bar's internal timer.
        Me.Controls.Add(newProgressBar1)
        '  show text...
        newProgressBar1.ShowText = True
        ' ForeColor is the brush colour for the percentage text, which OnPaint draws only outside
        ' marquee style.
        newProgressBar1.ForeColor = Color.White

        ' Progressbar style Marquee... 
        newProgressBar1.Style = ProgressBarStyle.Marquee
        ' Color1 to Color3 feed a three-stop blend at Position1 to Position3 (0, 0.5 and 1 by
        ' default), so the marquee block fades from faint blue at both edges to solid blue at its
        ' centre.
        newProgressBar1.Color1 = Color.FromArgb(24, 0, 0, 255)
        newProgressBar1.Color2 = Color.FromArgb(255, 0, 0, 255)
        newProgressBar1.Color3 = Color.FromArgb(24, 0, 0, 255)
        ' Width in pixels of the moving block; every timer tick rebuilds the block rectangle with
        ' this width.
        newProgressBar1.MarqueeWidth = 70
        'If marquee Is too fast For your taste, then... 
        newProgressBar1.MarqueeAnimationSpeed = 50
        ' At a 50 ms interval and 2 px per tick the block moves about 40 px per second, so it
        ' crosses the 435 px bar in about 218 ticks, roughly 11 seconds, before it wraps.
        newProgressBar1.MarqueeIncrement = 2
    End Sub


    ''' <summary>
    ''' Switches to block style, because OnPaint draws the percentage fill and text only outside
    ''' marquee style, then steps the value by 10.
    ''' </summary>
    Private Sub b_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        newProgressBar1.Style = ProgressBarStyle.Blocks
        ' The check is made before adding, so with the inherited Maximum of 100 the value runs 10,
        ' 20 and so on to 100, then stays there.
        If newProgressBar1.Value < newProgressBar1.Maximum Then
            newProgressBar1.Value += 10
        End If
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Timer1.Enabled = True

        ' The Cid.updater marker in the startup folder gates the update: if it is present, the
        ' download starts; if it is absent, the form closes.
        If IO.File.Exists(Application.StartupPath & "\Cid.updater") Then
            ' Clears any earlier CidUpdater.exe before the download writes a fresh copy to the
            ' same path; File.Delete does nothing when the file is absent.
            IO.File.Delete(Application.StartupPath & "\CidUpdater.exe")
            ' The download is asynchronous, so Load returns and the marquee keeps animating; the
            ' result arrives in downloader_DownloadFileCompleted.
            downloader.DownloadFileAsync(New Uri("http://updates.example/Release/UPDATE/UPDATE_VERSION.exe"), Application.StartupPath & "\CidUpdater.exe")

        Else
            MsgBox("You need to start the main software before")
            ' Closing from Load ends the form before the user sees it.
            Me.Close()
        End If


    End Sub

    ''' <summary>
    ''' Runs whether the download succeeded, failed or was cancelled; the form closes in every case,
    ''' but only on success is the new executable started and the marker removed.
    ''' </summary>
    Private Sub downloader_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles downloader.DownloadFileCompleted
        If e.Error Is Nothing AndAlso Not e.Cancelled Then
            ' Process.Start does not wait, so the downloaded program is already running while the
            ' marker and data file are deleted.
            Process.Start(Application.StartupPath & "\CidUpdater.exe")
            IO.File.Delete(Application.StartupPath & "\Cid.updater")
            ' "data" is a relative path, so it resolves against the current working directory, not
            ' the startup folder.
            If My.Computer.FileSystem.FileExists("data") = True Then
                My.Computer.FileSystem.DeleteFile("data")
            End If
        End If

        Me.Close()
    End Sub

End Class

''' <summary>
''' A ProgressBar subclass that does its own painting: block style draws a gradient fill sized by
''' Value/Maximum, a white gloss and centred percentage text, while marquee style draws a gradient
''' block that an internal timer slides across the control.
''' </summary>
Public Class NewProgressBar
    Inherits ProgressBar

    'declare variables 

    Private m_Percentage As Integer
    Private m_ShowText As Boolean
    Private m_Color1 As Color
    Private m_Color2 As Color
    Private m_Color3 As Color
    ''' <summary>
    ''' Blend stop positions, paired with Color1 to Color3 in OnPaint; ColorBlend expects them
    ''' ascending from 0 to 1, and Position1 is left at 0.
    ''' </summary>
    Private m_Position1 As Single
    Private m_Position2 As Single
    Private m_Position3 As Single
    ''' <summary>
    ''' The Tick event marks this as a Windows Forms timer, so ticks arrive on the UI thread and may
    ''' call Invalidate directly.
    ''' </summary>
    Private t As Timer
    ''' <summary>
    ''' The current marquee block; it starts empty, so marquee mode draws nothing until the first
    ''' tick.
    ''' </summary>
    Private _rec As RectangleF
    Private _marqueeWidth As Single
    ''' <summary>
    ''' Shadows the base Style, so the base control keeps its own style and only OnPaint reads this
    ''' one.
    ''' </summary>
    Private _style As ProgressBarStyle
    Private _marqueeAnimationSpeed As Integer
    Private m_MarqueeIncrement As Integer
    Private m_DrawBlendShadow As Boolean

    Public Sub New()
        ' UserPaint hands all drawing to OnPaint.
        SetStyle(ControlStyles.UserPaint, True)
        Position2 = 0.5F
        Position3 = 1.0F
        t = New Timer
        AddHandler t.Tick, AddressOf t_Tick
        ' The timer runs from construction at its default 100 ms interval, until
        ' MarqueeAnimationSpeed changes the interval.
        t.Start()
    End Sub

    '[Move the marquee MarqueeIncrement to the right on each tick, starting again at the left past the right end]
    Private Sub t_Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' Example with Width 435 and increment 2: x runs 2, 4, up to 434, then 436, which exceeds
        ' 435 and resets to 0.
        Dim x As Single = _rec.X + MarqueeIncrement
        If x > Width Then x = 0
        ' The block is rebuilt each tick, so it follows changes to Width, Height and MarqueeWidth.
        _rec = New RectangleF(x, 0, MarqueeWidth, Height)
        ' Repaints on every tick, whatever the Style.
        Invalidate()
    End Sub

    'Declare properties 
    Public Property Percentage() As Integer
        Get

            Return m_Percentage
        End Get
        Set(ByVal value As Integer)

            m_Percentage = value
        End Set
    End Property
    Public Property ShowText() As Boolean
        Get

            Return m_ShowText
        End Get
        Set(ByVal value As Boolean)

            m_ShowText = value
        End Set
    End Property
    Public Property Color1() As Color
        Get

            Return m_Color1
        End Get
        Set(ByVal value As Color)

            m_Color1 = value
        End Set
    End Property
    Public Property Color2() As Color
        Get

            Return m_Color2
        End Get
        Set(ByVal value As Color)

            m_Color2 = value
        End Set

    End Property
    Public Property Color3() As Color
        Get

            Return m_Color3
        End Get
        Set(ByVal value As Color)

            m_Color3 = value

        End Set

    End Property
    Public Property Position1() As Single
        Get
            Return m_Position1
        End Get
        Set(ByVal value As Single)
            m_Position1 = value
        End Set
    End Property
    Public Property Position2() As Single
        Get
            Return m_Position2
        End Get
        Set(ByVal value As Single)
            m_Position2 = value
        End Set

    End Property
    Public Property Position3() As Single
        Get
            Return m_Position3
        End Get
        Set(ByVal value As Single)
            m_Position3 = value

        End Set
    End Property
    Public Property MarqueeWidth() As Single
        Get
            Return _marqueeWidth
        End Get
        Set(ByVal value As Single)
            _marqueeWidth = value
        End Set
    End Property

    Public Shadows Property Style() As ProgressBarStyle
        Get
            Return _style
        End Get
        Set(ByVal value As ProgressBarStyle)
            _style = value
        End Set
    End Property
    Public Shadows Property MarqueeAnimationSpeed() As Integer
        Get
            Return _marqueeAnimationSpeed
        End Get
        Set(ByVal value As Integer)
            _marqueeAnimationSpeed = value
            ' The timer's Interval setter rejects values below 1.
            t.Interval = _marqueeAnimationSpeed
        End Set
    End Property

    '[Set incremental amount per tick for marquee mode.] 
    Public Property MarqueeIncrement() As Integer
        Get

            Return m_MarqueeIncrement
        End Get
        Set(ByVal value As Integer)
            m_MarqueeIncrement = value
        End Set
    End Property
    ''' <summary> 
    ''' Set the percentage to progressbarstyle blocks on otherwise, the progress will not display. 
    ''' </summary> 
    ''' <value>The percentage of control to fill</value> 
    ''' <returns>The percentage of control filled</returns> 
    Public Shadows Property Value() As Integer
        Get
            Return Percentage
        End Get
        Set(ByVal value As Integer)
            ' The value is kept in Percentage rather than the base Value, so numbers outside
            ' Minimum to Maximum are taken as given; Invalidate repaints the fill at once.
            Percentage = value
            Invalidate()
        End Set
    End Property
    ''' <summary> 
    ''' Set the value to draw progressbar blend shadow 
    ''' </summary> 
    ''' <value>True for drawing progressbar blend shadow else False</value> 
    ''' <returns>Boolean value</returns> 
    Public Property DrawBlendShadow() As Boolean
        Get
            Return m_DrawBlendShadow
        End Get
        Set(ByVal value As Boolean)
            m_DrawBlendShadow = value
        End Set
    End Property

    '[This Is Function what we use to paint on ProgressBar] 
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)


        Dim rec As System.Drawing.Rectangle = ClientRectangle


        ' The fill width scales the client width by Value/Maximum and keeps a 2 px margin on each
        ' side: width 435 at Value 50 of 100 gives CInt(217.5) = 218, minus 4 = 214.
        rec.Width = CInt(rec.Width * (Value / Maximum)) - 4
        ' With visual styles the themed trough is drawn; otherwise a gray outline is drawn
        ' instead.
        If ProgressBarRenderer.IsSupported Then
            ProgressBarRenderer.DrawHorizontalBar(e.Graphics, ClientRectangle)
        Else
            e.Graphics.DrawRectangle(Pens.Gray, 0, 0, Width, Height)
        End If
        rec.Height = rec.Height - 4

        If Style <> ProgressBarStyle.Marquee Then

            ' The brush spans the whole client rectangle, so the gradient is fixed to the control
            ' and a larger Value reveals more of it; InterpolationColors replaces Green and Red.
            Using brush1 As New LinearGradientBrush(ClientRectangle, Color.Green, Color.Red, 0.0F)
                Dim cb As New ColorBlend
                cb.Colors = New Color() {Color1, Color2, Color3}
                cb.Positions = New Single() {Position1, Position2, Position3}
                brush1.InterpolationColors = cb
                e.Graphics.FillRectangle(brush1, 2, 2, rec.Width, rec.Height)
            End Using


            '[Gradient for inner rectangle with alpha blending Paint shining effect On progress bar] 
            Using brush2 As New LinearGradientBrush(ClientRectangle, Color.FromArgb(147, 255, 255, 255), Color.FromArgb(0, 255, 255, 255), LinearGradientMode.Vertical)
                Dim cb As New ColorBlend
                cb.Colors = New Color() {Color.FromArgb(40, 255, 255, 255), Color.FromArgb(147, 255, 255, 255), Color.FromArgb(40, 255, 255, 255), Color.FromArgb(0, 255, 255, 255)}
                cb.Positions = New Single() {0.0F, 0.12F, 0.39F, 1.0F}
                brush2.InterpolationColors = cb
                ' Tile repeats the gloss beyond the brush rectangle.
                brush2.WrapMode = WrapMode.Tile
                e.Graphics.FillRectangle(brush2, 2, 2, rec.Width, rec.Height)
            End Using

            If ShowText Then
                Using objBrush As New SolidBrush(ForeColor)
                    ' The text is centred on the whole control, not on the filled part.
                    Dim fSize As SizeF = e.Graphics.MeasureString(Percentage.ToString & " " & "%", Font)
                    e.Graphics.DrawString(Percentage.ToString & " " & "%", Font, objBrush, New PointF((Width - fSize.Width) / 2.0F, (Height - fSize.Height) / 2.0F))
                End Using

            End If
        ElseIf Not _rec.IsEmpty Then

            ' Here the brush spans only _rec, so the gradient moves with the block.
            Using brush1 As New LinearGradientBrush(_rec, Color.Green, Color.Red, 0.0F)
                Dim cb As New ColorBlend
                cb.Colors = New Color() {Color1, Color2, Color3}
                cb.Positions = New Single() {Position1, Position2, Position3}
                brush1.InterpolationColors = cb
                e.Graphics.FillRectangle(brush1, _rec)
            End Using

            ' DrawBlendShadow controls the gloss only in marquee mode; block mode always draws it.
            If DrawBlendShadow Then
                '[Gradient for inner rectangle with alpha blending Paint shining effect On progress bar] 
                Using brush2 As New LinearGradientBrush(_rec, Color.FromArgb(147, 255, 255, 255), Color.FromArgb(0, 255, 255, 255), LinearGradientMode.Vertical)
                    Dim cb As New ColorBlend
                    cb.Colors = New Color() {Color.FromArgb(40, 255, 255, 255), Color.FromArgb(147, 255, 255, 255), Color.FromArgb(40, 255, 255, 255), Color.FromArgb(0, 255, 255, 255)}
                    cb.Positions = New Single() {0.0F, 0.12F, 0.39F, 1.0F}
                    brush2.InterpolationColors = cb
                    brush2.WrapMode = WrapMode.Tile
                    e.Graphics.FillRectangle(brush2, _rec)
                End Using

            End If
        End If

    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The timer is disposed first, so no further tick invalidates the disposed control.
        t.Dispose()
        MyBase.Dispose(disposing)
    End Sub




End Class
