' Configures and fills the ignition-map chart on Form1. ChartInit sets up the axes and the two
' named FastLine series and should run once before any drawing. DrawIgnChart reads each map's
' point count and the rpm and angle NumericUpDown controls, builds padded arrays and binds them to
' the matching series. Series are always looked up by name, so a missing series or control throws
' inside the Try, and the drawing silently stops there.
Imports System.Windows.Forms.DataVisualization.Charting

Module ChartMod
    Public Sub ChartInit()
        'Create Series
        With Form1.ChartIgnMap
            ' ChartArea position values are percentages of the chart control, so the plot fills
            ' 80% of the width and 95% of the height.
            .ChartAreas(0).Position.X = 0
            .ChartAreas(0).Position.Y = 0
            .ChartAreas(0).Position.Height = 95
            .ChartAreas(0).Position.Width = 80
        End With

        ' Gridlines fall every 500 rpm and labels every 1000 rpm.
        Form1.ChartIgnMap.ChartAreas(0).AxisX.Interval = 500
        Form1.ChartIgnMap.ChartAreas(0).AxisX.LabelStyle.Interval = 1000
        Form1.ChartIgnMap.ChartAreas(0).AxisX.LineWidth = 2
        Form1.ChartIgnMap.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.Silver
        Form1.ChartIgnMap.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = ChartDashStyle.Dot


        ' Gridlines fall every 2.5 on the angle axis, with labels every 5.
        Form1.ChartIgnMap.ChartAreas(0).AxisY.Interval = 2.5
        Form1.ChartIgnMap.ChartAreas(0).AxisY.LabelStyle.Interval = 5
        Form1.ChartIgnMap.ChartAreas(0).AxisY.LineWidth = 2
        Form1.ChartIgnMap.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = ChartDashStyle.Dot
        Form1.ChartIgnMap.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Silver

        Form1.ChartIgnMap.ChartAreas(0).Area3DStyle.IsRightAngleAxes = True

        ' The designer's first series is renamed before any lookup, because all later code finds
        ' the series by this name.
        Form1.ChartIgnMap.Series(0).Name = "Ign. Map #1"
        Form1.ChartIgnMap.Series("Ign. Map #1").ChartType = SeriesChartType.FastLine
        Form1.ChartIgnMap.Series("Ign. Map #1").BorderWidth = 2
        ' An alpha of 180 makes the line partly transparent, so the two maps stay visible where
        ' they overlap.
        Form1.ChartIgnMap.Series("Ign. Map #1").Color = Color.FromArgb(180, System.Drawing.Color.Red)

        ' Series names must be unique in the collection, so a second call to ChartInit would throw
        ' here.
        Form1.ChartIgnMap.Series.Add("Ign. Map #2")
        Form1.ChartIgnMap.Series("Ign. Map #2").ChartType = SeriesChartType.FastLine
        Form1.ChartIgnMap.Series("Ign. Map #2").BorderWidth = 2
        Form1.ChartIgnMap.Series("Ign. Map #2").Color = Color.FromArgb(180, System.Drawing.Color.LimeGreen)
    End Sub

    Public Sub DrawIgnChart()

        Dim maxRpm As UInt16 = 0


        ' Any exception, such as an out-of-range control index or a number too large for the cast,
        ' is swallowed, which can leave the chart only partly updated.
        Try
            'find highest rpm value 
            If CType(Form1.Ign1Rpm.Rpm.Item(Form1.NrIgnPointsMap1.Value), NumericUpDown).Value > maxRpm Then maxRpm = CUShort(CType(Form1.Ign1Rpm.Rpm.Item(Form1.NrIgnPointsMap1.Value), NumericUpDown).Value)

            ' Only the last point of each map (index = point count) is compared, so maxRpm is the
            ' larger of the two final rpm values.
            If CType(Form1.Ign2Rpm.Rpm.Item(Form1.NrIgnPointsMap2.Value), NumericUpDown).Value > maxRpm Then maxRpm = CUShort(CType(Form1.Ign2Rpm.Rpm.Item(Form1.NrIgnPointsMap2.Value), NumericUpDown).Value)

            ' Buffers have count + 2 entries: index 0 starts at 0 rpm, 1 to count are map points,
            ' count + 1 ends 500 rpm past maxRpm.
            Dim angleBuf(CInt(Form1.NrIgnPointsMap1.Value + 1)) As Decimal
            Dim rpmBuf(CInt(Form1.NrIgnPointsMap1.Value + 1)) As UInt16

            ' Byte loop counters mean point counts above 255 throw in CByte.
            For i As Byte = 1 To CByte(Form1.NrIgnPointsMap1.Value)
                rpmBuf(i) = CUShort(CType(Form1.Ign1Rpm.Rpm.Item(i), NumericUpDown).Value)
            Next
            rpmBuf(0) = 0
            ' Example: final points of 6000 and 7000 give maxRpm = 7000, so the end point sits at
            ' 7500. A maxRpm above 65035 overflows the UInt16 sum.
            rpmBuf(CInt(Form1.NrIgnPointsMap1.Value + 1)) = maxRpm + 500

            Form1.ChartIgnMap.ChartAreas(0).AxisX.Minimum = rpmBuf(0)
            Form1.ChartIgnMap.ChartAreas(0).AxisX.Maximum = maxRpm + 500

            For i As Byte = 1 To CByte(Form1.NrIgnPointsMap1.Value)
                angleBuf(i) = CType(Form1.Ign1Angle.Angle.Item(i), NumericUpDown).Value
            Next
            ' Angles are extended flat at both ends. For example, three points at rpm
            ' 1000/3000/5000 with angles 10/20/30 and maxRpm 7000 become X = 0,1000,3000,5000,7500
            ' and Y = 10,10,20,30,30.
            angleBuf(0) = angleBuf(1)
            angleBuf(CInt(Form1.NrIgnPointsMap1.Value + 1)) = angleBuf(CInt(Form1.NrIgnPointsMap1.Value))

            Form1.ChartIgnMap.Series("Ign. Map #1").Points.DataBindXY(rpmBuf, angleBuf)

            ' The arrays are resized to map 2's point count; every entry used below is
            ' overwritten, so the preserved map 1 values are not plotted.
            ReDim Preserve rpmBuf(CInt(Form1.NrIgnPointsMap2.Value + 1))
            ReDim Preserve angleBuf(CInt(Form1.NrIgnPointsMap2.Value + 1))

            For i As Byte = 1 To CByte(Form1.NrIgnPointsMap2.Value)
                rpmBuf(i) = CUShort(CType(Form1.Ign2Rpm.Rpm.Item(i), NumericUpDown).Value)
            Next
            rpmBuf(0) = 0
            rpmBuf(CInt(Form1.NrIgnPointsMap2.Value + 1)) = maxRpm + 500

            ' These repeat the same axis limits as map 1, since both depend only on maxRpm.
            Form1.ChartIgnMap.ChartAreas(0).AxisX.Minimum = rpmBuf(0)
            Form1.ChartIgnMap.ChartAreas(0).AxisX.Maximum = maxRpm + 500

            For i As Byte = 1 To CByte(Form1.NrIgnPointsMap2.Value)
                angleBuf(i) = CType(Form1.Ign2Angle.Angle.Item(i), NumericUpDown).Value
            Next
            angleBuf(0) = angleBuf(1)
            angleBuf(CInt(Form1.NrIgnPointsMap2.Value + 1)) = angleBuf(CInt(Form1.NrIgnPointsMap2.Value))

            Form1.ChartIgnMap.Series("Ign. Map #2").Points.DataBindXY(rpmBuf, angleBuf)


        Catch ex As Exception
        End Try
    End Sub

End Module
