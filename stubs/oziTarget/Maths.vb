' Stands in for the host program's arithmetic helpers: colour conversion for the map, metres to
' feet, degrees to radians and reciprocal bearings.

Namespace oziTarget

    Public Module Maths

        ''' <summary>
        ''' A .NET ARGB colour as a Win32 colour: red in the low byte, then green, then blue; alpha
        ''' is dropped. For example, opaque red &amp;HFFFF0000 gives &amp;HFF (255).
        ''' </summary>
        Public Function ColourToRGB(argb As Integer) As Integer
            Dim red As Integer = (argb >> 16) And &HFF
            Dim green As Integer = (argb >> 8) And &HFF
            Dim blue As Integer = argb And &HFF
            Return red Or (green << 8) Or (blue << 16)
        End Function

        ''' <summary>Metres to feet.</summary>
        Public Function m2f(metres As Double) As Double
            Return metres / 0.3048
        End Function

        Public Function degtorad(deg As Double) As Double
            Return deg * Math.PI / 180.0
        End Function

        ''' <summary>The reciprocal of a bearing, from 0 up to (not including) 360.</summary>
        Public Function calcRecip(bearing As Double) As Double
            Dim r As Double = (bearing + 180.0) Mod 360.0
            If r < 0 Then r += 360.0
            Return r
        End Function

    End Module

End Namespace
