Imports Type = Meters.Meters.Type_Num

''' <summary>One test a job of shared/JOBS.md, each through a Meters shown on a form.</summary>
Public Class JobTests

    ''' <summary>The round dial's angle for a reading with the default scale: 210 down to -30 over 0..3000.</summary>
    Public Shared Function RoundAngle(ByVal Value As Double) As Double
        Return 210 - 240 * Value / 3000
    End Function

    <Fact> Public Sub J1_RoundDial_PointerFollowsTheReading()
        Using H As New Host(Type.Cricle)
            H.Gauge.PValue = 750
            Assert.True(H.RedAt(H.Round(RoundAngle(750))))
            Assert.False(H.RedAt(H.Round(RoundAngle(2250))))
            H.Gauge.PValue = 2250
            Assert.True(H.RedAt(H.Round(RoundAngle(2250))))
            Assert.False(H.RedAt(H.Round(RoundAngle(750))))
        End Using
    End Sub

    <Fact> Public Sub J2_SquareDial_PointerFollowsTheReading()
        Using H As New Host(Type.Square)
            ' 180 down to 90 degrees over 0..3000.
            H.Gauge.PValue = 1000
            Assert.True(H.RedAt(H.Square(150, 0.6)))
            Assert.False(H.RedAt(H.Square(120, 0.6)))
            H.Gauge.PValue = 2000
            Assert.True(H.RedAt(H.Square(120, 0.6)))
            Assert.False(H.RedAt(H.Square(150, 0.6)))
        End Using
    End Sub

    <Fact> Public Sub J3_LevelGauge_LiquidHeightAndColourFollowTheReading()
        Using H As New Host(Type.Level)
            Dim Tube As Int32 = H.Tube().Height
            Dim Bottom As Int32 = H.Tube().Bottom
            For Each Value As Int32 In {30, 80}
                H.Gauge.PValue = Value
                Dim Liquid As Color = Color.FromArgb(CInt(255 * (1 - Value / 100)), CInt(150 * Value / 100), CInt(230 * Value / 100))
                Dim Rows As Int32() = LiquidRows(H, Liquid)
                Assert.InRange(Rows(0), CInt(Bottom - Value / 100 * Tube) - 1, CInt(Bottom - Value / 100 * Tube) + 1)
                Assert.InRange(Rows(1), Bottom - 2, Bottom)
            Next
        End Using
    End Sub

    ''' <summary>The first and the last row where the tube shows the liquid's colour.</summary>
    Public Shared Function LiquidRows(ByVal H As Host, ByVal Liquid As Color) As Int32()
        Dim B As Bitmap = H.Shot()
        Dim Left As Int32 = H.Tube().Left
        Dim Rows As New List(Of Int32)
        For Y As Int32 = 0 To B.Height - 1
            For X As Int32 = Left + 1 To Left + 11
                Dim C As Color = B.GetPixel(X, Y)
                If Math.Abs(CInt(C.R) - Liquid.R) + Math.Abs(CInt(C.G) - Liquid.G) + Math.Abs(CInt(C.B) - Liquid.B) < 40 Then Rows.Add(Y)
            Next
        Next
        Return {Rows.Min(), Rows.Max()}
    End Function

    <Fact> Public Sub J4_Thermometer_ColumnTopFollowsTheReading()
        Using H As New Host(Type.Temperature)
            For Each Value As Int32 In {600, 2400}
                H.Gauge.PValue = Value
                Dim Top As Int32 = ScaleRow(H, Value / 3000)
                Assert.InRange(ColumnTop(H), Top - 1, Top + 1)
            Next
        End Using
    End Sub

    ''' <summary>The row at Part of the thermometer's scale, which is the tube less half its width at the bottom.</summary>
    Public Shared Function ScaleRow(ByVal H As Host, ByVal Part As Double) As Int32
        Return CInt(H.Tube().Bottom - 6 - Part * (H.Tube().Height - 6))
    End Function

    ''' <summary>The first red row, from the top, in the middle of the thermometer's tube; -1 for none.</summary>
    Public Shared Function ColumnTop(ByVal H As Host) As Int32
        Dim B As Bitmap = H.Shot()
        Dim X As Int32 = H.Tube().Left + 6
        For Y As Int32 = 0 To B.Height - 1
            If Host.IsRed(B.GetPixel(X, Y)) Then Return Y
        Next
        Return -1
    End Function

    <Fact> Public Sub J5_Disabled_DrawsGreyWithNoReading()
        Using H As New Host(Type.Cricle)
            ' The first minor tick, white when enabled and grey when not; the light doesn't reach it.
            Dim Tick As Point = H.Round(202, 0.95)
            H.Gauge.PValue = 1500
            H.Gauge.PEnabled = False
            Assert.False(H.RedAt(H.Round(90)))
            Assert.False(H.RedAt(H.Round(210)))
            Assert.InRange(H.Shot().GetPixel(Tick.X, Tick.Y).G, 100, 160)
            H.Gauge.PEnabled = True
            ' The reading is 0 now.
            Assert.True(H.RedAt(H.Round(210)))
            Assert.InRange(H.Shot().GetPixel(Tick.X, Tick.Y).G, 220, 255)
        End Using
        Using H As New Host(Type.Temperature)
            H.Gauge.PValue = 1500
            H.Gauge.PEnabled = False
            Assert.Equal(-1, ColumnTop(H))
        End Using
    End Sub

    <Fact> Public Sub J6_ChangedSetterAndPaint_RedrawAtOnce()
        Using H As New Host(Type.Cricle)
            H.Gauge.PValue = 750
            Assert.True(H.RedAt(H.Round(RoundAngle(750))))
            H.Blank()
            H.Gauge.PValue = 750
            Assert.False(H.RedAt(H.Round(RoundAngle(750))))
            H.Gauge.Invalidate()
            H.Settle()
            Assert.True(H.RedAt(H.Round(RoundAngle(750))))
        End Using
    End Sub

    <Fact> Public Sub J7_ToolboxBitmapIsInTheAssembly()
        Dim Attribute As ToolboxBitmapAttribute = CType(System.Attribute.GetCustomAttribute(GetType(Meters.Meters), GetType(ToolboxBitmapAttribute)), ToolboxBitmapAttribute)
        Dim Image As Image = Attribute.GetImage(GetType(Meters.Meters))
        Assert.Equal(New Size(16, 16), Image.Size)
    End Sub
End Class
