' Stands in for the host program's registration check for Live Tracking. The stand-in is never
' registered: ext2 is always False, whatever is set or passed.

Namespace oziTarget

    Public Module Registration

        ''' <summary>True when Live Tracking is registered and not expired; here always False.</summary>
        Public ReadOnly Property ext2 As Boolean
            Get
                Return False
            End Get
        End Property

    End Module

End Namespace
