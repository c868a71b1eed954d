Namespace Targets

Public Class TargetViewTests

    ''' <summary>
    ''' A hit on a target scores through the one handler of Target.xaml.vb that takes it, so only the
    ''' board and the four rings, each on top of the one before, take clicks. The rod, the digits and
    ''' the centre mark let a click through to the ring beneath.
    ''' </summary>
    <Fact>
    Public Sub OnlyTheBoardAndTheRingsTakeClicks()
        Dim x As XNamespace = "http://schemas.microsoft.com/winfx/2006/xaml"
        Dim view = XDocument.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Target.xaml"))
        Dim clickable = From shape In view.Descendants()
                        Where shape.Name.LocalName = "Path" OrElse shape.Name.LocalName = "Rectangle"
                        Where Not shape.AncestorsAndSelf().Any(Function(element) CStr(element.Attribute("IsHitTestVisible")) = "False")
                        Select CStr(shape.Attribute(x + "Name"))
        Assert.Equal({"MainArea", "GreenZone", "BlueZone", "YellowZone", "RedZone"}, clickable)
    End Sub

End Class

End Namespace
