Imports Tracking

Public Class HostTests
    Inherits PluginTest

    <Fact>
    Public Sub HostOpensTheTrackingWindowAgainAfterItWasClosed()
        ' Picks the single plugin whose metadata name is Tracking from those loaded out of the
        ' folder holding the Tracking assembly; Single fails the test if none or several match.
        Dim plugin = oziTarget.HostProgram.LoadPlugins(Path.GetDirectoryName(GetType(TrackingExt).Assembly.Location)).Single(Function(p) CStr(p.Metadata("MyName")) = "Tracking")

        Assert.Equal("Tracking", plugin.Value.MyMethod(""))
        Dim first = TrackingExt.lrfrm
        Assert.True(first.Visible)
        first.Close()
        Pump(Function() first.IsDisposed, 2000)

        plugin.Value.MyMethod("")
        ' A closed and disposed window is never reused: the second call builds a fresh form and
        ' shows it.
        Assert.NotSame(first, TrackingExt.lrfrm)
        Assert.True(TrackingExt.lrfrm.Visible)
        Form = TrackingExt.lrfrm
    End Sub

End Class
