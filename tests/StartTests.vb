Namespace Targets

Public Class StartTests

    ''' <summary>
    ''' MainWindow_Loaded gives each of the four sounds to a SoundPlayer and loads it before the
    ''' window opens.
    ''' </summary>
    <Fact>
    Public Sub TheFourSoundsLoadFromMyResources()
        For Each sound In {My.Resources.Gunshot, My.Resources.Dry_Fire, My.Resources.Ejecting_Magazine, My.Resources.Pop_Clip_In}
            Assert.NotNull(sound)
            Dim player As New SoundPlayer
            player.Stream = sound
            player.Load()
            Assert.True(player.IsLoadCompleted)
        Next
    End Sub

End Class

End Namespace
