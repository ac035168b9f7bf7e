''' <summary>
''' A tool window beside TrackingFrm (settings, winds). TrackingFrm moves its panels into it and
''' handles its closing, showing and moving itself.
''' </summary>
Public Class TrackingSatelliteFrm
    Inherits Form

    Public Sub New(owner As TrackingFrm, title As String)
        Me.Owner = owner
        Me.Text = title
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.Manual
        Me.Font = owner.Font
    End Sub

    ' Mono raises LocationChanged when the window is first shown although it has not moved; only
    ' a real move reaches TrackingFrm, which would otherwise move the main window after it.
    Private shownLocation As Point
    Protected Overrides Sub OnLocationChanged(e As EventArgs)
        If Location = shownLocation Then Return
        shownLocation = Location
        MyBase.OnLocationChanged(e)
    End Sub

End Class
