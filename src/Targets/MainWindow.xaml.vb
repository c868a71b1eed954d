' A shooting-range game in a WPF window. The player moves a crosshair over a canvas, left-clicks
' to fire from a magazine shown as round icons, right-clicks twice to reload, and scores 7 to 10
' points for each target hit. A 3-second timer raises a random target and a 1-second timer counts
' down 40 seconds. When the countdown ends, CheckPoints compares the level score with that level's
' threshold and shows a pass, fail or champion grid. StartNewLevel resets the per-level state and
' reloads from MagCapacity, so callers set MagCapacity and carry scores into the Final fields
' before calling it.
Imports System.Media

Namespace Targets

Partial Public Class MainWindow

#Region "Simple variables used in this code"

    ''' <summary>
    ''' Hit counts for each ring value and the score of the current level only; StartNewLevel sets
    ''' all of them to zero.
    ''' </summary>
    Dim SevenPoints, EightPoints, NinePoints, TenPoints, TotalPoints As Integer
    Dim seconds As Integer = 40
    ''' <summary>
    ''' Rounds per magazine: 10 on level 1, 17 on level 2 and 19 on level 3. Starting or reloading a
    ''' magazine reads this value.
    ''' </summary>
    Dim MagCapacity As Short = 10
    ''' <summary>
    ''' Rounds left in the magazine. It stays equal to the number of GlockRound icons in
    ''' RoundsStack, because each shot removes one icon and each reload adds MagCapacity icons.
    ''' </summary>
    Dim ammo As Int16
    Dim Level As Int16 = 1
    ''' <summary>
    ''' Running totals across levels. Starting level 2 copies the level 1 counts, starting level 3
    ''' adds the level 2 counts, and passing level 3 adds the level 3 counts.
    ''' </summary>
    Dim FinalSevens, FinalEights, FinalNines, FinalTens, FinalTotal, ActualTotalPoints As Integer

#End Region

#Region "Setting the sounds to be played"
    ''' <summary>
    ''' Each player gets a resource stream in MainWindow_Loaded and is loaded there once, before any
    ''' shot.
    ''' </summary>
    Dim Gunshot As New SoundPlayer
    Dim DryFire As New SoundPlayer
    Dim EjectMag As New SoundPlayer
    Dim PopInClip As New SoundPlayer
#End Region

#Region "Creating the timer that is used in this application"

    ''' <summary>
    ''' TargetsTimer raises a target on each tick and SecondsTimer drives the countdown;
    ''' StartNewLevel starts both and the last countdown tick stops them.
    ''' </summary>
    Dim TargetsTimer As New Windows.Threading.DispatcherTimer
    Dim SecondsTimer As New Windows.Threading.DispatcherTimer

