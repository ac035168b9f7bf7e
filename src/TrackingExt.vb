' Exports a MEF IMethod named "Tracking" whose MyMethod ignores its input and shows one shared
' tracking form.
Imports oziTarget.Main
Imports System.ComponentModel.Composition

<Export(GetType(IMethod))> _
<ExportMetadata("MyName", "Tracking")> _
Public Class TrackingExt
    Implements IMethod

    Public Shared lrfrm As New Tracking.TrackingFrm

    Public Function MyMethod(input As String) As String Implements IMethod.MyMethod

        ' A form opened with Show is disposed when closed and cannot be shown again, so a new
        ' instance replaces it.
        If lrfrm.IsDisposed Then
            lrfrm = New Tracking.TrackingFrm
        End If
        lrfrm.Show()
        ' Restores the form if it was minimized.
        lrfrm.WindowState = FormWindowState.Normal
        Return "Tracking"


    End Function

End Class
