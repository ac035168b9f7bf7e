' Keeps one .plt track file per team member in appData, named by EncodeID(PID, PC). SetFiles
' rewrites a file with a fresh header from LocalPrepPlot when forced, when it is missing, when it
' was last written before ignoreBefore, or when its first line is not the expected header.
' Updatefiles replaces only the fifth header line, so width, colour and name changes apply without
' losing recorded points.
Imports System.IO

Imports oziTarget

Partial Public Class TrackingFrm
    ''' <summary>
    ''' forceNew resets every row's file, including rows not marked retrieve.
    ''' </summary>
    Private Sub SetFiles(Optional ByVal forceNew As Boolean = False)

        Dim dir As String
        Dim fileI As System.DateTime

        If forceNew Then
            For Each item As DS1.teamDTRow In Plist
                dir = appData & common.EncodeID(item.PID, item.PC) & ".plt"
                LocalPrepPlot(item.pilot, item.width, ColourToRGB(item.colour))
                Using sw As New StreamWriter(dir, False)
                    sw.Write(Lplotstr)
                End Using
            Next
            Exit Sub
        End If

        For Each item As DS1.teamDTRow In Plist
            If Not item.retrieve Then Continue For
            dir = appData & common.EncodeID(item.PID, item.PC) & ".plt"

            If System.IO.File.Exists(dir) Then
                fileI = System.IO.File.GetLastWriteTimeUtc(dir)

                ' With IgnoreHours at 12, a file last written 20 hours ago is reset, so old points
                ' are dropped.
                If fileI < ignoreBefore Then
                    LocalPrepPlot(item.pilot, item.width, ColourToRGB(item.colour))
                    Using sw As New StreamWriter(dir, False)
                        sw.Write(Lplotstr)
                    End Using
                    Continue For
                End If


                Dim line1 As String
                Using odrs As New StreamReader(dir)
                    line1 = odrs.ReadLine
                End Using

                If Not line1 = "OziExplorer Track Point File Version 2.0" Then
                    LocalPrepPlot(item.pilot, item.width, ColourToRGB(item.colour))
                    Using sw As New StreamWriter(dir, False)
                        sw.Write(Lplotstr)
                    End Using
                End If

            Else
                LocalPrepPlot(item.pilot, item.width, ColourToRGB(item.colour))
                Using sw As New StreamWriter(dir, False)
                    sw.Write(Lplotstr)
                End Using
                Continue For
            End If

        Next
    End Sub

    ''' <summary>
    ''' Sets paused so the timers skip while headers are rewritten; the Finally sets paused to False
    ''' on exit whatever it was before.
    ''' </summary>
    Private Sub Updatefiles() 'update the plt file header with width colour and pilot ID

        paused = True
        Dim dir As String

        Try
            For Each item As DS1.teamDTRow In Plist
                dir = appData & common.EncodeID(item.PID, item.PC) & ".plt"
                If Not System.IO.File.Exists(dir) Then
                    LocalPrepPlot(item.pilot, item.width, ColourToRGB(item.colour))
                    Using sw As New StreamWriter(dir, False)
                        sw.Write(Lplotstr)
                    End Using
                    Continue For
                End If
                Try
                    Dim lines As String() = System.IO.File.ReadAllLines(dir)
                    ' A file with fewer than five lines has no complete header and is rebuilt from
                    ' scratch.
                    If lines.Length < 5 Then
                        LocalPrepPlot(item.pilot, item.width, ColourToRGB(item.colour))
                        Using sw As New StreamWriter(dir, False)
                            sw.Write(Lplotstr)
                        End Using
                        Continue For
                    End If

                    ' lines(4) is the fifth line, rebuilt as "0,width,colour,pilot,0" with the
                    ' colour as its RGB value.
                    lines(4) = "0," & item.width & "," & ColourToRGB(item.colour) & "," & item.pilot & ",0"
                    System.IO.File.WriteAllLines(dir, lines)
                Catch ex As Exception
                End Try
            Next
        Finally
            paused = False
        End Try
    End Sub
End Class
