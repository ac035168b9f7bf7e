Imports Tracking

Public Class StartTests
    Inherits PluginTest

    Private Function Buttons() As String()
        Return Form.btnDGV.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("pilot").Value)).ToArray()
    End Function

    Private Function SavedTeam() As String()
        Dim team As New DS1.teamDTDataTable()
        team.ReadXml(AppData & "TeamList.xml")
        Return team.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("PID"))).ToArray()
    End Function

    ''' <summary>Types PID and name into a row as a user does, then ticks "retrieve" and "button".</summary>
    Private Sub TypeMember(row As Integer, pid As String, name As String)
        With Form.TrackedDGV
            For Each typed In {({"PID", pid}), ({"pilot", name})}
                ' Setting the current cell, calling BeginEdit and typing into the editing control
                ' goes through the grid's own edit path, as a user does, instead of writing Value
                ' directly.
                .CurrentCell = .Rows(row).Cells(typed(0))
                .BeginEdit(True)
                .EditingControl.Text = typed(1)
            Next
            ' Moving the current cell commits the name typed into the pilot cell.
            .CurrentCell = .Rows(row).Cells("retrieve")
            .CurrentRow.Cells("retrieve").Value = True
            .CurrentRow.Cells("button").Value = True
        End With
    End Sub

    <Fact>
    Public Sub StartRestoresWhatTheLastSessionSaved()
        WriteTeamList({"PIL01", "Anna"}, {"PIL02", "Bob"})
        StartServer({PointLine("PIL01", 2, 46.61, ", ""dir"": ""279"", ""fwalt"": ""1250"", ""fwdir"": ""245"", ""fwspd"": ""14"""),
                     PointLine("PIL01", 1, 46.6125, ", ""dir"": ""285"", ""fwalt"": ""1560"", ""fwdir"": ""250"", ""fwspd"": ""11"""),
                     PointLine("PIL02", 1, 46.59, ", ""dir"": ""298""")})
        OpenForm()
        Form.WindsOnOff_btn.Checked = True
        ChoosePilot("Anna")
        ' The heading comes from Anna's newer point, 285°, and each of her two points adds one
        ' wind reading.
        Assert.True(Pump(Function() Form.HDG_data.Text = "285°" AndAlso Form.TwindsDGV.Rows.Count = 2))
        ' Winds are switched off before closing, so after the restart the two readings can come
        ' only from the saved data.
        Form.WindsOnOff_btn.Checked = False
        Form.Close()
        ' With the server stopped, the second start can use only what the first session saved.
        Server.Stop()

        OpenForm()
        With Form
            ' The restored panels are registered in Main's list.
            Assert.Contains(.ErrorMsg, oziTarget.Main._list)
            Assert.Contains(.ALT_data, oziTarget.Main._list)
            Assert.Equal({"Anna", "Bob"}, Buttons())
            Assert.Equal("Anna", .PilotSel.Text)
            Assert.Equal("285°", .HDG_data.Text)
            .WindsOnOff_btn.Checked = True
            Assert.Equal(2, .TwindsDGV.Rows.Count)
        End With
    End Sub

    <Fact>
    Public Sub EditingTheTeamListSavesItAndRebuildsButtonsAndTracks()
        OpenForm()
        With Form
            .settingsBtn.PerformClick()
            .EditList_Btn.PerformClick()
            Assert.Equal("Done", .EditList_Btn.Text)
            TypeMember(0, "PIL01", "Anna")
            .EditList_Btn.PerformClick()
            Assert.Equal("Edit", .EditList_Btn.Text)
            Assert.Equal({"Anna"}, Buttons())
            ' The pilot column is sized to its content, within 100 to 200 pixels.
            Assert.InRange(.TrackedDGV.Columns("pilot").Width, 100, 200)
            .EditList_Btn.PerformClick()
            ' Bob's row is added and then deleted before Done, so the saved team holds only PIL01
            ' and no track file is made for PIL02.
            .addRow_Btn.PerformClick()
            TypeMember(1, "PIL02", "Bob")
            .delRow_Btn.PerformClick()
            .EditList_Btn.PerformClick()
        End With
        Assert.Equal({"PIL01"}, SavedTeam())
        Assert.Equal({"Anna"}, Buttons())
        ' Finishing the edit creates a track file for each new member.
        Assert.StartsWith("OziExplorer Track Point File", File.ReadAllText(AppData & "PIL01.plt"))
        Assert.False(File.Exists(AppData & "PIL02.plt"))
    End Sub

    <Fact>
    Public Sub TeamListIsExportedAndImported()
        Dim exported = AppData & "export.xml"
        WriteTeamList({"PIL01", "Anna"}, {"PIL02", "Bob"})
        OpenForm()
        With Form
            .settingsBtn.PerformClick()
            .EditList_Btn.PerformClick()
            AnswerDialog(exported)
            .Export_Btn.PerformClick()
            Assert.True(File.Exists(exported))
            ' Clear All empties the grid, so the two buttons checked below can come only from the
            ' imported file.
            .ClearAll_Btn.PerformClick()
            Assert.Equal(0, .TrackedDGV.Rows.Count)
            AnswerDialog(exported)
            .Import_Btn.PerformClick()
            .EditList_Btn.PerformClick()
        End With
        Assert.Equal({"Anna", "Bob"}, Buttons())
    End Sub

End Class
