''' <summary>
''' The winds window: TrackingFrm moves its winds box into it.
''' </summary>
Public Class TrackingWindsFrm
    Inherits TrackingSatelliteFrm

    Public Sub New(owner As TrackingFrm)
        MyBase.New(owner, "Winds")
        Me.ClientSize = New Size(TrackingFrm.WindsWindowClientWidth, owner.ClientSize.Height)
    End Sub

End Class
