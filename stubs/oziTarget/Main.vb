' Stands in for the host program's shared state: the plug-in interface, the host's folders and
' tracking ID, its open-window list, its wind tables and its display units with their conversions.
Imports System.IO

Namespace oziTarget

    Public Module Main

        ''' <summary>
        ''' What a plug-in exports; the host calls MyMethod when its button is clicked.
        ''' </summary>
        Public Interface IMethod
            Function MyMethod(input As String) As String
        End Interface

        Private _appData As String

        ''' <summary>
        ''' The host's data folder, always ending in a directory separator. By default a folder
        ''' under the user's application data folder; either way it is created when first used.
        ''' </summary>
        Public Property appData As String
            Get
                If _appData Is Nothing Then
                    _appData = PrepareFolder(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "oziTarget"))
                End If
                Return _appData
            End Get
            Set(value As String)
                _appData = PrepareFolder(value)
            End Set
        End Property

        ''' <summary>The folder's full path with a closing separator; the folder is created if missing.</summary>
        Private Function PrepareFolder(folder As String) As String
            folder = Path.GetFullPath(folder)
            If Not folder.EndsWith(Path.DirectorySeparatorChar) Then folder &= Path.DirectorySeparatorChar
            Directory.CreateDirectory(folder)
            Return folder
        End Function

        ''' <summary>True when the map program is there to draw on (the stand-in always is).</summary>
        Public OEfound As Boolean = True

        ''' <summary>This PC's tracking ID.</summary>
        Public OTL_Id As String = "TEST01"

        Public T43 As New OziDotNet.Track(43)
        Public T44 As New OziDotNet.Track(44)

        ''' <summary>The host's open windows, keyed by name.</summary>
        Public hsh As New Hashtable

        Private ReadOnly windSet As New windreader
        Public wr As windreader.wRDataTable = windSet.wR
        Public wrs As windreader.wRsDataTable = windSet.wRs

        Public _list As New List(Of Control)

        ''' <summary>The last position the host worked with, in WGS 84 degrees.</summary>
        Public _wgsLat As Double
        Public _wgsLon As Double

        Public _windColumnorder As String = "ALT-DIR-SPD"

        ''' <summary>The primary screen's width.</summary>
        Public ReadOnly Property winW As Integer
            Get
                Return Screen.PrimaryScreen.Bounds.Width
            End Get
        End Property

        ''' <summary>The primary screen's height.</summary>
        Public ReadOnly Property winH As Integer
            Get
                Return Screen.PrimaryScreen.Bounds.Height
            End Get
        End Property

        ''' <summary>The host keeps a saved window position as it is.</summary>
        Public Function reposition(p As Point) As Point
            Return p
        End Function

        ' The host's display units.
        Public _AltUnits As String = "Feet"       ' or "Metres"
        Public _SpeedUnits As String = "km/h"     ' or "mph", "knots"
        Public _DTGUnits As String = "Km"         ' or "Nm"
        Public _magTrue As String = "True"        ' or "Magnetic"

        ''' <summary>Magnetic variation in degrees, east positive.</summary>
        Public magVariation As Double = 0

        ''' <summary>An altitude in metres, in _AltUnits.</summary>
        Public Function displayAltitude(metres As Double) As Double
            If _AltUnits = "Metres" Then Return metres
            Return Maths.m2f(metres)
        End Function

        ''' <summary>A speed in km/h, in _SpeedUnits.</summary>
        Public Function speedConv(kmh As Double) As Double
            Select Case _SpeedUnits
                Case "mph"
                    Return kmh / 1.609344
                Case "knots"
                    Return kmh / 1.852
                Case Else
                    Return kmh
            End Select
        End Function

        ''' <summary>
        ''' A distance in metres, in the unit it is shown in: nautical miles when _DTGUnits is "Nm",
        ''' otherwise kilometres above 10000 m and metres up to that. Miles and kilometres keep two
        ''' decimals, metres none. For example, 12345 gives 12.35 (Km) and 950.4 gives 950 (m).
        ''' </summary>
        Public Function Dtg(metres As Double) As Double
            If _DTGUnits = "Nm" Then Return Math.Round(metres / 1852, 2)
            If metres > 10000 Then Return Math.Round(metres / 1000, 2)
            Return Math.Round(metres)
        End Function

    End Module

End Namespace
