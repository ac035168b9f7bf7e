' Stands in for the map program's API: track slots, point files, map centring, waypoints and grid
' conversion. Nothing is drawn; each call writes one line "map: <call> <arguments>" to the console
' so a run shows what would be drawn. Calls return 0 for success and -1 for failure.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices

Namespace oziTarget

    Public Module OziDotNet

        ''' <summary>A track slot of the map (for example 43 or 44) and what it holds.</summary>
        Public Class Track
            Public ReadOnly Number As Integer
            Friend Visible As Boolean
            Friend Width As Integer = 1
            Friend Colour As Integer
            Friend FileName As String = ""
            Friend PointCount As Integer

            Public Sub New(number As Integer)
                Me.Number = number
            End Sub

            Public Overrides Function ToString() As String
                Return Number.ToString(CultureInfo.InvariantCulture)
            End Function
        End Class

        ''' <summary>A waypoint as oziCreateWP received it.</summary>
        Private Class Waypoint
            Public Name As String
            Public Values() As Object
        End Class

        Private ReadOnly waypoints As New List(Of Waypoint)
        Private ReadOnly pointFiles As New Dictionary(Of Integer, String)
        Private centreLat As Double
        Private centreLon As Double

        ' The grid of the stand-in map: spherical Mercator in metres on the WGS 84 sphere.
        Private Const GridName As String = "Mercator"
        Private Const EarthRadius As Double = 6378137.0
        Private gridNamePtr As IntPtr = IntPtr.Zero

        ''' <summary>Writes "map: " and the parts, numbers in the invariant culture, on one line.</summary>
        Private Sub Report(ParamArray parts() As Object)
            Dim words As New List(Of String)
            For Each part As Object In parts
                words.Add(Convert.ToString(part, CultureInfo.InvariantCulture))
            Next
            Console.WriteLine("map: " & String.Join(" ", words))
        End Sub

        '--- Tracks -------------------------------------------------------------------------------

        Public Function oziHideTrack(track As Track) As Integer
            Report("oziHideTrack", track)
            track.Visible = False
            Return 0
        End Function

        Public Function oziShowTrack(track As Track) As Integer
            Report("oziShowTrack", track)
            track.Visible = True
            Return 0
        End Function

        Public Function oziClearTrack(track As Track) As Integer
            Report("oziClearTrack", track)
            With track
                .FileName = ""
                .PointCount = 0
            End With
            Return 0
        End Function

        Public Function oziSetTrackWidth(track As Track, width As Integer) As Integer
            Report("oziSetTrackWidth", track, width)
            If width < 1 Then Return -1
            track.Width = width
            Return 0
        End Function

        ''' <summary>Sets the track's colour, a Win32 colour (red in the low byte).</summary>
        Public Function oziSetTrackColor(track As Track, colour As Integer) As Integer
            Report("oziSetTrackColor", track, colour)
            track.Colour = colour
            Return 0
        End Function

        ''' <summary>
        ''' Loads a track file into the slot. The file has a six-line header (the sixth line the
        ''' point count); each later line "lat,lon,..." is one point.
        ''' </summary>
        Public Function oziLoadTrackFile(track As Track, fileName As String) As Integer
            Report("oziLoadTrackFile", track, fileName)
            If Not File.Exists(fileName) Then Return -1
            Dim points As Integer = File.ReadAllLines(fileName).Skip(6).Count(Function(l) l.Contains(","))
            With track
                .FileName = fileName
                .PointCount = points
            End With
            Return 0
        End Function

        ''' <summary>Loads a point file into a numbered slot, replacing what that slot showed.</summary>
        Public Function oziLoadPTfile(slot As Integer, fileName As String) As Integer
            Report("oziLoadPTfile", slot, fileName)
            If Not File.Exists(fileName) Then Return -1
            pointFiles(slot) = fileName
            Return 0
        End Function

        Public Function oziCenterMapAtPosition(lat As Double, lon As Double) As Integer
            Report("oziCenterMapAtPosition", lat, lon)
            If Math.Abs(lat) > 90 OrElse Math.Abs(lon) > 180 Then Return -1
            centreLat = lat
            centreLon = lon
            Return 0
        End Function

        '--- Waypoints ----------------------------------------------------------------------------

        ''' <summary>The 1-based number of the first waypoint with this name, 0 when there is none.</summary>
        Public Function oziGetWpNumberFromName(name As String) As Integer
            Dim number As Integer = waypoints.FindIndex(Function(w) w.Name = name) + 1
            Report("oziGetWpNumberFromName", name, "->", number)
            Return number
        End Function

        Public Function oziDeleteWpByNumber(number As Integer) As Integer
            Report("oziDeleteWpByNumber", number)
            If number < 1 OrElse number > waypoints.Count Then Return -1
            waypoints.RemoveAt(number - 1)
            Return 0
        End Function

        ''' <summary>Deletes every waypoint with this name; -1 when there was none.</summary>
        Public Function oziDeleteWpByName(name As String) As Integer
            Report("oziDeleteWpByName", name)
            If waypoints.RemoveAll(Function(w) w.Name = name) = 0 Then Return -1
            Return 0
        End Function

        ''' <summary>
        ''' Adds a waypoint. The map keeps every value as given; the ones named here are those the
        ''' callers give a meaning (colours are Win32 colours).
        ''' </summary>
        Public Function oziCreateWP(name As String, opt2 As Integer, lat As Double, lon As Double, altitude As Double,
                                    opt6 As Double, opt7 As Integer, opt8 As Integer, opt9 As Integer,
                                    backColour As Integer, foreColour As Integer, opt12 As Integer,
                                    description As String, opt14 As Integer, opt15 As Integer, opt16 As Integer) As Integer
            Report("oziCreateWP", name, lat, lon, altitude, description)
            If String.IsNullOrEmpty(name) OrElse Math.Abs(lat) > 90 OrElse Math.Abs(lon) > 180 Then Return -1
            waypoints.Add(New Waypoint With {
                .Name = name,
                .Values = New Object() {name, opt2, lat, lon, altitude, opt6, opt7, opt8, opt9,
                                        backColour, foreColour, opt12, description, opt14, opt15, opt16}})
            Return 0
        End Function

        ''' <summary>
        ''' Writes the waypoints to a file: four header lines, then one line per waypoint: its number
        ''' followed by the sixteen values given to oziCreateWP, comma separated (so the name is the
        ''' second field). A value holding a comma or a quote is quoted.
        ''' </summary>
        Public Function oziSaveWPfile(fileName As String) As Integer
            Report("oziSaveWPfile", fileName, "(" & waypoints.Count & " waypoints)")
            Using writer As New StreamWriter(fileName, False)
                writer.WriteLine("Waypoint File Version 1.1")
                writer.WriteLine("WGS 84")
                writer.WriteLine("Reserved 2")
                writer.WriteLine("Reserved 3")
                For i As Integer = 0 To waypoints.Count - 1
                    Dim fields As New List(Of String) From {(i + 1).ToString(CultureInfo.InvariantCulture)}
                    For Each v As Object In waypoints(i).Values
                        fields.Add(CsvField(v))
                    Next
                    writer.WriteLine(String.Join(",", fields))
                Next
            End Using
            Return 0
        End Function

        Private Function CsvField(value As Object) As String
            Dim text As String = Convert.ToString(value, CultureInfo.InvariantCulture)
            If text.Contains(",") OrElse text.Contains("""") Then
                text = """" & text.Replace("""", """""") & """"
            End If
            Return text
        End Function

        '--- Grid conversion ----------------------------------------------------------------------

        ''' <summary>
        ''' WGS 84 to the map's grid (gridType 1: spherical Mercator, metres). The grid's zone name
        ''' comes back in gridZone as a pointer to an ANSI string that stays valid for the run. The
        ''' datum must be "" or "WGS 84". The seven reserved values are not used.
        ''' </summary>
        Public Function oziConvertLL2Grid(gridType As Integer, lat As Double, lon As Double, datum As String,
                                          ByRef gridZone As IntPtr, ByRef easting As Double, ByRef northing As Double,
                                          reserved1 As Double, reserved2 As Double, reserved3 As Double, reserved4 As Double,
                                          reserved5 As Double, reserved6 As Double, reserved7 As Double) As Integer
            If gridType <> 1 OrElse Not IsWgs84(datum) OrElse Math.Abs(lat) >= 90 Then
                Report("oziConvertLL2Grid", gridType, lat, lon, datum, "-> refused")
                Return -1
            End If
            If gridNamePtr = IntPtr.Zero Then gridNamePtr = Marshal.StringToHGlobalAnsi(GridName)
            gridZone = gridNamePtr
            easting = EarthRadius * Maths.degtorad(lon)
            northing = EarthRadius * Math.Log(Math.Tan(Math.PI / 4 + Maths.degtorad(lat) / 2))
            Report("oziConvertLL2Grid", lat, lon, "->", GridName, easting, northing)
            Return 0
        End Function

        ''' <summary>
        ''' The map's grid back to WGS 84: the inverse of oziConvertLL2Grid for the zone it named.
        ''' Northings are signed, so the hemisphere ("N" or "S") is not needed. The datum must be
        ''' "" or "WGS 84". The seven reserved values are not used.
        ''' </summary>
        Public Function oziConvertGrid2LL(gridType As Integer, gridZone As String, hemisphere As String,
                                          easting As Double, northing As Double, datum As String,
                                          ByRef lat As Double, ByRef lon As Double,
                                          reserved1 As Double, reserved2 As Double, reserved3 As Double, reserved4 As Double,
                                          reserved5 As Double, reserved6 As Double, reserved7 As Double) As Integer
            If gridType <> 1 OrElse gridZone <> GridName OrElse Not IsWgs84(datum) Then
                Report("oziConvertGrid2LL", gridType, gridZone, easting, northing, datum, "-> refused")
                Return -1
            End If
            lon = easting / EarthRadius * 180.0 / Math.PI
            lat = (2 * Math.Atan(Math.Exp(northing / EarthRadius)) - Math.PI / 2) * 180.0 / Math.PI
            Report("oziConvertGrid2LL", gridZone, easting, northing, "->", lat, lon)
            Return 0
        End Function

        Private Function IsWgs84(datum As String) As Boolean
            Return String.IsNullOrEmpty(datum) OrElse datum = "WGS 84"
        End Function

    End Module

End Namespace
