''' <summary>
''' The settings window. TrackingFrm moves its settings, stream and data panels into it and
''' handles its closing, showing and moving itself.
''' </summary>
Public Class TrackingSettingsFrm
    Inherits Form

    Public Sub New(owner As TrackingFrm)
        Me.Owner = owner
        Me.Text = "Tracking - Settings"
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
