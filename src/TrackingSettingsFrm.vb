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

End Class
