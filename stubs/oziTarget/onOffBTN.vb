' Stands in for the outside toggle-button library (OnOFF): an on/off switch drawn as a button.

Namespace OnOFF

    ''' <summary>A check box shown as a button; Checked and CheckedChanged come from CheckBox.</summary>
    Public Class onOffBTN
        Inherits CheckBox

        Public Sub New()
            With Me
                .Appearance = Appearance.Button
                .TextAlign = ContentAlignment.MiddleCenter
            End With
        End Sub

        ''' <summary>
        ''' An "on" toggle is shown green, so its state reads at a glance. A bound toggle writes its
        ''' state to its data source before it tells its listeners.
        ''' </summary>
        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            If Checked Then BackColor = Color.LightGreen Else BackColor = SystemColors.Control
            For Each b As Binding In DataBindings
                If b.PropertyName = "Checked" Then b.WriteValue()
            Next
            MyBase.OnCheckedChanged(e)
        End Sub

    End Class

End Namespace
