Imports System.Globalization
Imports System.IO

''' <summary>
''' Owns the on-disk XML/persistence layer for tracking session state.
''' Isolates corrupt-file recovery, atomic writes, and bounded stale-data
''' cleanup.
''' </summary>
Public Class TrackingPersistence

    ''' <summary>
    ''' File names are appended directly to the folder path, so appDataFolder must end with a
    ''' directory separator.
    ''' </summary>
    Private Const TeamListFile As String = "TeamList.xml"
    Private Const TrackingDataFile As String = "TrackingDS.xml"
    Private Const TrackingWindFile As String = "TrackingWR.xml"
    Private Const LastPilotFile As String = "LastPilot.xml"

    Private ReadOnly _appData As String

    Public Sub New(appDataFolder As String)
        _appData = appDataFolder
    End Sub

    ''' <summary>
    ''' Moves an unrecoverable XML file aside with a timestamp suffix so a
    ''' subsequent save does not silently overwrite the original evidence.
    ''' </summary>
    Public Shared Sub QuarantineBadPersistedFile(badPath As String)
        If String.IsNullOrEmpty(badPath) OrElse Not File.Exists(badPath) Then Return
        Try
            Dim directory = Path.GetDirectoryName(badPath)
            Dim baseName = Path.GetFileNameWithoutExtension(badPath)
            Dim extension = Path.GetExtension(badPath)
            Dim suffix = DateTime.UtcNow.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture)
            ' The quarantined copy keeps the full original name plus ".corrupt-" and a 14-digit
            ' UTC timestamp. A second quarantine of the same file within the same second collides.
            Dim quarantinePath = Path.Combine(directory, baseName & extension & ".corrupt-" & suffix)
            File.Move(badPath, quarantinePath)
        Catch ex As Exception
            ' If the move fails, the file is deleted instead so the next load does not hit the
            ' same unreadable data. Any failure of that delete is ignored.
            Try
                File.Delete(badPath)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Reads a DataTable from an XML file, handling corruption gracefully.
    ''' On failure it shows a warning and returns False.
    ''' </summary>
    Public Shared Function TryLoadDataTableXml(table As DataTable, path As String, userContext As String) As Boolean
        Try
            table.ReadXml(path)
            Return True
        Catch ex As Exception
            ' Unlike the other loaders, this one does not quarantine the file. The warning is
            ' shown modally.
            MessageBox.Show(userContext & " could not be loaded." & Environment.NewLine & ex.Message,
                "Tracking", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes XML to a .tmp file first, then replaces the target
    ''' so the original file is never truncated mid-write.
    ''' </summary>
    Public Shared Sub WriteXmlAtomically(writeAction As Action(Of String), targetPath As String)
        If String.IsNullOrEmpty(targetPath) Then Return

        Dim tempPath = targetPath & ".tmp"
        Try
            ' Removes a .tmp left behind by an earlier interrupted write.
            If File.Exists(tempPath) Then File.Delete(tempPath)

            writeAction(tempPath)

            If File.Exists(targetPath) Then
                ' File.Replace needs an existing target and File.Move fails if one exists, hence
                ' the branch. Passing Nothing keeps no backup copy.
                File.Replace(tempPath, targetPath, Nothing)
            Else
                File.Move(tempPath, targetPath)
            End If
        Catch ex As Exception
            Try
                ' On any failure the target is left as it was. The temp file is removed and the
                ' exception is rethrown to the caller.
                If File.Exists(tempPath) Then File.Delete(tempPath)
            Catch
            End Try
            Throw
        End Try
    End Sub

#Region "Load Operations"

    Public Structure TeamListLoadResult
        Public ReadOnly LoadedFromFile As Boolean

        Public Sub New(loadedFromFile As Boolean)
            Me.LoadedFromFile = loadedFromFile
        End Sub
    End Structure

    ''' <summary>
    ''' Loads the team list from its XML file, recovering from corruption by
    ''' quarantining the bad file and leaving the caller with an empty one-row
    ''' default.  Returns whether the file was successfully read.
    ''' </summary>
    Public Function LoadTeamList(plist As DS1.teamDTDataTable) As TeamListLoadResult
        Dim path = _appData & TeamListFile
        If Not File.Exists(path) Then
            ' On every path the table ends with at least one row.
            plist.Rows.Add()
            Return New TeamListLoadResult(False)
        End If

        Try
            plist.ReadXml(path)
            If plist.Rows.Count = 0 Then
                plist.Rows.Add()
            End If
            ' PIDs are normalised for display in memory only. The file keeps whatever form it was
            ' saved in.
            CompactTeamListPidsForDisplay(plist)
            Return New TeamListLoadResult(True)
        Catch ex As Exception
            QuarantineBadPersistedFile(path)
            ' Clears rows that a partial ReadXml may have added before the failure.
            plist.Clear()
            plist.Rows.Add()
            Return New TeamListLoadResult(False)
        End Try
    End Function

    Private Shared Sub CompactTeamListPidsForDisplay(plist As DS1.teamDTDataTable)
        For Each dr As DS1.teamDTRow In plist.Rows
            ' Fields of a deleted row cannot be read, so such rows are skipped.
            If dr.RowState = DataRowState.Deleted Then Continue For
            If String.IsNullOrWhiteSpace(dr.PID) Then Continue For
            dr.PID = common.FormatPidForDisplay(dr.PID)
        Next
    End Sub

    ''' <summary>
    ''' Formats the PID strings of an in-memory team list for display.
    ''' </summary>
    Public Sub CompactTeamListForDisplay(plist As DS1.teamDTDataTable)
        CompactTeamListPidsForDisplay(plist)
    End Sub

    ''' <summary>
    ''' Loads the tracking dataset from XML, recovering gracefully from a
    ''' corrupt file by clearing the dataset and quarantining the bad file.
    ''' </summary>
    Public Sub LoadTrackingDataSet(ds1 As DS1)
        Dim path = _appData & TrackingDataFile
        If Not File.Exists(path) Then Return
        Try
            ds1.ReadXml(path)
        Catch ex As Exception
            ' Discards anything partially merged before the read failed.
            ds1.Clear()
            QuarantineBadPersistedFile(path)
        End Try
    End Sub

    ''' <summary>
    ''' Loads windfinding history from XML, recovering gracefully on error.
    ''' </summary>
    Public Sub LoadTrackingWind(windreading As Windreading)
        Dim path = _appData & TrackingWindFile
        If Not File.Exists(path) Then Return
        Try
            windreading.ReadXml(path)
        Catch ex As Exception
            windreading.Clear()
            QuarantineBadPersistedFile(path)
        End Try
    End Sub

