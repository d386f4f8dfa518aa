' A row of 10 boxes for the advance angle in degrees of an ignition map's points; Angle holds them
' 1-based for ChartMod.
Public Class IgnAngle
    Inherits FlowLayoutPanel

    Public Angle As New Collection

    Public Sub New()
        AutoSize = True
        For i As Integer = 1 To 10
            Dim box As New NumericUpDown With {.Maximum = 60, .DecimalPlaces = 1, .Increment = 0.5D, .Width = 65}
            Angle.Add(box)
            Controls.Add(box)
        Next
    End Sub
End Class
