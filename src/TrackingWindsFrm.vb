''' <summary>
''' The winds window. TrackingFrm moves its winds box into it and handles its closing and moving
''' itself.
''' </summary>
Public Class TrackingWindsFrm
    Inherits Form

    Public Sub New(owner As TrackingFrm)
        Me.Owner = owner
        Me.Text = "Winds"
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.Manual
        Me.ClientSize = New Size(171, owner.ClientSize.Height)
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
