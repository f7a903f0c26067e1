''' <summary>
''' Sprite count follows the measured frame rate, growing or shrinking by one per paint.
''' </summary>
Public Class Saver2
    Dim source As Bitmap
    Dim sourceflip As Bitmap
    Dim background As Bitmap
    Dim enemiesbase As ArrayList
    Dim enemies As New ArrayList
    Dim r As Random
    Dim lastTime As Integer
    Dim tickerposition As Integer
    Private framewatch As New Stopwatch
    Private renderwatch As New Stopwatch

    Dim frametime As Integer = 100


    Dim screenbounds As Rectangle
    Dim MouseXY As Point


    ''' <summary>
    ''' No MaxItems check here; the paint loop enforces it, so the constructor's initial fill is not
    ''' capped.
    ''' </summary>
    Private Sub AddEnemy(Optional ByVal index As Integer = -1)
        Dim e As New Enemy
        enemies.Add(e)
        ResetEnemy(e, index)
    End Sub

    Private Sub DelEnemy()
        ' Guards only against an empty list; MinItems is enforced by the caller.
        If (enemies.Count > 0) Then
            enemies.RemoveAt(enemies.Count - 1)
        End If
    End Sub

    Private Sub ResetEnemy(ByVal e As Enemy, Optional ByVal index As Integer = -1)
        ' Needs a non-empty enemiesbase; Next(0, 0) returns 0 and indexing an empty list throws.
        If (index < 0) Then index = r.Next(0, enemiesbase.Count)
        e.Base = enemiesbase(index)

        Select Case r.Next(0, 4)
            Case 0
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


    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        If (My.Settings.TransparentBackground) Then
            e.Graphics.DrawImage(background, 0, 0)
        ElseIf My.Settings.FlashingBackground Then
            e.Graphics.Clear(Color.FromArgb(r.Next(0, 255), r.Next(0, 255), r.Next(0, 255), r.Next(100, 200)))
        Else
            e.Graphics.Clear(My.Settings.SolidBackground)
        End If
    End Sub

    Private Sub Saver2_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.Left = screenbounds.X
        Me.Top = screenbounds.Y
        Me.Width = screenbounds.Width
        Me.Height = screenbounds.Height
    End Sub

    Private Sub Saver2_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
    End Sub

    Private Sub Saver2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' framewatch runs from paint to paint, overlay included, so it measures the full frame
        ' interval.
        framewatch.Stop()
        Dim CurrentTime = framewatch.ElapsedMilliseconds
        ' Movement is time-based, with speeds given per 25 ms; e.g. 50 ms since the last paint at
        ' Speed 1 gives a scale of 2.
        Dim newspeed As Single = framewatch.ElapsedMilliseconds / 25 * My.Settings.Speed
        ' On the first paint framewatch has never run, so elapsed is 0 and the scale falls back
        ' to 1; a Speed of 0 also ends up here.
        If (newspeed <= 0) Then newspeed = 1 ' prevent weird glitches in GUI Config
        framewatch.Reset()
        framewatch.Start()
        renderwatch.Reset()
        renderwatch.Start()

        Dim e2 As Enemy
        Dim source_rect As Rectangle
        For Each e2 In enemies
            e2.Left += (e2.SpeedX * newspeed)
            e2.Top += (e2.SpeedY * newspeed)
            ' Spawn spots sit exactly on these limits, so with strict comparisons a fresh sprite
            ' is not reset again.
            If e2.Left < -e2.Base.SourceRect.Width Or e2.Left > Me.Width Then ResetEnemy(e2) ' No need to repaint the screen; just add a new one
            If e2.Top < -e2.Base.SourceRect.Height Or e2.Top > Me.Height Then ResetEnemy(e2)

            ' Frames advance in proportion to both elapsed time and sprite speed.
            e2.Frame += newspeed * 0.05 * e2.Base.FrameRate * (Math.Abs(e2.SpeedX) + Math.Abs(e2.SpeedY)) / 2
            ' Wrapping to 0 keeps Floor(Frame) below FrameCount.
            If e2.Frame >= e2.Base.FrameCount Then e2.Frame = 0 ' prevent Floor to go to high

            If e2.SpeedX > 0 Then
                ' Mirroring reverses frame order: frame k starts at sheet width minus (k+1) sprite
                ' widths, e.g. 400 - 3 * 40 = 280 for frame 2.
                source_rect = New Rectangle(sourceflip.Width - (Math.Floor(e2.Frame) + 1) * (e2.Base.SourceRect.Width), e2.Base.SourceRect.Top, e2.Base.SourceRect.Width, e2.Base.SourceRect.Height)
                e.Graphics.DrawImage(sourceflip, e2.Rect, source_rect, GraphicsUnit.Pixel)
            Else
                source_rect = New Rectangle(Math.Floor(e2.Frame) * e2.Base.SourceRect.Width, e2.Base.SourceRect.Top, e2.Base.SourceRect.Width, e2.Base.SourceRect.Height)
                e.Graphics.DrawImage(source, e2.Rect, source_rect, GraphicsUnit.Pixel)
            End If
        Next

        renderwatch.Stop()
        ' The +1 avoids division by zero; e.g. 39 ms gives 1000 / 40 = 25.
        Dim CurrentFramerate As Integer = 1000 / (CurrentTime + 1)
        ' At most one sprite is added or removed per paint, and a rate exactly at MinFramerate
        ' leaves the count as it is, so the count settles gradually.
        If (CurrentFramerate > My.Settings.MinFramerate AndAlso enemies.Count < My.Settings.MaxItems) Then
            AddEnemy()
        ElseIf (CurrentFramerate < My.Settings.MinFramerate AndAlso enemies.Count > My.Settings.MinItems) Then
            DelEnemy()
        End If

        ' The overlay is drawn only while ShowFramerate is on.
        If My.Settings.ShowFramerate Then
            Dim SemiWhiteBrush = New SolidBrush(Color.FromArgb(150, 255, 255, 255))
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
            ' Wraps to the right edge once fully off the left; it moves one pixel per paint.
            If (tickerposition < -w.Width) Then tickerposition = Me.Bounds.Width
            e.Graphics.FillRectangle(SemiWhiteBrush, 0, Me.Bounds.Height - 15, Me.Bounds.Width, 15)
            e.Graphics.DrawString(msg, SystemFonts.DefaultFont, Brushes.Black, tickerposition, Me.Bounds.Height - 15)
            SemiWhiteBrush.Dispose()
        End If
    End Sub
    Public Sub New(ByVal _bounds As Rectangle, ByVal loadimg As Bitmap, ByVal enemylist As ArrayList)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        screenbounds = _bounds
        tickerposition = _bounds.Width

        ' initialize enemies, background and extra graphics
        frametime = 1000 / My.Settings.MinFramerate
        ' Forms created in the same tick share a seed and repeat each other's sprite paths.
        r = New Random(Environment.TickCount)
        enemiesbase = enemylist
        Cursor.Hide()
        ' hide the cursor
        Me.TopMost = True
        ' make sure this saver remains in front of everything, even in preview mode

        background = New Bitmap(_bounds.Width, _bounds.Height, Imaging.PixelFormat.Format32bppPArgb)
        Dim g = Graphics.FromImage(background)
        ' Taken before the form is shown, so it holds the desktop under this monitor.
        g.CopyFromScreen(_bounds.X, _bounds.Y, 0, 0, New Size(_bounds.Width, _bounds.Height), CopyPixelOperation.SourceCopy)
        g.Dispose()
        ' make the background transparent (used in 'transparent' mode only)
        ' !!! ISSUES WITH i5 !!!
        Dim remap = New Imaging.ColorMap()
        ' Only exact opaque magenta (255, 0, 255) matches; pixels that are merely close stay
        ' visible.
        remap.OldColor = Color.Magenta ' hopefully the intermap does not use this color...
        remap.NewColor = Color.Transparent
        Dim remaps = {remap}
        Dim attributes = New Imaging.ImageAttributes()
        attributes.SetRemapTable(remaps, Imaging.ColorAdjustType.Bitmap)

        ' copy the image to something that can be used with alpha blending correct
        source = New Bitmap(loadimg.Width, loadimg.Height, Imaging.PixelFormat.Format32bppPArgb)
        g = Graphics.FromImage(source)
        g.Clear(Color.Transparent)
        ' The remap turns magenta pixels transparent in this copy.
        g.DrawImage(loadimg, New Rectangle(0, 0, loadimg.Width, loadimg.Height), 0, 0, loadimg.Width, loadimg.Height, GraphicsUnit.Pixel, attributes)
        g.Dispose()
        sourceflip = New Bitmap(loadimg.Width, loadimg.Height, Imaging.PixelFormat.Format32bppPArgb)
        g = Graphics.FromImage(sourceflip)
        g.Clear(Color.Transparent)
        ' A negative source width starting at the right edge mirrors the sheet, with magenta
        ' removed as in the unflipped copy.
        g.DrawImage(loadimg, New Rectangle(0, 0, loadimg.Width, loadimg.Height), loadimg.Width, 0, -loadimg.Width, loadimg.Height, GraphicsUnit.Pixel, attributes)
        g.Dispose()

        ' Adds MinItems + 1 sprites, placed against the designer size because the bounds are only
        ' set in Activated.
        For i = 0 To My.Settings.MinItems
            AddEnemy()
        Next

        AddHandler Me.MouseMove, AddressOf Saver2_MouseMove
    End Sub

    ''' <summary>
    ''' Any key ends the application, not just this form.
    ''' </summary>
    Private Sub Saver2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Application.Exit()
    End Sub
    
    Private Sub Saver2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' And binds tighter than Or; the point is stored when empty (a real 0,0 counts as empty)
        ' or unchanged, and a move elsewhere ends the application.
        If (MouseXY.IsEmpty Or MouseXY.X = e.X And MouseXY.Y = e.Y) Then
            MouseXY.X = e.X
            MouseXY.Y = e.Y
        Else
            Application.Exit()
        End If
    End Sub
End Class
