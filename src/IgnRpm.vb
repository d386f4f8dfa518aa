' A row of 10 boxes for the rpm of an ignition map's points; Rpm holds them 1-based for ChartMod.
Public Class IgnRpm
    Inherits FlowLayoutPanel

    Public Rpm As New Collection

    Public Sub New()
        AutoSize = True
        For i As Integer = 1 To 10
            Dim box As New NumericUpDown With {.Maximum = 20000, .Increment = 100, .Width = 65}
            Rpm.Add(box)
            Controls.Add(box)
        Next
    End Sub
End Class
