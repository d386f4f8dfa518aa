''' <summary>
''' Sets the points of both maps on the shown form and checks the points the chart draws. Each
''' series gains a point at rpm 0 holding its first angle, and ends at 5500, the axis maximum,
''' holding its last angle.
''' </summary>
Public Class ChartTests
    Private Shared Sub SetMap(ByVal count As NumericUpDown, ByVal rpm As Collection, ByVal angle As Collection, ByVal rpms() As Decimal, ByVal angles() As Decimal)
        ' The count is set first, and each box change redraws, so only the final state is
        ' asserted.
        count.Value = rpms.Length
        For i As Integer = 1 To rpms.Length
            ' The Collections are 1-based and the arrays 0-based.
            CType(rpm(i), NumericUpDown).Value = rpms(i - 1)
            CType(angle(i), NumericUpDown).Value = angles(i - 1)
        Next
    End Sub

    <Fact>
    Public Sub ChartFollowsBothMaps()
        Dim form = Shown()
        SetMap(form.NrIgnPointsMap1, form.Ign1Rpm.Rpm, form.Ign1Angle.Angle, {1000, 3000, 5000}, {10, 20, 30})
        SetMap(form.NrIgnPointsMap2, form.Ign2Rpm.Rpm, form.Ign2Angle.Angle, {1500, 4000}, {5, 12.5D})

        Dim map1 = form.ChartIgnMap.Series("Ign. Map #1").Points
        Assert.Equal(New Double() {0, 1000, 3000, 5000, 5500}, map1.Select(Function(p) p.XValue))
        Assert.Equal(New Double() {10, 10, 20, 30, 30}, map1.Select(Function(p) p.YValues(0)))
        Dim map2 = form.ChartIgnMap.Series("Ign. Map #2").Points
        Assert.Equal(New Double() {0, 1500, 4000, 5500}, map2.Select(Function(p) p.XValue))
        Assert.Equal(New Double() {5, 5, 12.5, 12.5}, map2.Select(Function(p) p.YValues(0)))
        Assert.Equal(5500, form.ChartIgnMap.ChartAreas(0).AxisX.Maximum)
    End Sub
End Class
