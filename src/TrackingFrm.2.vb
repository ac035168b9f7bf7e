Partial Public Class TrackingFrm
    Inherits System.Windows.Forms.Form

End Class