#End Region

    ''' <summary>
    ''' The canvas stays disabled until a start button runs StartNewLevel. The timers are only wired
    ''' and given their intervals here (3000 ms between targets, 1 s per countdown step), not
    ''' started.
    ''' </summary>
    Private Sub MainWindow_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        '"loading"the sounds
        Gunshot.Stream = My.Resources.Gunshot
        DryFire.Stream = My.Resources.Dry_Fire
        EjectMag.Stream = My.Resources.Ejecting_Magazine
        PopInClip.Stream = My.Resources.Pop_Clip_In
        Gunshot.Load()
        DryFire.Load()
        EjectMag.Load()
        PopInClip.Load()

        JungleCanvas.IsEnabled = False

        AddHandler TargetsTimer.Tick, AddressOf TargetsTimer_Tick
        TargetsTimer.Interval = New System.TimeSpan(0, 0, 0, 0, 3000)
        AddHandler SecondsTimer.Tick, AddressOf SecondsTimer_Tick
        SecondsTimer.Interval = New System.TimeSpan(0, 0, 1)

    End Sub

#Region "Moving the crosshairs into the JungleCanvas and setting them up as well - Also hiding cursor"
    Private Sub JungleCanvas_MouseEnter(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles JungleCanvas.MouseEnter
        ' Centres the crosshair image on the pointer: a pointer at (200, 150) with a 40 by 40
        ' crosshair puts its top-left corner at (180, 130).
        Dim xposition As Double = e.GetPosition(JungleCanvas).X - CrossHairs.ActualWidth / 2
        Dim yposition As Double = e.GetPosition(JungleCanvas).Y - CrossHairs.ActualHeight / 2
        Canvas.SetLeft(CrossHairs, xposition)
        Canvas.SetTop(CrossHairs, yposition)
        CrossHairs.Visibility = Windows.Visibility.Visible
        Me.Cursor = Cursors.None
    End Sub
    ''' <summary>
    ''' Outside the canvas the crosshair hides and the normal arrow returns.
    ''' </summary>
    Private Sub JungleCanvas_MouseLeave(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles JungleCanvas.MouseLeave
        Me.Cursor = Cursors.Arrow
        CrossHairs.Visibility = Windows.Visibility.Hidden
    End Sub
#End Region

#Region "Firing and playing their sounds"
    ''' <summary>
    ''' A shot removes the last round icon, so the icon count keeps matching ammo. UpdatePoints also
    ''' checks ammo, so a hit scores only while rounds remain.
    ''' </summary>
    Private Sub JungleCanvas_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles JungleCanvas.MouseLeftButtonDown
        If ammo > 0 Then
            Gunshot.Play()
            Dim position As Integer = Me.RoundsStack.Children.Count - 1
            RoundsStack.Children.RemoveAt(position)
            ammo -= 1
        Else
            ' With an empty magazine the targets are disabled so clicks on them can't score; the
            ' right-click reload enables them again.
            Target_1.IsEnabled = False
            Target_2.IsEnabled = False
            Target_3.IsEnabled = False
            Target_4.IsEnabled = False
            DryFire.Play()
        End If

    End Sub
    ''' <summary>
    ''' Reloading takes two right-clicks while ammo is 0: the first ejects the magazine, the second
    ''' inserts a full one. A right-click with rounds left does nothing.
    ''' </summary>
    Private IsMagEjected As Boolean
    Private Sub JungleCanvas_MouseRightButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles JungleCanvas.MouseRightButtonDown
        If ammo = 0 Then

            If Not IsMagEjected Then
                EjectMag.Play()
                IsMagEjected = True
            Else
                PopInClip.Play()
                IsMagEjected = False
                ' RoundsStack is empty here because every round has been fired, so the loop adds
                ' exactly MagCapacity icons, for example 17 on level 2.
                ammo = MagCapacity

                For i As Integer = ammo To 1 Step -1
                    Dim NewRnd As New GlockRound
                    RoundsStack.Children.Add(NewRnd)
                Next
                Target_1.IsEnabled = True
                Target_2.IsEnabled = True
                Target_3.IsEnabled = True
                Target_4.IsEnabled = True
            End If
        End If

    End Sub

#End Region

#Region "Accounting for -half the crosshairs width and half the crosshairs height- when moving the crosshairs"
    ''' <summary>
    ''' Uses the same half-size offset as MouseEnter, so the crosshair centre follows the pointer.
    ''' </summary>
    Private Sub JungleCanvas_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles JungleCanvas.MouseMove
        Dim xposition As Double = e.GetPosition(JungleCanvas).X - CrossHairs.ActualWidth / 2
        Dim yposition As Double = e.GetPosition(JungleCanvas).Y - CrossHairs.ActualHeight / 2
        Canvas.SetLeft(CrossHairs, xposition)
        Canvas.SetTop(CrossHairs, yposition)
    End Sub
#End Region

#Region "Updating the points everytime each target is hit"
    ''' <summary>
    ''' Each target passes its own Points value, and UpdatePoints turns it into a tally.
    ''' </summary>
    Private Sub Target_1_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Target_1.MouseLeftButtonDown
        UpdatePoints(Target_1.Points)
    End Sub
    Private Sub Target_2_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Target_2.MouseLeftButtonDown
        UpdatePoints(Target_2.Points)
    End Sub
    Private Sub Target_3_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Target_3.MouseLeftButtonDown
        UpdatePoints(Target_3.Points)
    End Sub
    Private Sub Target_4_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Target_4.MouseLeftButtonDown
        UpdatePoints(Target_4.Points)
    End Sub
#End Region

#Region "Level Starter buttons"
    ''' <summary>
    ''' Level 1 runs with the default MagCapacity of 10 and Level 1, so only the start grid is
    ''' hidden.
    ''' </summary>
    Private Sub StartLevel1Btn_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles StartLevel1Btn.Click
        Level_1_Grid.Visibility = Windows.Visibility.Hidden
        StartNewLevel()
    End Sub
    Private Sub StartLevel2Btn_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles StartLevel2Btn.Click
        Level_2_Grid.Visibility = Windows.Visibility.Hidden
        ' MagCapacity must be set before StartNewLevel, which loads ammo from it. The level 1
        ' counts are copied before StartNewLevel zeroes them.
        MagCapacity = 17
        FinalSevens = SevenPoints
        FinalEights = EightPoints
        FinalNines = NinePoints
        FinalTens = TenPoints
        ActualTotalPoints = TotalPoints
        StartNewLevel()
        ClearTargetDents()
        LevelTxtBlock.Text = "2"
        Level = 2
    End Sub
    Private Sub StartLevel3Btn_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles StartLevel3Btn.Click
        Level_3_Grid.Visibility = Windows.Visibility.Hidden
        MagCapacity = 19
        ' Adds the level 2 results onto the carried totals: 480 points on level 1 and 560 on level
        ' 2 give ActualTotalPoints 1040 going into level 3.
        FinalSevens = FinalSevens + SevenPoints
        FinalEights = FinalEights + EightPoints
        FinalNines = FinalNines + NinePoints
        FinalTens = FinalTens + TenPoints
        ActualTotalPoints = ActualTotalPoints + TotalPoints
        StartNewLevel()
        ClearTargetDents()
        LevelTxtBlock.Text = "3"
        Level = 3
    End Sub

#End Region

#Region "Level Restart buttons"
    ''' <summary>
    ''' Retries the current level after a failed level 1 or 2. Level, MagCapacity and the Final
    ''' totals are kept, and only the level score starts again from 0.
    ''' </summary>
    Private Sub RestartLevel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles RestartLevel.Click
        LevelFailedGrid.Visibility = Windows.Visibility.Hidden
        StartNewLevel()
        ClearTargetDents()

    End Sub
    ''' <summary>
    ''' Same retry for the level 3 failure grid, again keeping the totals carried in from levels 1
    ''' and 2.
    ''' </summary>
    Private Sub RestartLevel3Btn_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles RestartLevel3Btn.Click
        Level3FailedGrid.Visibility = Windows.Visibility.Hidden
        StartNewLevel()
        ClearTargetDents()
    End Sub
    ''' <summary>
    ''' Restarts a level still in progress. Both timers stop first, and StartNewLevel starts them
    ''' again with the countdown back at 40.
    ''' </summary>
    Private Sub RestartLevelBtn_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles RestartLevelBtn.Click
        TargetsTimer.Stop()
        SecondsTimer.Stop()
        StartNewLevel()
        ClearTargetDents()
    End Sub
    ''' <summary>
    ''' Only clickable while a level runs, because DisableSomeControls disables it at the end of
    ''' each level. It resets the carried totals, capacity and level before starting level 1 again.
    ''' </summary>
    Private Sub RestartGameBtn_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles RestartGameBtn.Click
        FinalSevens = 0
        FinalEights = 0
        FinalNines = 0
        FinalTens = 0
        FinalTotal = 0
        ActualTotalPoints = 0
        MagCapacity = 10
        Level = 1
        LevelTxtBlock.Text = "1"
        StartNewLevel()
        ClearTargetDents()
    End Sub
    ''' <summary>
    ''' Same full reset as RestartGameBtn, but from the champion screen, which it also hides.
    ''' </summary>
    Private Sub RestartChampBtn_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles RestartChampBtn.Click
        FinalSevens = 0
        FinalEights = 0
        FinalNines = 0
        FinalTens = 0
        FinalTotal = 0
        ActualTotalPoints = 0
        ChampGrid.Visibility = Windows.Visibility.Hidden
        MagCapacity = 10
        Level = 1
        LevelTxtBlock.Text = "1"
        StartNewLevel()
        ClearTargetDents()
    End Sub

#End Region

#Region "Targets and Seconds timers (Ticking events)"

    ''' <summary>
    ''' Every 3 seconds one target plays its storyboard, so a 40-second level raises about 13
    ''' targets.
    ''' </summary>
    Private Sub TargetsTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowTarget()
    End Sub

    Private Sub SecondsTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The text counts 40 down to 0, one number a second, and the tick that shows 0 ends the
        ' level 40 seconds after its start.
        seconds -= 1
        SecTextBlck.Text = seconds.ToString
        If seconds = 0 Then
            TargetsTimer.Stop()
            Me.SecondsTimer.Stop()
            ' The timers stop before scoring, so no target appears and no countdown continues
            ' behind the result grid.
            CheckPoints()
            seconds = 40
        End If
    End Sub

#End Region

#Region "Updating points - Marksmanship Points"

    ''' <summary>
    ''' Only 7, 8, 9 and 10 change anything; any other Points value is ignored. Hits of 7, 9 and 10
    ''' give TotalPoints 26.
    ''' </summary>
    Private Sub UpdatePoints(ByVal points As Integer)
        If ammo > 0 Then
            Select Case points
                Case 7
                    SevenPoints += 1
                    TotalPoints += 7
                    SevensTxtBlock.Text = SevenPoints.ToString
                    TotalPointsTxtBlck.Text = TotalPoints.ToString
                Case 8
                    EightPoints += 1
                    TotalPoints += 8
                    EightsTxtBlock.Text = EightPoints.ToString
                    TotalPointsTxtBlck.Text = TotalPoints.ToString
                Case 9
                    NinePoints += 1
                    TotalPoints += 9
                    NinesTxtBlock.Text = NinePoints.ToString
                    TotalPointsTxtBlck.Text = TotalPoints.ToString
                Case 10
                    TenPoints += 1
                    TotalPoints += 10
                    TensTxtBlock.Text = TenPoints.ToString
                    TotalPointsTxtBlck.Text = TotalPoints.ToString
            End Select
        End If
    End Sub

#End Region

#Region "Showing a new target"
    ''' <summary>
    ''' RandomNumber holds the last target shown so that the same target is not raised twice in a
    ''' row. It starts at 0, so the first pick is always accepted.
    ''' </summary>
    Dim RandomTarget As New Random
    Dim RandomNumber As Integer
    Private Sub ShowTarget()
        ' Random.Next excludes its upper bound, so NewNumber is 1, 2, 3 or 4, one for each target.
        Dim NewNumber As Integer = RandomTarget.Next(1, 5)

        If NewNumber <> RandomNumber Then
            RandomNumber = NewNumber

            Select Case RandomNumber
                Case 1
                    Target_1.PlayStoryboard()
                Case 2
                    Target_2.PlayStoryboard()
                Case 3
                    Target_3.PlayStoryboard()
                Case 4
                    Target_4.PlayStoryboard()
            End Select
        Else
            ' A repeat of the last target draws again through recursion. Each draw differs with
            ' chance 3 in 4, so repeats are short.
            ShowTarget()
        End If
    End Sub

#End Region

#Region "Checking points methods without any real complications"

    ''' <summary>
    ''' Thresholds apply to the level score alone: 450 for level 1, 550 for level 2 and 600 for
    ''' level 3. Exactly one branch matches the current Level, and level 2 shares the level 1 fail
    ''' grid.
    ''' </summary>
    Private Sub CheckPoints()
        'Checking points for Level 1
        If Level = 1 And TotalPoints >= 450 Then
            Level_2_Grid.Visibility = Windows.Visibility.Visible
            DisableSomeControls()
        ElseIf Level = 1 And TotalPoints < 450 Then
            LevelFailedGrid.Visibility = Windows.Visibility.Visible
            DisableSomeControls()
        End If

        'Checking points for Level 2
        If Level = 2 And TotalPoints >= 550 Then
            Level_3_Grid.Visibility = Windows.Visibility.Visible
            DisableSomeControls()
        ElseIf Level = 2 And TotalPoints < 550 Then
            LevelFailedGrid.Visibility = Windows.Visibility.Visible
            DisableSomeControls()
        End If

        'Checking points for Level 3
        If Level = 3 And TotalPoints >= 600 Then
            ' Passing level 3 adds its counts last, so the champion grid shows the sum over all
            ' three levels.
            FinalSevens = FinalSevens + SevenPoints
            FinalEights = FinalEights + EightPoints
            FinalNines = FinalNines + NinePoints
            FinalTens = FinalTens + TenPoints
            ActualTotalPoints = ActualTotalPoints + TotalPoints
            ChampGrid.Visibility = Windows.Visibility.Visible
            TotalScoreTxtBlck.Text = ActualTotalPoints.ToString
            TotalSevensTxtBlck.Text = FinalSevens.ToString
            TotalEightsTxtBlck.Text = FinalEights.ToString
            TotalNinesTxtBlck.Text = FinalNines.ToString
            TotalTensTxtBlck.Text = FinalTens.ToString
            DisableSomeControls()
        ElseIf Level = 3 And TotalPoints < 600 Then
            Level3FailedGrid.Visibility = Windows.Visibility.Visible
            DisableSomeControls()
        End If

    End Sub

#End Region

#Region "Disabling some controls"
    ''' <summary>
    ''' Disables firing and both restart buttons while a result grid is shown; StartNewLevel enables
    ''' them again.
    ''' </summary>
    Private Sub DisableSomeControls()
        JungleCanvas.IsEnabled = False
        RestartGameBtn.IsEnabled = False
        RestartLevelBtn.IsEnabled = False
    End Sub
#End Region

#Region "Starting a new level - Basically setting defaults"
    ''' <summary>
    ''' Resets the per-level counts, labels and countdown, enables the canvas and targets, and
    ''' rebuilds the magazine from MagCapacity before starting both timers.
    ''' </summary>
    Private Sub StartNewLevel()
        TotalPoints = 0
        SevenPoints = 0
        EightPoints = 0
        NinePoints = 0
        TenPoints = 0
        SevensTxtBlock.Text = "0"
        EightsTxtBlock.Text = "0"
        NinesTxtBlock.Text = "0"
        TensTxtBlock.Text = "0"
        TotalPointsTxtBlck.Text = "0"
        SecTextBlck.Text = "40"
        seconds = 40
        JungleCanvas.IsEnabled = True
        RestartGameBtn.IsEnabled = True
        RestartLevelBtn.IsEnabled = True
        Target_1.IsEnabled = True
        Target_2.IsEnabled = True
        Target_3.IsEnabled = True
        Target_4.IsEnabled = True
        ' Rounds left over from the previous level are removed first, so the icon count equals the
        ' new ammo.
        If (Me.RoundsStack.Children.Count > 0) Then
            RoundsStack.Children.Clear()
        End If
        ' A full magazine is in, so an eject left from the last level does not carry over.
        IsMagEjected = False
        ammo = MagCapacity
        For i As Integer = ammo To 1 Step -1
            Dim NewRnd As New GlockRound
            RoundsStack.Children.Add(NewRnd)
        Next

        ' The timers start last, after all state is ready, so the first tick sees a full magazine.
        TargetsTimer.Start()
        Me.SecondsTimer.Start()

    End Sub
#End Region

#Region "Clearing targets dent"
    ''' <summary>
    ''' Hides every Dent hit mark inside each target's canvas. The marks are collapsed, not removed,
    ''' so the canvases keep their children.
    ''' </summary>
    Private Sub ClearTargetDents()
        For Each _ele As UIElement In Target_1.TargetCanvas.Children
            If TypeOf _ele Is Dent Then
                _ele.Visibility = Windows.Visibility.Collapsed
            End If
        Next
        For Each _ele1 As UIElement In Target_2.TargetCanvas.Children
            If TypeOf _ele1 Is Dent Then
                _ele1.Visibility = Windows.Visibility.Collapsed
            End If
        Next
        For Each _ele2 As UIElement In Target_3.TargetCanvas.Children
            If TypeOf _ele2 Is Dent Then
                _ele2.Visibility = Windows.Visibility.Collapsed
            End If
        Next
        For Each _ele3 As UIElement In Target_4.TargetCanvas.Children
            If TypeOf _ele3 Is Dent Then
                _ele3.Visibility = Windows.Visibility.Collapsed
            End If
        Next
    End Sub

#End Region

#Region "Basic Window Controls - Minimize, Maximize, Close"
    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles CloseButton.Click
        Close()
    End Sub
    Private Sub MinimizeButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MinimizeButton.Click
        WindowState = Windows.WindowState.Minimized
    End Sub
#End Region

#Region "Dragging the window around"

    ''' <summary>
    ''' WPF's DragMove only works while the left button is down, so it runs from this handler to let
    ''' either title rectangle move the window.
    ''' </summary>
    Private Sub TitleShineRct_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles TitleShineRct.MouseLeftButtonDown
        Me.DragMove()
    End Sub

    Private Sub TitleRct_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles TitleRct.MouseLeftButtonDown
        Me.DragMove()
    End Sub

#End Region

End Class

End Namespace
