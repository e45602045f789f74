''' <summary>
''' A form that shows one Meters, as a program does, and reads what the gauge drew from the
''' screen. The control paints through CreateGraphics, so DrawToBitmap does not see it.
''' Positions follow the formulas in Meters.vb, from the gauge's actual size.
''' </summary>
Public Class Host
    Implements IDisposable

    Public ReadOnly Form As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0), .ClientSize = New Size(320, 320)}
    Public ReadOnly Gauge As New Meters.Meters

    Public Sub New(ByVal Type As Meters.Meters.Type_Num)
        Gauge.PType = Type
        Form.Controls.Add(Gauge)
        Form.Show()
        Settle()
    End Sub

    ''' <summary>Lets the form handle its pending messages, Paint among them.</summary>
    Public Sub Settle()
        For I As Int32 = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
    End Sub

    ''' <summary>What the screen shows at the gauge's place.</summary>
    Public Function Shot() As Bitmap
        Dim B As New Bitmap(Gauge.Width, Gauge.Height)
        Using G As Graphics = Graphics.FromImage(B)
            G.CopyFromScreen(Gauge.PointToScreen(Point.Empty), Point.Empty, B.Size)
        End Using
        Return B
    End Function

    ''' <summary>Covers the gauge's place on screen with one colour, as if nothing were drawn.</summary>
    Public Sub Blank()
        Using G As Graphics = Gauge.CreateGraphics()
            G.Clear(Color.Blue)
        End Using
    End Sub

    Public Shared Function IsRed(ByVal C As Color) As Boolean
        Return CInt(C.R) - C.G > 100 AndAlso CInt(C.R) - C.B > 100
    End Function

    ''' <summary>Whether the pointer's red shows within 2 pixels of P.</summary>
    Public Function RedAt(ByVal P As Point) As Boolean
        Dim B As Bitmap = Shot()
        For X As Int32 = P.X - 2 To P.X + 2
            For Y As Int32 = P.Y - 2 To P.Y + 2
                If IsRed(B.GetPixel(X, Y)) Then Return True
            Next
        Next
        Return False
    End Function

    Private Shared Function Polar(ByVal X0 As Double, ByVal Y0 As Double, ByVal R As Double, ByVal Degrees As Double) As Point
        Return New Point(CInt(X0 + R * Math.Cos(Degrees * Math.PI / 180)), CInt(Y0 - R * Math.Sin(Degrees * Math.PI / 180)))
    End Function

    ''' <summary>The point at Degrees, Part of the scale radius out from the round dial's centre.</summary>
    Public Function Round(ByVal Degrees As Double, Optional ByVal Part As Double = 0.5) As Point
        Dim PointerR As Int32 = CInt(Math.Min(Gauge.Width, Gauge.Height) / 2.64)
        Return Polar(CInt(Gauge.Width / 2), CInt(Gauge.Height / 2), Part * PointerR, Degrees)
    End Function

    ''' <summary>The point at Degrees, Part of the scale radius out from the square dial's pivot.</summary>
    Public Function Square(ByVal Degrees As Double, ByVal Part As Double) As Point
        Dim SquareR As Int32 = Math.Min(Gauge.Width, Gauge.Height)
        If SquareR Mod 2 <> 0 Then SquareR -= 1
        Dim PointerR As Int32 = CInt(SquareR * 0.75)
        Return Polar(CInt(CInt(Gauge.Width / 2) + PointerR / 2), CInt(CInt(Gauge.Height / 2) + PointerR / 2), Part * PointerR, Degrees)
    End Function

    ''' <summary>The tube of the level gauge or the thermometer, 12 wide, where Draw_Level or Draw_Temperature puts it.</summary>
    Public Function Tube() As Rectangle
        If Gauge.PType = Meters.Meters.Type_Num.Level Then
            Dim Height As Int32 = CInt(Gauge.Height * 0.7)
            Return New Rectangle(CInt(Gauge.Width / 2 - 6), CInt((Gauge.Height - Height) / 2.1), 12, Height)
        End If
        Dim Tall As Int32 = CInt(Gauge.Height * 0.68)
        Return New Rectangle(CInt(Gauge.Width / 2.5 - 6), CInt((Gauge.Height - Tall) / 2.3), 12, Tall)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub
End Class
