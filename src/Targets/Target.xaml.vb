' Marks where the target is clicked and records the score. Each zone's left-button handler calls
' HitTarget to drop a Dent at the click point, then overwrites Points with that zone's score, so
' Points holds only the latest hit. PlayStoryboard starts the TargetStoryboard animation.
Imports System.Windows.Controls
Imports System.Windows.Media.Animation

Namespace Targets
Partial Public Class Target

    ''' <summary>
    ''' Score of the latest hit, 7 (green) to 10 (red), or 0 for the board outside the rings.
    ''' </summary>
    Public Points As Integer

    ''' <summary>
    ''' Both coordinates are taken relative to TargetCanvas, so a dent lands where the click was.
    ''' For example, a click at (40, 25) puts the Dent's top-left corner at left 40, top 25.
    ''' </summary>
    Private Sub HitTarget(ByVal e As System.Windows.Input.MouseButtonEventArgs)
        Dim MouseXPosition As Double = e.GetPosition(TargetCanvas).X
        Dim MouseYPosition As Double = e.GetPosition(TargetCanvas).Y

        Dim TargetHit As New Dent

        Canvas.SetLeft(TargetHit, MouseXPosition)
        Canvas.SetTop(TargetHit, MouseYPosition)

        ' Each call adds a new Dent, and nothing in this class removes them, so the marks build
        ' up.
        TargetCanvas.Children.Add(TargetHit)
    End Sub

    ''' <summary>
    ''' A hit on the board outside the rings scores nothing.
    ''' </summary>
    Private Sub MainArea_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles MainArea.MouseLeftButtonDown
        HitTarget(e)
        Points = 0
    End Sub

    Private Sub GreenZone_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles GreenZone.MouseLeftButtonDown
        HitTarget(e)
        Points = 7
    End Sub

    Private Sub BlueZone_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles BlueZone.MouseLeftButtonDown
        HitTarget(e)
        Points = 8
    End Sub

    Private Sub YellowZone_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles YellowZone.MouseLeftButtonDown
        HitTarget(e)
        Points = 9
    End Sub

    Private Sub RedZone_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles RedZone.MouseLeftButtonDown
        HitTarget(e)
        Points = 10
    End Sub

    Public Sub PlayStoryboard()
        ' The resource is looked up by its key, and Begin(Me) runs the animations against this
        ' control.
        Dim TargetStoryboard As Storyboard = Resources("TargetStoryboard")
        TargetStoryboard.Begin(Me)
    End Sub
End Class
End Namespace
