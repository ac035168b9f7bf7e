' Stands in for the outside colour helper library (OTGeo) that picks a readable text colour.

Namespace OTGeo

    Public Class Geo

        ''' <summary>
        ''' Black on light colours, white on dark ones, by perceived brightness
        ''' (0.299 R + 0.587 G + 0.114 B against the middle of 0..255).
        ''' </summary>
        Public Shared Function GetContrastingColor(c As Color) As Color
            Dim brightness As Double = 0.299 * c.R + 0.587 * c.G + 0.114 * c.B
            If brightness >= 128 Then Return Color.Black
            Return Color.White
        End Function

    End Class

End Namespace
