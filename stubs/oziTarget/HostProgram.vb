' Stands in for the host program's start: it reads its options, loads the plug-ins in its own
' folder through MEF and shows a main window with one button per plug-in.
'
'   oziTarget.exe [--appdata DIR] [--id ID]
'     --appdata DIR   the host's data folder (Main.appData); created if missing
'     --id ID         this PC's tracking ID (Main.OTL_Id)
Imports System.ComponentModel.Composition.Hosting

Namespace oziTarget

    Public Class HostProgram

        ' Containers stay alive for the run: a plug-in's part is created on first use.
        Private Shared ReadOnly containers As New List(Of CompositionContainer)

        <STAThread>
        Public Shared Function Main(args() As String) As Integer
            Dim i As Integer = 0
            While i < args.Length
                Dim opt As String = args(i)
                If (opt = "--appdata" OrElse opt = "--id") AndAlso i + 1 < args.Length Then
                    If opt = "--appdata" Then
                        oziTarget.Main.appData = args(i + 1)
                    Else
                        oziTarget.Main.OTL_Id = args(i + 1)
                    End If
                    i += 2
                Else
                    Console.Error.WriteLine("usage: oziTarget.exe [--appdata DIR] [--id ID]")
                    Return 2
                End If
            End While

            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)
            Application.Run(MakeHostWindow(LoadPlugins(AppDomain.CurrentDomain.BaseDirectory)))
            Return 0
        End Function

        ''' <summary>
        ''' The IMethod exports of the assemblies in a folder, each with its metadata (MyName), as
        ''' the host finds them.
        ''' </summary>
        Public Shared Function LoadPlugins(folder As String) As List(Of Lazy(Of IMethod, IDictionary(Of String, Object)))
            Dim container As New CompositionContainer(New DirectoryCatalog(folder))
            containers.Add(container)
            Return container.GetExports(Of IMethod, IDictionary(Of String, Object))().ToList()
        End Function

        ''' <summary>The main window: a button per plug-in, named by its MyName.</summary>
        Private Shared Function MakeHostWindow(plugins As List(Of Lazy(Of IMethod, IDictionary(Of String, Object)))) As Form
            Dim frm As New Form
            Dim buttons As New FlowLayoutPanel
            With buttons
                .Dock = DockStyle.Fill
                .Padding = New Padding(6)
            End With
            For Each plugin As Lazy(Of IMethod, IDictionary(Of String, Object)) In plugins
                Dim p As Lazy(Of IMethod, IDictionary(Of String, Object)) = plugin
                Dim name As Object = Nothing
                If Not p.Metadata.TryGetValue("MyName", name) Then name = "(unnamed)"
                Dim btn As New Button
                With btn
                    .Text = CStr(name)
                    .AutoSize = True
                End With
                AddHandler btn.Click, Sub() p.Value.MyMethod("")
                buttons.Controls.Add(btn)
            Next
            With frm
                .Text = "Host"
                .ClientSize = New Size(260, 80)
                .StartPosition = FormStartPosition.CenterScreen
                .Controls.Add(buttons)
            End With
            Return frm
        End Function

    End Class

End Namespace
