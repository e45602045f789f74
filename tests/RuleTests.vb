Imports Type = Meters.Meters.Type_Num

''' <summary>The rules and branches that the jobs rest on, grouped by gauge.</summary>
Public Class RuleTests

    ''' <summary>
    ''' Each row traces 210 - 240 * (Value / Pbl) / 3000 on the default scale. 5000 lies past the
    ''' top end and is held at -30. -500 lies below the bottom end and is held at 210. 3000 divided
    ''' by Pbl 2 is 1500, which gives 90.
    ''' </summary>
    <Theory>
    <InlineData(5000, 1, -30)>
    <InlineData(-500, 1, 210)>
    <InlineData(3000, 2, 90)>
    Public Sub RoundDial_HoldsThePointerAtTheEndsAndDividesByPbl(ByVal Value As Single, ByVal Pbl As Int32, ByVal Degrees As Double)
        Using H As New Host(Type.Cricle)
            ' Pbl is set before PValue, so the pointer is drawn from the divided reading.
            H.Gauge.Pbl = Pbl
            H.Gauge.PValue = Value
            Assert.True(H.RedAt(H.Round(Degrees)))
        End Using
    End Sub

    <Fact> Public Sub RoundDial_StoresALightRangeAtOrBelowZeroAs01()
        Using H As New Host(Type.Cricle)
            H.Gauge.PLightRange = 0
            Assert.Equal(0.1, H.Gauge.PLightRange)
        End Using
    End Sub

    <Fact> Public Sub SquareDial_DoesNotHoldThePointerAtTheEnds()
        Using H As New Host(Type.Square)
            ' 3600 is 1.2 of the scale: 180 - 90 * 1.2 = 72 degrees, past the end at 90.
            H.Gauge.PValue = 3600
            ' Checks at 0.4 of the radius, short of the scale, where the pointer line passes.
            Assert.True(H.RedAt(H.Square(72, 0.4)))
            Assert.False(H.RedAt(H.Square(90, 0.4)))
        End Using
    End Sub

    ''' <summary>
    ''' Reads Part as (Value / Pbl) over 3000. 5000 is above PMax, so the column fills the whole
    ''' scale (1.0). 3000 divided by 2 is 1500, which is half the scale.
    ''' </summary>
    <Theory>
    <InlineData(5000, 1, 1.0)>
    <InlineData(3000, 2, 0.5)>
    Public Sub Thermometer_FillsTheWholeScaleAbovePMaxAndDividesByPbl(ByVal Value As Single, ByVal Pbl As Int32, ByVal Part As Double)
        Using H As New Host(Type.Temperature)
            H.Gauge.Pbl = Pbl
            H.Gauge.PValue = Value
            Dim Top As Int32 = JobTests.ScaleRow(H, Part)
            Assert.InRange(JobTests.ColumnTop(H), Top - 1, Top + 1)
        End Using
    End Sub

    <Fact> Public Sub Thermometer_ShowsNoColumnBelowPMin()
        Using H As New Host(Type.Temperature)
            ' -100 is below the bottom of the scale, so no red is left anywhere down the middle of
            ' the tube.
            H.Gauge.PValue = -100
            Assert.Equal(-1, JobTests.ColumnTop(H))
        End Using
    End Sub

    ''' <summary>The colours at the left and right edges inside a tube, near its top.</summary>
    Public Shared Function TubeEdges(ByVal H As Host) As Color()
        Dim B As Bitmap = H.Shot()
        Dim Tube As Rectangle = H.Tube()
        ' Reads the pixels just inside the 12-wide tube's left and right walls, 3 rows below its
        ' top.
        Return {B.GetPixel(Tube.Left + 1, Tube.Top + 3), B.GetPixel(Tube.Left + 11, Tube.Top + 3)}
    End Function

    <Fact> Public Sub LevelAndThermometer_ShadeTheirTubesIn3D_LevelFlatOnRequest()
        Using H As New Host(Type.Level)
            Dim Edges As Color() = TubeEdges(H)
            ' The level tube is redder at its right edge.
            Assert.True(CInt(Edges(1).R) - Edges(0).R > 20, "the level tube is shaded")
            ' No Settle follows, because the setter redraws at once, as J6 also depends on.
            H.Gauge.PLevelBarDisplay3D = False
            Edges = TubeEdges(H)
            Assert.Equal(Edges(0), Edges(1))
        End Using
        Using H As New Host(Type.Temperature)
            Dim Edges As Color() = TubeEdges(H)
            ' The thermometer is shaded the other way, redder at its left edge.
            Assert.True(CInt(Edges(0).R) - Edges(1).R > 10, "the thermometer tube is shaded")
        End Using
    End Sub
End Class
