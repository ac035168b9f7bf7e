''' <summary>
''' The settings window: TrackingFrm moves its settings, stream and data panels into it.
''' </summary>
Public Class TrackingSettingsFrm
    Inherits TrackingSatelliteFrm

    Public Sub New(owner As TrackingFrm)
        MyBase.New(owner, "Tracking - Settings")
    End Sub

End Class