#End Region

#Region "Save Operations"

    ''' <summary>
    ''' Persists the team list XML atomically.
    ''' </summary>
    Public Sub SaveTeamList(plist As DS1.teamDTDataTable)
        WriteXmlAtomically(Sub(p) plist.WriteXml(p), _appData & TeamListFile)
    End Sub

    ''' <summary>
    ''' Persists the tracking DataSet and windfinding history XML atomically.
    ''' </summary>
    Public Sub SaveTrackingDataSets(ds1 As DS1, windreading As Windreading)
        WriteXmlAtomically(Sub(p) ds1.WriteXml(p), _appData & TrackingDataFile)
        ' Each file is replaced independently. If the wind write fails, the new track file stays
        ' beside the old wind file.
        WriteXmlAtomically(Sub(p) windreading.WriteXml(p), _appData & TrackingWindFile)
    End Sub

    ''' <summary>
    ''' Full save: teamlist (if non-empty) plus tracking data and wind files.
    ''' </summary>
    Public Sub SaveAll(plist As DS1.teamDTDataTable, ds1 As DS1, windreading As Windreading)
        Try
            ' An empty team list is not written, so an existing file is never replaced by one with
            ' no rows. Every save error is swallowed.
            If plist.Rows.Count > 0 Then SaveTeamList(plist)
            SaveTrackingDataSets(ds1, windreading)
        Catch ex As Exception
            ' Best effort; errors are ignored.
        End Try
    End Sub

#End Region

#Region "Stale data cleanup"

    Public Structure LastPilotSelection
        Public ReadOnly PID As String
        Public ReadOnly Name As String
        Public ReadOnly IsSet As Boolean

        Public Sub New(pid As String, name As String)
            Me.PID = pid
            Me.Name = name
            ' A selection counts as set when either the PID or the name is non-empty.
            Me.IsSet = Not String.IsNullOrEmpty(pid) OrElse Not String.IsNullOrEmpty(name)
        End Sub
    End Structure

    ''' <summary>
    ''' Persists the last pilot selection to XML atomically.
    ''' </summary>
    Public Sub SaveLastPilot(pid As String, pilotName As String)
        ' With nothing to record, the previously saved file is left untouched.
        If String.IsNullOrEmpty(pid) AndAlso String.IsNullOrEmpty(pilotName) Then Return
        Dim path = _appData & LastPilotFile
        Try
            WriteXmlAtomically(
                Sub(tempPath)
                    Using writer As New StreamWriter(tempPath, False)
                        writer.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
                        ' The XML is written by hand. Both values are escaped, and a null value is
                        ' written as an empty attribute.
                        writer.Write("<LastPilot PID=""" & EscapeXmlAttribute(pid) & """ Name=""" & EscapeXmlAttribute(pilotName) & """ />")
                    End Using
                End Sub,
                path)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the last pilot selection from XML, recovering gracefully.
    ''' </summary>
    Public Function LoadLastPilot() As LastPilotSelection
        Dim path = _appData & LastPilotFile
        If Not File.Exists(path) Then Return New LastPilotSelection(Nothing, Nothing)

        Try
            Dim doc As New System.Xml.XmlDocument()
            ' Loading does not fetch any external resource or DTD the file might reference.
            doc.XmlResolver = Nothing
            doc.Load(path)
            Dim root = doc.DocumentElement
            ' A well-formed file with a different root yields an unset selection and is not
            ' quarantined.
            If root Is Nothing OrElse root.Name <> "LastPilot" Then
                Return New LastPilotSelection(Nothing, Nothing)
            End If
            Dim pid = root.GetAttribute("PID")
            Dim pilotName = root.GetAttribute("Name")
            ' The PID is formatted the same way as team-list PIDs so the two compare alike.
            Return New LastPilotSelection(common.FormatPidForDisplay(pid), pilotName)
        Catch ex As Exception
            QuarantineBadPersistedFile(path)
            Return New LastPilotSelection(Nothing, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Infers the most recently used pilot by scanning track-cache files.
    ''' Returns the PID and team-list Pilot name of the file with the latest
    ''' write timestamp, or an unset selection when no track file exists.
    ''' </summary>
    Public Function InferLastPilotFromTrackFiles(plist As DS1.teamDTDataTable) As LastPilotSelection
        Dim bestTime As DateTime = DateTime.MinValue
        Dim bestPID As String = Nothing
        Dim bestName As String = Nothing

        For Each dr As DS1.teamDTRow In plist.Rows
            If dr.RowState = DataRowState.Deleted Then Continue For

            ' Only rows whose track file (EncodeID of PID and PC plus ".plt") exists are
            ' considered.
            Dim flightId = common.EncodeID(dr.PID, dr.PC)
            Dim filePath = _appData & flightId & ".plt"
            If File.Exists(filePath) Then
                Dim writeTime = File.GetLastWriteTimeUtc(filePath)
                ' Strict comparison, so on equal write times the earlier row in the table wins.
                If writeTime > bestTime Then
                    bestTime = writeTime
                    bestPID = dr.PID
                    bestName = dr.pilot
                End If
            End If
        Next

        If String.IsNullOrEmpty(bestPID) AndAlso String.IsNullOrEmpty(bestName) Then
            Return New LastPilotSelection(Nothing, Nothing)
        End If

        Return New LastPilotSelection(bestPID, bestName)
    End Function

    Private Shared Function EscapeXmlAttribute(value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
    End Function

    ''' <summary>
    ''' Removes track rows whose timestamp predates
    ''' <paramref name="ignoreBefore"/> and windfinding rows whose altitude no
    ''' remaining track row references, keeping the tables bounded in size.
    ''' </summary>
    Public Function CleanupStaleData(trackTable As DS1.DT1DataTable,
                                      windTable As DataTable,
                                      ignoreBefore As DateTime) As Boolean
        Dim trackRowsRemoved = CleanupStaleTrackRows(trackTable, ignoreBefore)
        ' Tracks are pruned first so that winds referenced only by removed tracks are dropped too.
        CleanupStaleFlightWinds(trackTable, windTable)
        Return trackRowsRemoved
    End Function

    Private Shared Function CleanupStaleTrackRows(trackTable As DS1.DT1DataTable,
                                                   ignoreBefore As DateTime) As Boolean
        If trackTable.Rows.Count = 0 Then Return False

        Dim removedAny As Boolean = False
        ' Iterates backwards because deleting a newly added row removes it from the collection
        ' immediately.
        For i = trackTable.Rows.Count - 1 To 0 Step -1
            Dim row As DataRow = trackTable.Rows(i)
            If row.RowState = DataRowState.Deleted Then Continue For

            Dim timeStamp As String = row.Item("TS").ToString()
            Dim ts As DateTime
            ' Rows with an empty or unparseable TS are always kept.
            If Not String.IsNullOrEmpty(timeStamp) AndAlso
               DateTime.TryParse(timeStamp,
                                 CultureInfo.InvariantCulture,
                                 DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal,
                                 ts) Then
                If ts < ignoreBefore Then
                    row.Delete()
                    removedAny = True
                End If
            End If
        Next

        ' Commits the deletions. It also marks every remaining row Unchanged, which drops any
        ' pending change state in the table.
        trackTable.AcceptChanges()
        Return removedAny
    End Function

    Private Shared Sub CleanupStaleFlightWinds(trackTable As DS1.DT1DataTable,
                                                windTable As DataTable)
        ' Keys are compared as exact strings, so "1000" and "1000.0" do not match.
        Dim activeAltitudeKeys As New HashSet(Of String)(System.StringComparer.Ordinal)

        For Each row As DataRow In trackTable.Rows
            If row.RowState <> DataRowState.Deleted AndAlso Not IsDBNull(row.Item("fwalt")) Then
                Dim altitudeKey As String = row.Item("fwalt").ToString()
                If Not String.IsNullOrEmpty(altitudeKey) Then
                    activeAltitudeKeys.Add(altitudeKey)
                End If
            End If
        Next

        For i = windTable.Rows.Count - 1 To 0 Step -1
            Dim row As DataRow = windTable.Rows(i)
            If row.RowState <> DataRowState.Deleted Then
                ' A wind row with an empty or null Alt never matches, because empty keys are not
                ' collected, so it is always removed.
                Dim altitudeKey As String = row.Item("Alt").ToString()
                If Not activeAltitudeKeys.Contains(altitudeKey) Then
                    row.Delete()
                End If
            End If
        Next

        windTable.AcceptChanges()
    End Sub

#End Region

End Class
