' Stands in for the host program's Winds window, which shows the wind readings a plug-in exports
' into Main.wr (and their units in Main.wrs).

Namespace oziTarget

    Public Class Winds
        Inherits Form

        Friend WithEvents WindsDGV As DataGridView

        Public Sub New()
            WindsDGV = New DataGridView
            With WindsDGV
                .Dock = DockStyle.Fill
                .ReadOnly = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .RowHeadersVisible = False
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                .DataSource = Main.wr
            End With
            With Me
                .Text = "Winds"
                .ClientSize = New Size(320, 300)
                .Controls.Add(WindsDGV)
            End With
        End Sub

        ''' <summary>Shows the readings and units now in Main.wr and Main.wrs, if the window is open.</summary>
        Public Shared Sub ImportUpdate()
            If Not Main.hsh.ContainsKey("Winds") Then Exit Sub
            Dim frm As Winds = TryCast(Main.hsh("Winds"), Winds)
            If frm IsNot Nothing Then frm.ShowReadings()
        End Sub

        Private Sub ShowReadings()
            Dim title As String = "Winds"
            If Main.wrs.Rows.Count > 0 Then
                Dim units As windreader.wRsRow = Main.wrs.Rows(0)
                title &= " - " & units.Id & " (" & units.AltUnits & ", " & units.SpdUnits & ", " &
                         units.DirToFrom & " " & units.DirMagTrue & ", " & units.AglAmsl & ")"
            End If
            Me.Text = title
            With WindsDGV
                .DataSource = Nothing
                .DataSource = Main.wr
                If .Columns.Contains("Alt") Then .Sort(.Columns("Alt"), System.ComponentModel.ListSortDirection.Descending)
            End With
        End Sub

        Private Sub Winds_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Main.hsh("Winds") = Me
            ShowReadings()
        End Sub

        Private Sub Winds_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
            Main.hsh.Remove("Winds")
        End Sub

    End Class

End Namespace
