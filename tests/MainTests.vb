Imports System.Reflection
Imports Xunit

''' <summary>
''' Each test starts the program through GMASS2.Main.Main, as Windows would, and acts on its
''' windows from a timer that runs inside the program's own message handling.
''' </summary>
Public Class MainTests

    ''' <summary>
    ''' The shared default settings instance, which the program reads in the same process, so a
    ''' value set here applies to the next run even without Save.
    ''' </summary>
    Private ReadOnly Settings As GMASS2.My.MySettings = GMASS2.My.MySettings.Default

    Public Sub New()
        ' xUnit builds a new instance per test, so each test starts from the default settings; the
        ' bad-input test relies on this for its expected 25, 600 and 1.
        Settings.Reset()
    End Sub

    ''' <summary>
    ''' Runs Main with args on a thread of its own, as a new process has its own message queue
    ''' (Application.Exit leaves a quit message in it); after delay ms, act runs once with the
    ''' first open form of type T. An exception that a window's events throw fails the test.
    ''' </summary>
    Private Sub RunMain(Of T As Form)(ByVal args As String(), ByVal delay As Integer, ByVal act As Action(Of T))
        ' Written by the exception handler, the timer tick or the thread body, and read only after
        ' Join.
        Dim failure As Exception = Nothing
        Dim thrown As Threading.ThreadExceptionEventHandler =
            Sub(sender, e)
                failure = e.Exception
                Application.Exit()
            End Sub
        ' An exception thrown in a window's event on the program thread arrives here; Exit then
        ' ends the program's message loop so that Main returns.
        AddHandler Application.ThreadException, thrown
        Dim program As New Threading.Thread(
            Sub()
                ' Created on the program thread, so its Tick fires from whichever loop pumps
                ' messages there: Application.Run for the dialog, or DoEvents in the frame loop.
                Dim timer As New Timer With {.Interval = delay}
                AddHandler timer.Tick,
                    Sub()
                        ' Stopped before acting, so act runs once even when it pumps messages.
                        timer.Stop()
                        Try
                            ' First throws when no form of type T is open, and this catch turns
                            ' that into a test failure.
                            act(Application.OpenForms.OfType(Of T)().First())
                        Catch ex As Exception
                            failure = ex
                            Application.Exit()
                        End Try
                    End Sub
                timer.Start()
                Try
                    GMASS2.Main.Main(args)
                    timer.Dispose()
                    ' Main returns only when no form is open; this check is skipped after a
                    ' failure because a failure's own Exit also closes the forms.
                    If failure Is Nothing Then Assert.Empty(Application.OpenForms)
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        program.Start()
        program.Join()
        ' Removed so that a later test's handler is not joined by this one.
        RemoveHandler Application.ThreadException, thrown
        ' Rethrown on the test thread, since an assertion that fails on the program thread would
        ' otherwise be lost.
        If failure IsNot Nothing Then Throw failure
    End Sub

    Private Sub SetDialog(ByVal dialog As Config, ByVal framerate As String, ByVal maxItems As String, ByVal speed As String)
        dialog.txtFramerate.Text = framerate
        dialog.txtMaxItems.Text = maxItems
        dialog.txtSpeed.Text = speed
    End Sub

    Private Shared Sub PressKey(ByVal window As Form)
        ' OnKeyDown is protected, so reflection raises the key event as if the key had been
        ' pressed.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(window, {New KeyEventArgs(Keys.A)})
    End Sub

    ''' <summary>
    ''' Moves the mouse over the window and then elsewhere, which ends the program at once.
    ''' </summary>
    Private Shared Sub MoveMouse(ByVal window As Form)
        Dim move = GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance)
        move.Invoke(window, {New MouseEventArgs(MouseButtons.None, 0, 10, 10, 0)})
        ' A second position 10 pixels from the first counts as movement.
        move.Invoke(window, {New MouseEventArgs(MouseButtons.None, 0, 20, 10, 0)})
        Assert.Empty(Application.OpenForms)
    End Sub

    Private Shared Function ItemCount(ByVal window As Form) As Integer
        ' With these flags, GetField on the runtime type does not find a private field declared in
        ' a base class, so Saver and Saver2 must each declare enemies themselves.
        Return CType(window.GetType().GetField("enemies", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(window), ArrayList).Count
    End Function

    ''' <summary>
    ''' True when the info overlay's whitish box is drawn over the black background at its top
    ''' left; neither sprite colour is light in both red and blue.
    ''' </summary>
    Private Shared Function ShowsInfo(ByVal window As Form) As Boolean
        Dim shot As New Bitmap(window.Width, window.Height)
        window.DrawToBitmap(shot, New Rectangle(0, 0, window.Width, window.Height))
        ' Tests that call this set a black solid background, so this pixel is light only where the
        ' overlay is drawn.
        Dim pixel = shot.GetPixel(98, 58)
        Return pixel.R > 100 AndAlso pixel.B > 100
    End Function

    <Fact>
    Public Sub ConfigShowsAndStoresTheSettings()
        Settings.TransparentBackground = True
        Settings.FlashingBackground = True
        Settings.Save()
        RunMain(Of Config)({"/c"}, 300,
            Sub(dialog)
                Assert.True(dialog.rbTransparent.Checked)
                SetDialog(dialog, "30", "200", "2.5")
                dialog.chkShowFramerate.Checked = True
                dialog.OK_Button.PerformClick()
            End Sub)
        Settings.Reload()
        ' The speed "2.5" is stored as 2.
        Assert.Equal({30, 200, 2}, {Settings.MinFramerate, Settings.MaxItems, Settings.Speed})
        Assert.True(Settings.ShowFramerate)
        Assert.False(Settings.FlashingBackground)

        ' Main lowercases the argument, and "/c:1234" does not start with /s, so the dialog opens.
        RunMain(Of Config)({"/C:1234"}, 300,
            Sub(dialog)
                Assert.Equal({"30", "200", "2"}, {dialog.txtFramerate.Text, dialog.txtMaxItems.Text, dialog.txtSpeed.Text})
                dialog.Cancel_Button.PerformClick()
            End Sub)
    End Sub

    <Fact>
    Public Sub ConfigKeepsSavedValuesForBadTextAndCancel()
        ' With no arguments, Main takes the mode "/c".
        RunMain(Of Config)({}, 300,
            Sub(dialog)
                SetDialog(dialog, "abc", "0", "-3")
                dialog.rbFlashing.Checked = True
                dialog.OK_Button.PerformClick()
            End Sub)
        Settings.Reload()
        ' The defaults survive "abc", "0" and "-3", but the radio choice is still stored.
        Assert.Equal({25, 600, 1}, {Settings.MinFramerate, Settings.MaxItems, Settings.Speed})
        Assert.True(Settings.FlashingBackground)

        RunMain(Of Config)({"/c"}, 300,
            Sub(dialog)
                Assert.True(dialog.rbFlashing.Checked)
                SetDialog(dialog, "40", "40", "40")
                dialog.rbTransparent.Checked = True
                dialog.Cancel_Button.PerformClick()
            End Sub)
        Settings.Reload()
        Assert.Equal({25, 600, 1}, {Settings.MinFramerate, Settings.MaxItems, Settings.Speed})
        Assert.False(Settings.TransparentBackground)
    End Sub

    <Fact>
    Public Sub ConfigCapsSpeedAndSolidStoresTheButtonColour()
        Settings.TransparentBackground = True
        Settings.Save()
        RunMain(Of Config)({"/c"}, 300,
            Sub(dialog)
                SetDialog(dialog, "25", "600", "1500")
                dialog.cmdColor.BackColor = Color.Red
                dialog.rbSolid.Checked = True
                dialog.OK_Button.PerformClick()
            End Sub)
        Settings.Reload()
        ' The speed 1500 is capped at 1000.
        Assert.Equal(1000, Settings.Speed)
        Assert.False(Settings.TransparentBackground)
        Assert.Equal(Color.Red.ToArgb(), Settings.SolidBackground.ToArgb())
    End Sub

    <Fact>
    Public Sub PreviewEndsWithoutAWindow()
        ' Called directly on the test thread, because /p returns before any window or loop starts.
        GMASS2.Main.Main({"/p", "1234"})
        Assert.Empty(Application.OpenForms)
    End Sub

    <Fact>
    Public Sub SaverFillsTheScreenAddsSpritesAndEndsOnAKey()
        Settings.ShowFramerate = True
        Settings.MinFramerate = 1
        Settings.MaxItems = 20
        Settings.SolidBackground = Color.Black
        RunMain(Of Saver)({"/s"}, 1500,
            Sub(window)
                Assert.Equal(Screen.AllScreens.Length, Application.OpenForms.OfType(Of Saver)().Count())
                Assert.Equal(Screen.AllScreens(0).Bounds, window.Bounds)
                Assert.Equal(20, ItemCount(window))
                Assert.True(ShowsInfo(window))
                PressKey(window)
            End Sub)
    End Sub

    <Fact>
    Public Sub SaverDropsSpritesToMinItemsWhenTooSlow()
        ' The frame loop's rate is at most 1000/(0+1) = 1000, which is always below 100000, so
        ' each pass calls DelEnemy.
        Settings.MinFramerate = 100000
        RunMain(Of Saver)({"/s"}, 1000,
            Sub(window)
                Assert.Equal(Settings.MinItems, ItemCount(window))
                MoveMouse(window)
            End Sub)
    End Sub

    <Fact>
    Public Sub AltRenderSpansAllScreensInOneWindow()
        Settings.AltRender = True
        ' With a minimum of 1, a pass taking 9 ms gives 1000/10 = 100 > 1, so the loop keeps
        ' adding sprites until the limit asserted below.
        Settings.MinFramerate = 1
        Settings.MaxItems = 20
        Settings.SolidBackground = Color.Black
        RunMain(Of Saver2)({"/s"}, 1500,
            Sub(window)
                Assert.Single(Application.OpenForms)
                ' The union of all screen bounds that Main builds equals the virtual screen.
                Assert.Equal(SystemInformation.VirtualScreen, window.Bounds)
                Assert.Equal(20, ItemCount(window))
                Assert.False(ShowsInfo(window))
                Settings.ShowFramerate = True
                ' The setting is changed while the program runs, so the overlay appears only if
                ' Saver2 reads it while drawing.
                Assert.True(ShowsInfo(window))
                PressKey(window)
            End Sub)
        ' AltRender is still set from above, so this run checks that mouse movement closes the
        ' single spanning window.
        RunMain(Of Saver2)({"/s"}, 500, AddressOf MoveMouse)
    End Sub
End Class
