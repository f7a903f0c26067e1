''' <summary>
''' Runs a full-screen animation of sprites drifting across a given screen region, over the captured
''' screen, a flashing colour or a solid colour. The constructor captures the region into a
''' background bitmap, builds a normal and a mirrored premultiplied copy of the sprite sheet, and
''' fills the enemy list before any paint uses it. Each Paint moves every enemy by its speed times
''' the Speed setting, sends those that leave the region back to a random edge, advances their
''' animation frame and draws the frame from the sheet that matches their direction. Callers can
''' grow or shrink the list through AddEnemy and DelEnemy within MinItems and MaxItems. Any key
''' press or mouse move away from the first recorded point ends the application.
''' </summary>
Public Class Saver
    ''' <summary>
    ''' Sprite sheet in premultiplied ARGB, with frames laid out left to right at multiples of the
    ''' frame width.
    ''' </summary>
    Dim source As Bitmap
    ''' <summary>
    ''' Horizontal mirror of source, so frame k starts at sheet width minus (k + 1) frame widths.
    ''' </summary>
    Dim sourceflip As Bitmap
    ''' <summary>
    ''' Snapshot of the screen region taken in the constructor, shown when TransparentBackground is
    ''' on.
    ''' </summary>
    Dim background As Bitmap
    ''' <summary>
    ''' Templates for ResetEnemy; the list must hold at least one item, or enemiesbase(index) fails.
    ''' </summary>
    Dim enemiesbase As ArrayList
    Dim enemies As ArrayList = New ArrayList
    Dim r As Random
    Dim lastTime As Integer
    ''' <summary>
    ''' X position of the scrolling message, starting at the right edge and moving one pixel left
    ''' per overlay paint.
    ''' </summary>
    Dim tickerposition As Integer
    ''' <summary>
    ''' Times only the move-and-draw loop in Saver_Paint.
    ''' </summary>
    Private renderwatch As Stopwatch = New Stopwatch
    Private _rendertime As Long
    Dim frametime As Integer = 100


    Dim screenbounds As Rectangle
    Dim MouseXY As Point


    ''' <summary>
    ''' A negative index picks a random template; at MaxItems the call does nothing.
    ''' </summary>
    Public Sub AddEnemy(Optional ByVal index As Integer = -1)
        If enemies.Count >= My.Settings.MaxItems Then Exit Sub
        Dim e As New Enemy
        enemies.Add(e)
        ResetEnemy(e, index)
    End Sub

    ''' <summary>
    ''' Removes the newest enemy but never drops below MinItems.
    ''' </summary>
    Public Sub DelEnemy()
        If enemies.Count <= My.Settings.MinItems Then Exit Sub
        enemies.RemoveAt(enemies.Count - 1)
    End Sub

    ''' <summary>
    ''' Picks an edge (0 left, 1 right, 2 top, otherwise bottom), places the enemy just outside it,
    ''' and gives it an inward speed of 1 to 5 with a sideways drift of -4 to 4. For example, case 1
    ''' on a 1024-wide form gives Left 1024 and SpeedX between -5 and -1.
    ''' </summary>
    Private Sub ResetEnemy(ByVal e As Enemy, Optional ByVal index As Integer = -1)
        If (index < 0) Then index = r.Next(0, enemiesbase.Count)
        e.Base = enemiesbase(index)

        Select Case r.Next(0, 4)
            Case 0
                ' The start sits exactly on the exit limit, and Saver_Paint tests with strict
                ' comparisons, so a new enemy is not reset again at once.
                e.Left = -e.Base.SourceRect.Width
                e.Top = Me.Height * r.NextDouble()
                e.SpeedX = r.NextDouble() * 4 + 1
                e.SpeedY = r.NextDouble() * 8 - 4
            Case 1
                e.Left = Me.Width
                e.Top = Me.Height * r.NextDouble()
                e.SpeedX = -1 * (r.NextDouble() * 4 + 1)
                e.SpeedY = r.NextDouble() * 8 - 4
            Case 2
                e.Top = -e.Base.SourceRect.Height
                e.Left = Me.Width * r.NextDouble()
                e.SpeedX = r.NextDouble() * 8 - 4
                e.SpeedY = r.NextDouble() * 4 + 1
            Case Else
                e.Top = Me.Height
                e.Left = Me.Width * r.NextDouble()
                e.SpeedX = r.NextDouble() * 8 - 4
                e.SpeedY = -1 * (r.NextDouble() * 4 + 1)
        End Select
        ' note: in GMA3 there's always one enemy moving in the right direction. We do not bother - it's more fun. ;-)
    End Sub

    ''' <summary>
    ''' r and enemiesbase must be set before the AddEnemy loop, because ResetEnemy uses both.
    ''' </summary>
    Public Sub New(ByVal _bounds As Rectangle, ByVal loadimg As Bitmap, ByVal enemylist As ArrayList)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        screenbounds = _bounds
        tickerposition = _bounds.Width

        ' initialize enemies, background and extra graphics
        frametime = 1000 / My.Settings.MinFramerate
        r = New Random(Environment.TickCount)
        enemiesbase = enemylist
        Cursor.Hide()
        ' hide the cursor
        Me.TopMost = True
        ' make sure this saver remains in front of everything, even in preview mode

        background = New Bitmap(_bounds.Width, _bounds.Height, Imaging.PixelFormat.Format32bppPArgb)
        Dim g = Graphics.FromImage(background)
        ' Copies the on-screen pixels at _bounds into background at 0,0.
        g.CopyFromScreen(_bounds.X, _bounds.Y, 0, 0, New Size(_bounds.Width, _bounds.Height), CopyPixelOperation.SourceCopy)
        g.Dispose()
        ' make the background transparent (used in 'transparent' mode only)
        ' !!! ISSUES WITH i5 !!!
        Dim remap = New Imaging.ColorMap()
        remap.OldColor = Color.Magenta ' hopefully the intermap does not use this color...
        remap.NewColor = Color.Transparent
        Dim remaps = {remap}
        Dim attributes = New Imaging.ImageAttributes()
        attributes.SetRemapTable(remaps, Imaging.ColorAdjustType.Bitmap)

        ' copy the image to something that can be used with alpha blending correct
        source = New Bitmap(loadimg.Width, loadimg.Height, Imaging.PixelFormat.Format32bppPArgb)
        g = Graphics.FromImage(source)
        g.Clear(Color.Transparent)
        g.DrawImage(loadimg, 0, 0)
        g.Dispose()
        sourceflip = New Bitmap(loadimg.Width, loadimg.Height, Imaging.PixelFormat.Format32bppPArgb)
        g = Graphics.FromImage(sourceflip)
        g.Clear(Color.Transparent)
        ' The negative width with an x of loadimg.Width draws the image right to left, which
        ' mirrors it.
        g.DrawImage(loadimg, loadimg.Width, 0, -loadimg.Width, loadimg.Height)
        g.Dispose()

        ' The inclusive bounds give MinItems + 1 calls, so MinItems 5 yields 6 enemies unless
        ' MaxItems stops it first.
        For i = 0 To My.Settings.MinItems
            AddEnemy()
        Next

        AddHandler Me.MouseMove, AddressOf Saver_MouseMove
    End Sub


    ''' <summary>
    ''' TransparentBackground takes priority over FlashingBackground. The flashing colour uses
    ''' channels 0 to 254 and alpha 100 to 199, because Next excludes its upper bound.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        If (My.Settings.TransparentBackground) Then
            e.Graphics.DrawImage(background, 0, 0)

        ElseIf My.Settings.FlashingBackground Then
            e.Graphics.Clear(Color.FromArgb(r.Next(0, 255), r.Next(0, 255), r.Next(0, 255), r.Next(100, 200)))
        Else
            e.Graphics.Clear(My.Settings.SolidBackground)
        End If

    End Sub

    ''' <summary>
    ''' Reapplies the stored bounds each time the form is activated.
    ''' </summary>
    Private Sub Saver_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.Left = screenbounds.X
        Me.Top = screenbounds.Y
        Me.Width = screenbounds.Width
        Me.Height = screenbounds.Height
    End Sub


    Private Sub Saver_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim newspeed As Single = Main.TotalRenderTime / 25
        If (newspeed <= 0) Then newspeed = 1 ' prevent weird glitches in GUI Config
        ' The step per paint is the Speed setting alone, so movement depends on how often Paint
        ' runs.
        newspeed = My.Settings.Speed
        renderwatch.Reset()
        renderwatch.Start()
        Dim e2 As Enemy
        Dim source_rect As Rectangle
        For Each e2 In enemies
            e2.Left += (e2.SpeedX * newspeed)
            e2.Top += (e2.SpeedY * newspeed)
            ' The same Enemy object is reused, so the count stays the same while the enemy gets a
            ' new template, edge and speed.
            If e2.Left < -e2.Base.SourceRect.Width Or e2.Left > Me.Width Then ResetEnemy(e2) ' No need to repaint the screen; just add a new one
            If e2.Top < -e2.Base.SourceRect.Height Or e2.Top > Me.Height Then ResetEnemy(e2)

            ' The frame advance grows with the mean of the absolute speed components. With
            ' FrameRate 10, Speed 1 and speeds 3 and 1, that is 0.05 × 10 × 4 / 2 = 1 frame per
            ' paint.
            e2.Frame += newspeed * 0.05 * e2.Base.FrameRate * (Math.Abs(e2.SpeedX) + Math.Abs(e2.SpeedY)) / 2
            ' Resetting to 0 keeps Floor(Frame) between 0 and FrameCount - 1, but any fractional
            ' overshoot is lost.
            If e2.Frame >= e2.Base.FrameCount Then e2.Frame = 0 ' prevent Floor to go to high

            ' Enemies moving right use the mirrored sheet. With a 400-wide sheet, 50-wide frames
            ' and frame 2, the source x is 400 - 3 × 50 = 250.
            If e2.SpeedX > 0 Then
                source_rect = New Rectangle(sourceflip.Width - (Math.Floor(e2.Frame) + 1) * (e2.Base.SourceRect.Width), e2.Base.SourceRect.Top, e2.Base.SourceRect.Width, e2.Base.SourceRect.Height)
                e.Graphics.DrawImage(sourceflip, e2.Rect, source_rect, GraphicsUnit.Pixel)
            Else
                source_rect = New Rectangle(Math.Floor(e2.Frame) * e2.Base.SourceRect.Width, e2.Base.SourceRect.Top, e2.Base.SourceRect.Width, e2.Base.SourceRect.Height)
                e.Graphics.DrawImage(source, e2.Rect, source_rect, GraphicsUnit.Pixel)
            End If
        Next

        renderwatch.Stop()
        ' This is taken before the overlay is drawn, so the overlay cost is not included.
        RenderTime = renderwatch.ElapsedMilliseconds

        If My.Settings.ShowFramerate Then
            Dim SemiWhiteBrush = New SolidBrush(Color.FromArgb(150, 255, 255, 255))
            ' Adding 1 avoids dividing by zero; a TotalRenderTime of 19 gives 50.
            Dim CurrentFramerate As Integer = 1000 / (Main.TotalRenderTime + 1)
            e.Graphics.FillRectangle(SemiWhiteBrush, 0, 0, 100, 15)
            e.Graphics.DrawString("Frame rate: " + CurrentFramerate.ToString, SystemFonts.DefaultFont, Brushes.Black, 0, 0)
            e.Graphics.FillRectangle(SemiWhiteBrush, 0, 15, 100, 15)
            e.Graphics.DrawString("Item count: " + enemies.Count.ToString, SystemFonts.DefaultFont, Brushes.Black, 0, 15)
            e.Graphics.FillRectangle(SemiWhiteBrush, 0, 30, 100, 15)
            e.Graphics.DrawString("Render time: " + renderwatch.ElapsedMilliseconds.ToString, SystemFonts.DefaultFont, Brushes.Black, 0, 30)
            e.Graphics.FillRectangle(SemiWhiteBrush, 0, 45, 100, 15)
            e.Graphics.DrawString("Time scale: " + newspeed.ToString, SystemFonts.DefaultFont, Brushes.Black, 0, 45)

            tickerposition -= 1
            Dim msg = "GMA Screen Saver by Jan Example. Many many thanks to Anna Sample, Lisa Demo and Tom Test for the effort they put into this"
            Dim w = e.Graphics.MeasureString(msg, SystemFonts.DefaultFont)
            ' Once the message has fully left the left edge, it restarts at the right edge.
            If (tickerposition < -w.Width) Then tickerposition = Me.Bounds.Width
            e.Graphics.FillRectangle(SemiWhiteBrush, 0, Me.Bounds.Height - 15, Me.Bounds.Width, 15)
            e.Graphics.DrawString(msg, SystemFonts.DefaultFont, Brushes.Black, tickerposition, Me.Bounds.Height - 15)
            SemiWhiteBrush.Dispose()
        End If
    End Sub

    Private Sub Saver_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Application.Exit()
    End Sub

    Private Sub Saver_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' And binds tighter than Or, so the point is stored when none is recorded yet (a real
        ' position of 0,0 counts as none) or when it equals the current one; any other position
        ' ends the application, as a key does.
        If (MouseXY.IsEmpty Or MouseXY.X = e.X And MouseXY.Y = e.Y) Then
            MouseXY.X = e.X
            MouseXY.Y = e.Y
        Else
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Holds the sprite-loop time of the most recent paint.
    ''' </summary>
    Public Property RenderTime() As Long
        Get
            Return _rendertime
        End Get
        Set(ByVal value As Long)
            _rendertime = value
        End Set
    End Property
End Class
