''' <summary>
''' The start. Windows calls a screen saver with /c (settings, also /c:1234), /p 1234 (the small
''' preview, which this saver does not draw) or /s (run); no argument opens the settings.
''' </summary>
Module Main
    ''' <summary>
    ''' Sum of the RenderTime of all Saver windows in the last pass of the frame loop.
    ''' </summary>
    Public TotalRenderTime As Long

    Sub Main(ByVal args As String())
        Dim mode As String = "/c"
        If args.Length > 0 Then mode = args(0).ToLower()
        If mode.StartsWith("/p") Then Exit Sub
        If mode.StartsWith("/s") Then
            RunSaver()
        Else
            Application.Run(New Config)
        End If
    End Sub

    Private Sub RunSaver()
        ' Sprites.png is placeholder art: one row per type, frames side by side from the left.
        Dim sheet As New Bitmap(GetType(Main).Assembly.GetManifestResourceStream("GMASS2.Sprites.png"))
        Dim enemylist As New ArrayList
        enemylist.Add(New EnemyBase With {.Name = "Arrow", .SourceRect = New Rectangle(0, 0, 32, 32), .FrameCount = 6, .FrameRate = 10})
        enemylist.Add(New EnemyBase With {.Name = "Ball", .SourceRect = New Rectangle(0, 32, 48, 48), .FrameCount = 4, .FrameRate = 5})

        Dim windows As New List(Of Form)
        Dim savers As New List(Of Saver)
        If My.Settings.AltRender Then
            ' One window over all screens; Saver2 holds its frame rate by itself.
            Dim bounds As Rectangle = Screen.AllScreens(0).Bounds
            For Each s In Screen.AllScreens
                bounds = Rectangle.Union(bounds, s.Bounds)
            Next
            windows.Add(New Saver2(bounds, sheet, enemylist))
        Else
            For Each s In Screen.AllScreens
                savers.Add(New Saver(s.Bounds, sheet, enemylist))
            Next
            windows.AddRange(savers)
        End If
        For Each w In windows
            w.Show()
            ' Under Mono a window manager does not focus a shown window by itself; Activated sets
            ' the bounds and focus brings the key press.
            w.Activate()
        Next

        ' A key press calls Application.Exit, which closes the windows and ends this loop.
        Do While Application.OpenForms.Count > 0
            For Each w In windows
                w.Refresh()
            Next
            TotalRenderTime = savers.Sum(Function(s) s.RenderTime)
            Dim framerate As Integer = 1000 / (TotalRenderTime + 1)
            For Each s In savers
                If framerate > My.Settings.MinFramerate Then
                    s.AddEnemy()
                ElseIf framerate < My.Settings.MinFramerate Then
                    s.DelEnemy()
                End If
            Next
            Application.DoEvents()
        Loop
    End Sub
End Module
