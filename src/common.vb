Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Pilot IDs as the team list, the server, the tracking table and the track files use them, and
''' the small conversions the form shares.
''' </summary>
Public Module common

    ''' <summary>
    ''' A PID as it is shown and compared: trimmed, inner white space removed, upper case. For
    ''' example, " pil 01 " gives "PIL01".
    ''' </summary>
    Public Function FormatPidForDisplay(pid As String) As String
        If pid Is Nothing Then Return ""
        Return Regex.Replace(pid, "\s", "").ToUpperInvariant()
    End Function

    Public Function PilotIdsMatch(a As String, b As String) As Boolean
        Dim pa = FormatPidForDisplay(a)
        Return pa <> "" AndAlso pa = FormatPidForDisplay(b)
    End Function

    ''' <summary>
    ''' The ID that is polled, stored in DT1's ID column and used as the track file's name. A PC's
    ''' ID carries the "PC-" mark, so it differs from a tracker's ID of the same text. Characters
    ''' that a file name cannot hold become "_". An empty PID gives "".
    ''' </summary>
    Public Function EncodeID(pid As String, pc As Boolean) As String
        Dim id As String = FormatPidForDisplay(pid)
        If id = "" Then Return ""
        For Each c As Char In Path.GetInvalidFileNameChars()
            id = id.Replace(c, "_"c)
        Next
        If pc Then id = "PC-" & id
        Return id
    End Function

    ''' <summary>
    ''' A DataView RowFilter that matches one value exactly: [column] = 'value', with quotes in the
    ''' value doubled.
    ''' </summary>
    Public Function DataViewFilterEquals(column As String, value As String) As String
        Return "[" & column & "] = '" & If(value, "").Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' A true bearing in the host's chosen reference: less the magnetic variation when the host
    ''' shows magnetic bearings, and always within 0 to 360.
    ''' </summary>
    Public Function MagOrTrue2(degrees As Double) As Double
        If oziTarget.Main._magTrue = "Magnetic" Then degrees -= oziTarget.Main.magVariation
        degrees = degrees Mod 360
        If degrees < 0 Then degrees += 360
        Return degrees
    End Function

End Module
