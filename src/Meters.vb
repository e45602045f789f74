' Renders an analog gauge control in one of four shapes with GDI+: a round dial, a square
' quarter-dial, a level tube or a thermometer. Each property setter that changes a value calls
' Redraw, which picks one Draw_ routine from PType. That routine paints the whole face into a new
' off-screen bitmap and passes it to DrawImage, which copies it onto the control in one step and
' disposes the drawing objects. The routines share the fields X0, Y0, PointerR and G but set them
' again on every call, so none relies on values left by another. The value digits use a font
' loaded from an embedded resource in the constructor, which must run before any drawing because
' each routine reads myFonts.Families(0).
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

<ToolboxBitmap(GetType(Meters), "meters.bmp")> _
Partial Public Class Meters
    Inherits System.Windows.Forms.UserControl
#Region "声明"
    ''' <summary>
    ''' Private font collection that holds only the embedded digit font. Every Draw_ routine takes
    ''' Families(0) from it for the value text, so it must hold that font before the first paint.
    ''' </summary>
    Private myFonts As Drawing.Text.PrivateFontCollection
    Private fontBuffer As IntPtr ' 指向字体缓冲区首地址
    ''' <summary>
    ''' Raw bytes of the embedded font resource, copied into fontBuffer in the constructor.
    ''' </summary>
    Private myFont() As Byte
    ''' <summary>
    ''' Counts finished frames in DrawImage and goes back to 0 once it reaches 10.
    ''' </summary>
    Private iCount As Int32
    ''' <summary>
    ''' Anchor point for the current drawing routine, which sets X0 and Y0 before use. The dials
    ''' store their center here; Draw_Level and Draw_Temperature store the tube's top-left corner.
    ''' </summary>
    Private X0 As Int32
    Private Y0 As Int32
    ''' <summary>
    ''' Scale radius in pixels for the round and square dials. Draw_Level and Draw_Temperature reuse
    ''' it as 0.75 of the control height, only to size their fonts.
    ''' </summary>
    Private PointerR As Int32
    Private DispEnabled As Boolean
    Private NewLabel As Label
    Private szPath As String
    ''' <summary>
    ''' Out-of-range state that Draw_Square and Draw_Level read to show "+++" or "---". The PValue
    ''' setter resets it to Normal on every new value.
    ''' </summary>
    Private OutRange As _OutRange = _OutRange.Normal
    ''' <summary>
    ''' Graphics over the current off-screen bitmap. Each Draw_ routine assigns it and DrawImage
    ''' disposes it at the end of the frame, so it is valid only during one draw.
    ''' </summary>
    Private G As Graphics
    Private DrpFlg As Boolean = False
    Private MoveFlg As Boolean = False
    Private MoveX As Int32 = 0
    Private MoveY As Int32 = 0
    Private Enum _OutRange
        Normal
        MoreThan
        LessThan
    End Enum
    ''' <summary>
    ''' Gauge shapes selectable through PType. Redraw sends Cricle, and any value outside the enum,
    ''' to the round dial.
    ''' </summary>
    Public Enum Type_Num
        Cricle
        Square
        Level
        Temperature
    End Enum


#End Region

#Region "属性"

    ''' <summary>
    ''' When False, every routine paints text and ticks gray and shows the value text from a value
    ''' forced to 0. The round dial also skips the pointer triangle.
    ''' </summary>
    <DescriptionAttribute("")> Public Property PEnabled() As Boolean
        Get
            Return _PEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' Every setter below follows the same pattern. An equal value is skipped, so repeated
            ' assignments cost nothing. Otherwise the value is stored, the control surface is
            ' wiped with the parent's back color when there is a parent, and the face is repainted
            ' through Redraw.
            If (_PEnabled <> Value) Then
                _PEnabled = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    <DescriptionAttribute("表头名称")> Public Property PName() As String
        Get
            Return _PName
        End Get
        Set(ByVal Value As String)
            If (_PName <> Value) Then
                _PName = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Changing the shape wipes the old face first, since the new shape may cover less of the
    ''' control than the previous one.
    ''' </summary>
    <DescriptionAttribute("表头形状")> Public Property PType() As Type_Num
        Get
            Return _PType
        End Get
        Set(ByVal Value As Type_Num)
            If (_PType <> Value) Then
                _PType = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Angle in degrees where the round dial's scale begins, measured counterclockwise from the
    ''' positive X axis; the code subtracts the sine because screen Y grows downward. Only
    ''' Draw_Cricle uses it.
    ''' </summary>
    <DescriptionAttribute("起始角度")> Public Property PStart() As Int32
        Get
            Return _PStart
        End Get
        Set(ByVal Value As Int32)
            If (_PStart <> Value) Then
                _PStart = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' End angle of the round dial's scale. Together with PStart it sets the sweep computed in
    ''' Draw_Cricle.
    ''' </summary>
    <DescriptionAttribute("结束角度")> Public Property PStop() As Int32
        Get
            Return _PStop
        End Get
        Set(ByVal Value As Int32)
            If (_PStop <> Value) Then
                _PStop = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Number of major divisions. All scale code divides by it, so it must not be 0.
    ''' </summary>
    <DescriptionAttribute("最大刻度")> Public Property PBigNum() As Int32
        Get
            Return _PBigNum
        End Get
        Set(ByVal Value As Int32)
            If (_PBigNum <> Value) Then
                _PBigNum = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Minor divisions per major division. The tick loops use it as a Mod divisor, so it must not
    ''' be 0.
    ''' </summary>
    <DescriptionAttribute("最小刻度")> Public Property PSmallNum() As Int32
        Get
            Return _PSmallNum
        End Get
        Set(ByVal Value As Int32)
            If (_PSmallNum <> Value) Then
                _PSmallNum = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' PMin and PMax bound the scale. The pointer and column formulas divide by PMax - PMin, so the
    ''' two must differ.
    ''' </summary>
    <DescriptionAttribute("最小值")> Public Property PMin() As Int32
        Get
            Return _PMin
        End Get
        Set(ByVal Value As Int32)
            If (_PMin <> Value) Then
                _PMin = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property

    <DescriptionAttribute("最大值")> Public Property PMax() As Int32
        Get
            Return _PMax
        End Get
        Set(ByVal Value As Int32)
            If (_PMax <> Value) Then
                _PMax = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unit text. The round and square dials draw it inside the face; the level and thermometer
    ''' gauges append it to the value text.
    ''' </summary>
    <DescriptionAttribute("单位")> Public Property PUnit() As String
        Get
            Return _PUnit
        End Get
        Set(ByVal Value As String)
            If (_PUnit <> Value) Then
                _PUnit = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property


    <DescriptionAttribute("")> Public Property PFlag() As String
        Get
            Return _PFlag
        End Get
        Set(ByVal Value As String)
            If (_PFlag <> Value) Then
                _PFlag = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not clear the surface first, because the new bitmap
    ''' covers the whole face. It also resets OutRange to Normal.
    ''' </summary>
    <DescriptionAttribute("数值")> Public Property PValue() As Single
        Get
            Return _PValue
        End Get
        Set(ByVal Value As Single)
            If Value <> _PValue Then
                _PValue = Value
                OutRange = _OutRange.Normal
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Alpha, from 0 to 255, of the white highlight at the center of each gauge's lighting
    ''' gradient. Color.FromArgb rejects values outside that range when the face is drawn.
    ''' </summary>
    <DescriptionAttribute("光照强度")> Public Property PLightStrength() As Int32
        Get
            Return _PLightStrength
        End Get
        Set(ByVal Value As Int32)
            If (_PLightStrength <> Value) Then
                _PLightStrength = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Scales the width and height of the ellipse that shapes the round dial's highlight gradient.
    ''' </summary>
    <DescriptionAttribute("光照范围(默认值1.15)")> Public Property PLightRange() As Double
        Get
            Return _PLightRange
        End Get
        Set(ByVal Value As Double)
            If (_PLightRange <> Value) Then
                ' A zero or negative value would make an empty ellipse for the gradient path, so
                ' such values are stored as 0.1. The comparison runs before this clamp, so
                ' assigning -1 when 0.1 is already stored still repaints.
                If Value <= 0 Then
                    _PLightRange = 0.1
                Else
                    _PLightRange = Value
                End If
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Pixel offsets added to the highlight center of the round dial.
    ''' </summary>
    <DescriptionAttribute("光照方向X")> Public Property PLightPosX() As Int32
        Get
            Return _PLightPosX
        End Get
        Set(ByVal Value As Int32)
            If (_PLightPosX <> Value) Then
                _PLightPosX = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    <DescriptionAttribute("光照方向Y")> Public Property PLightPosY() As Int32
        Get
            Return _PLightPosY
        End Get
        Set(ByVal Value As Int32)
            If (_PLightPosY <> Value) Then
                _PLightPosY = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Controls whether the round dial draws the logo bitmap above its center.
    ''' </summary>
    <DescriptionAttribute("是否显示Log")> Public Property PDisplayLog() As Boolean
        Get
            Return _PDisplayLog
        End Get
        Set(ByVal Value As Boolean)
            If (_PDisplayLog <> Value) Then
                _PDisplayLog = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fill color of the pointer and of the center dot on the round and square dials.
    ''' </summary>
    <DescriptionAttribute("指针颜色")> Public Property PPointerColor() As Color
        Get
            Return _PPointerColor
        End Get
        Set(ByVal Value As Color)
            If (_PPointerColor <> Value) Then
                _PPointerColor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property

    <DescriptionAttribute("圆形表名称、单位颜色(初始值:180, 180, 250)")> Public Property PCircleNameUnitColor() As Color
        Get
            Return _PCircleNameUnitColor
        End Get
        Set(ByVal Value As Color)
            If (_PCircleNameUnitColor <> Value) Then
                _PCircleNameUnitColor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    <DescriptionAttribute("圆形表数值颜色(初始值:200, 200, 0)")> Public Property PCircleValueColor() As Color
        Get
            Return _PCircleValueColor
        End Get
        Set(ByVal Value As Color)
            If (_PCircleValueColor <> Value) Then
                _PCircleValueColor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property

    <DescriptionAttribute("圆形表边框颜色(初始值:Black)")> Public Property PCircleSideColor() As Color
        Get
            Return _PCircleSideColor
        End Get
        Set(ByVal Value As Color)
            If (_PCircleSideColor <> Value) Then
                _PCircleSideColor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property


    <DescriptionAttribute("方形表边框颜色(初始值:50, 50, 50)")> Public Property PSquareSideColor() As Color
        Get
            Return _PSquareSideColor
        End Get
        Set(ByVal Value As Color)
            If (_PSquareSideColor <> Value) Then
                _PSquareSideColor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property

    <DescriptionAttribute("方形表数值颜色")> Public Property PSquareValueColor() As Color
        Get
            Return _PSquareValueColor
        End Get
        Set(ByVal Value As Color)
            If (_PSquareValueColor <> Value) Then
                _PSquareValueColor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property

    <DescriptionAttribute("方形表名称、单位颜色")> Public Property PSquareNameUnitColor() As Color
        Get
            Return _PSquareNameUnitColor
        End Get
        Set(ByVal Value As Color)
            If (_PSquareNameUnitColor <> Value) Then
                _PSquareNameUnitColor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Square dial only: shows a translucent quarter disc around the pointer pivot.
    ''' </summary>
    <DescriptionAttribute("方形表是否显示指针中心的圆弧")> Public Property PSquareDisplayPie() As Boolean
        Get
            Return _PSquareDisplayPie
        End Get
        Set(ByVal Value As Boolean)
            If (_PSquareDisplayPie <> Value) Then
                _PSquareDisplayPie = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property

    <DescriptionAttribute("方形表指针中心圆弧颜色(默认值:Color.Green)")> Public Property PSquarePieColor() As Color
        Get
            Return _PSquarePieColor
        End Get
        Set(ByVal Value As Color)
            If (_PSquarePieColor <> Value) Then
                _PSquarePieColor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Alpha from 0 to 255, combined with PSquarePieColor. Outside that range, Color.FromArgb
    ''' throws during drawing.
    ''' </summary>
    <DescriptionAttribute("方形表指针中心圆弧颜色的透明度(默认值:80)")> Public Property PSquarePieColorAlpha() As Int32
        Get
            Return _PSquarePieColorAlpha
        End Get
        Set(ByVal Value As Int32)
            If (_PSquarePieColorAlpha <> Value) Then
                _PSquarePieColorAlpha = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    <DescriptionAttribute("方形表指针中心圆颜色(默认值:Color.DarkSlateGray)")> Public Property PSquareCircleColor() As Color
        Get
            Return _PSquareCircleColor
        End Get
        Set(ByVal Value As Color)
            If (_PSquareCircleColor <> Value) Then
                _PSquareCircleColor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    <DescriptionAttribute("温度计或液位计(柱状图)是否显示立体效果")> Public Property PBarGraphDisplay3D() As Boolean
        Get
            Return _PBarGraphDisplay3D
        End Get
        Set(ByVal Value As Boolean)
            If (_PBarGraphDisplay3D <> Value) Then
                _PBarGraphDisplay3D = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Width in pixels of the tube in the level and thermometer gauges. It also sets the tube's
    ''' base size, the tick lengths and the pen width of the red column.
    ''' </summary>
    <DescriptionAttribute("温度计或液位计(柱状图)的宽度")> Public Property PBarGraphwidth() As UInt32
        Get
            Return _PBarGraphwidth
        End Get
        Set(ByVal Value As UInt32)
            If (_PBarGraphwidth <> Value) Then
                _PBarGraphwidth = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    <DescriptionAttribute("温度计或液位计(柱状图)的背景颜色(初始值:89, 89, 89)")> Public Property PBarGraphBackcolor() As Color
        Get
            Return _PBarGraphBackcolor
        End Get
        Set(ByVal Value As Color)
            If (_PBarGraphBackcolor <> Value) Then
                _PBarGraphBackcolor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    <DescriptionAttribute("温度计或液位计(柱状图)的字体颜色")> Public Property PBarGraphFontColor() As Color
        Get
            Return _PBarGraphFontcolor
        End Get
        Set(ByVal Value As Color)
            If (_PBarGraphFontcolor <> Value) Then
                _PBarGraphFontcolor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    <DescriptionAttribute("液位计(柱状图)的量筒是否显示立体效果")> Public Property PLevelBarDisplay3D() As Boolean
        Get
            Return _PLevelBarDisplay3D
        End Get
        Set(ByVal Value As Boolean)
            If (_PLevelBarDisplay3D <> Value) Then
                _PLevelBarDisplay3D = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    <DescriptionAttribute("液位计量筒的背景颜色(初始值:Color.Snow)")> Public Property PLevelBarcolor() As Color
        Get
            Return _PLevelBarcolor
        End Get
        Set(ByVal Value As Color)
            If (_PLevelBarcolor <> Value) Then
                _PLevelBarcolor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    <DescriptionAttribute("液位计量筒的边框颜色(初始值:150, 150, 150)")> Public Property PLevelSidecolor() As Color
        Get
            Return _PLevelSidecolor
        End Get
        Set(ByVal Value As Color)
            If (_PLevelSidecolor <> Value) Then
                _PLevelSidecolor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property

    <DescriptionAttribute("温度计量筒的背景颜色(初始值:255, 255, 255)")> Public Property PTemperatureBarcolor() As Color
        Get
            Return _PTemperatureBarcolor
        End Get
        Set(ByVal Value As Color)
            If (_PTemperatureBarcolor <> Value) Then
                _PTemperatureBarcolor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    <DescriptionAttribute("温度计量筒的边框颜色(初始值:200, 150, 150)")> Public Property PTemperatureSidecolor() As Color
        Get
            Return _PTemperatureSidecolor
        End Get
        Set(ByVal Value As Color)
            If (_PTemperatureSidecolor <> Value) Then
                _PTemperatureSidecolor = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Status code that the round dial and thermometer check before the value. While PEnabled is
    ''' True, 32767 shows "+++" and 32766 shows "###" in place of the number.
    ''' </summary>
    <DescriptionAttribute("用于判断该表头数据是开路或ECU")> Public Property Ecu() As Int32
        Get
            Return _Ecu
        End Get
        Set(ByVal Value As Int32)
            If (_Ecu <> Value) Then
                _Ecu = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Divisor applied to PValue before placing the round dial's pointer and the thermometer
    ''' column; the number drawn as text is not divided. With the default 1 the two agree. With 0, a
    ''' positive value divides to infinity and pins the pointer at PMax.
    ''' </summary>
    <DescriptionAttribute("方形表指针中心圆弧颜色的透明度(默认值:80)")> Public Property Pbl() As Int32
        Get
            Return _Pbl
        End Get
        Set(ByVal Value As Int32)
            If (_Pbl <> Value) Then
                _Pbl = Value
                If Not Parent Is Nothing Then Me.CreateGraphics.Clear(Parent.BackColor)
                Call Redraw()
            End If
        End Set
    End Property

#End Region

#Region "默认属性值"

    ''' <summary>
    ''' Initial values give a round dial from 0 to 3000 in 6 major steps of 5 minor ticks each,
    ''' sweeping 240 degrees clockwise from 210 to 330.
    ''' </summary>
    Private _PEnabled As Boolean = True
    Private _PName As String = "转速"
    Private _PType As Type_Num = Type_Num.Cricle
    Private _PStart As Int32 = 210
    Private _PStop As Int32 = 330
    Private _PBigNum As Int32 = 6
    Private _PSmallNum As Int32 = 5
    Private _PMin As Int32 = 0
    Private _PMax As Int32 = 3000
    Private _PUnit As String = "r/min"
    Private _PFlag As String = "NorleNix"
    Private _PValue As Single = 0
    Private _PLightStrength As Int32 = 100
    Private _PLightRange As Double = 1.15
    Private _PLightPosX As Int32 = 20
    Private _PLightPosY As Int32 = 0
    Private _PDisplayLog As Boolean = True
    Private _PPointerColor As Color = Color.Red
    Private _PCircleNameUnitColor As Color = Color.FromArgb(180, 180, 250)
    Private _PCircleValueColor As Color = Color.FromArgb(200, 200, 0)
    Private _PCircleSideColor As Color = Color.Black
    Private _PSquareSideColor As Color = Color.FromArgb(50, 50, 50)
    Private _PSquareValueColor As Color = Color.Black
    Private _PSquareNameUnitColor As Color = Color.Black
    Private _PSquareDisplayPie As Boolean = True
    Private _PSquarePieColor As Color = Color.Green
    Private _PSquarePieColorAlpha As Int32 = 80
    Private _PSquareCircleColor As Color = Color.DarkSlateGray
    Private _PBarGraphDisplay3D As Boolean = True
    Private _PBarGraphwidth As UInt32 = 12
    Private _PBarGraphBackcolor As Color = Color.FromArgb(89, 89, 89)
    Private _PBarGraphFontcolor As Color = Color.White
    Private _PLevelBarDisplay3D As Boolean = True
    Private _PLevelBarcolor As Color = Color.Snow
    Private _PLevelSidecolor As Color = Color.FromArgb(150, 150, 150)
    Private _PTemperatureBarcolor As Color = Color.FromArgb(255, 255, 255)
    Private _PTemperatureSidecolor As Color = Color.FromArgb(200, 150, 150)
    Private _Ecu As Int32 = 1
    ''' <summary>
    ''' The default divisor 1 makes PValue / _Pbl equal PValue.
    ''' </summary>
    Private _Pbl As Int32 = 1
#End Region

#Region "方法"
    ''' <summary>
    ''' Loads the embedded font into unmanaged memory and registers it with a new private font
    ''' collection. Every routine draws its digits from that collection.
    ''' </summary>
    Public Sub New()
        '   必须的设计器调用
        '
        InitializeComponent()
        ' With Opaque set, the background is not erased before Paint. The round dial's bitmap is
        ' transparent outside the circle, so those corners keep whatever the surface already
        ' shows; this is why the setters clear it to the parent color first.
        Me.SetStyle(ControlStyles.Opaque, True) '消除背景
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
        myFonts = New Drawing.Text.PrivateFontCollection ' 这里必须新建，因为有可能有多个字体控件使用了当前程序集，如果使用myFonts.Clear()，那么只能加载一个自定义字体，因为上一个字体被删除了
        myFont = My.Resources.DS_DIGIB  ' 将字体装载到缓冲区
        ' AddMemoryFont reads from a pointer, so the bytes are copied into a block from
        ' AllocCoTaskMem. fontBuffer keeps that block's address in a field.
        fontBuffer = Marshal.AllocCoTaskMem(myFont.Length) '  分配必要的字节
        Marshal.Copy(myFont, 0, fontBuffer, myFont.Length) '   将字体从字节数组复制到非托管内存
        myFonts.AddMemoryFont(fontBuffer, myFont.Length)  ' 添加到字体集合
    End Sub

    ''' <summary>
    ''' Adds bit 5 (value 32) to the extended window style that the base class supplies and leaves
    ''' its other bits unchanged.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() _
                             As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = _
                                      MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or 1 << 5
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Picks the drawing routine from PType. Each routine builds and shows a complete frame, so a
    ''' change needs only this call.
    ''' </summary>
    Private Sub Redraw()
        If PType = Type_Num.Cricle Then
            Call Draw_Cricle()
        ElseIf PType = Type_Num.Square Then
            Call Draw_Square()
        ElseIf PType = Type_Num.Temperature Then
            Call Draw_Temperature()
        ElseIf PType = Type_Num.Level Then
            Call Draw_Level()
        Else
            Call Draw_Cricle()
        End If
    End Sub
#Region "圆的绘制"
    ''' <summary>
    ''' Fills a circle given by its center and radius, converted to the bounding square GDI+
    ''' expects. For example, center (100, 100) with radius 30 gives the rectangle (70, 70, 60, 60).
    ''' </summary>
    Private Sub FillCircle(ByVal G As Graphics, ByVal X0 As Int32, _
                         ByVal Y0 As Int32, ByVal radius As Int32, _
                         ByVal SBrush As SolidBrush)
        Dim myRectangle As New Rectangle(X0 - radius, _
            Y0 - radius, 2 * radius, 2 * radius)
        G.FillEllipse(SBrush, myRectangle)
    End Sub
    ''' <summary>
    ''' Outline version of FillCircle with the same conversion. The pen straddles the edge, so half
    ''' its width falls outside the radius.
    ''' </summary>
    Private Sub DrawCircle(ByVal G As Graphics, ByVal X0 As Int32, _
                           ByVal Y0 As Int32, ByVal radius As Int32, _
                           ByVal P As Pen)
        Dim myRectangle As New Rectangle(X0 - radius, _
                                         Y0 - radius, 2 * radius, 2 * radius)
        G.DrawEllipse(P, myRectangle)
    End Sub
#End Region


    ''' <summary>
    ''' Paints the round dial in layers from back to front: backplate and rings, ticks and labels,
    ''' logo, name, value, unit, pointer, hub, and finally a translucent highlight. It then shows
    ''' the frame through DrawImage.
    ''' </summary>
    Private Sub Draw_Cricle()
#Region "变量定义"
        Dim I As Int32
        Dim X1, Y1, X2, Y2 As Int32
        Dim Font As Font
        Dim strTmp As String
        Dim h As Int32
        Dim Scale As Int32
        Dim steps As Single
        Dim m As Single
        Dim myBrush As SolidBrush
        Dim FontSize As Single
        Const LayerBig As Int32 = 1
#End Region
        X0 = CInt(Me.Width / 2)
        Y0 = CInt(Me.Height / 2)
        ' The radius is the shorter side divided by 2.64. A 264-pixel control gives PointerR = 100
        ' and a backplate radius of 128; the 4-pixel rim pen reaches 130, inside the 132-pixel
        ' half-size.
        If Me.Height < Me.Width Then
            PointerR = CInt(Me.Height / 2.64)
        Else
            PointerR = CInt(Me.Width / 2.64)
        End If
        ' Major ticks run inward from PointerR to h, which is 0.8 of it. Minor ticks end at 1.1 h,
        ' so with PointerR 100, h is 80 and minor ticks end at 88.
        h = CInt(PointerR * 4 / 5)
        ' 定义刻度总数
        Scale = (PMax - PMin) \ PBigNum
        ' Scale is the label step, (PMax - PMin) / PBigNum rounded up. For 0..3000 in 6 divisions
        ' it is 500. For 0..1000 in 6 it is 1000 \ 6 = 166 plus 1 for the remainder, so the labels
        ' read 0, 167, ..., 1002 while the pointer still puts PMax on the last mark.
        If (PMax - PMin) Mod PBigNum > 0 Then Scale += 1
        ' steps is the number of degrees per major division, sweeping clockwise from PStart to
        ' PStop. With the defaults 210 and 330, 210 - 330 is not positive, so the sweep is 360 +
        ' 210 - 330 = 240 and steps = 40. Equal angles give a full 360-degree sweep.
        If (PStart - PStop > 0) Then
            steps = CSng((PStart - PStop) / PBigNum)
        Else
            steps = CSng((360 + PStart - PStop) / PBigNum)
        End If

        Dim MyBitmap As Bitmap
        MyBitmap = New Bitmap(Me.Width, Me.Height)
        ' Drawing goes to an off-screen bitmap the size of the control and is copied to the screen
        ' once at the end, so the face never appears half drawn.
        G = Graphics.FromImage(MyBitmap)
        G.SmoothingMode = SmoothingMode.AntiAlias

        ' Writes the backing field directly. Drawing while disabled therefore discards the stored
        ' value without going through the PValue setter.
        If Not PEnabled Then _PValue = 0

#Region "第一层,画底板"
        Dim SBrush As SolidBrush

        ' Dark backplate at 1.28 PointerR. The rings drawn over it use pen widths scaled by
        ' PointerR / 200, so they keep their proportions at any size.
        SBrush = New SolidBrush(Color.FromArgb(30, 30, 30))
        FillCircle(G, X0, Y0, CInt(PointerR * 1.28), SBrush)

        Dim P As New Pen(PCircleSideColor, CInt(8 * PointerR / 200))
        DrawCircle(G, X0, Y0, CInt(PointerR * 1.28), P)

        P = New Pen(Color.FromArgb(60, 60, 50), CInt(6 * PointerR / 200))
        DrawCircle(G, X0, Y0, CInt(PointerR * 1.17), P)

        P = New Pen(Color.FromArgb(45, 40, 50), CInt(1 * PointerR / 200))
        DrawCircle(G, X0, Y0, CInt(PointerR * 1.1), P)

#End Region

#Region "画刻度"

        For I = 0 To PBigNum * PSmallNum
            ' X2, Y2 is the outer end of the tick on the PointerR circle. Y is subtracted because
            ' screen Y grows downward.
            Y2 = CInt(Y0 - PointerR * System.Math.Sin((PStart - steps / PSmallNum * I) * Math.PI / 180))
            X2 = CInt(X0 + PointerR * System.Math.Cos((PStart - steps / PSmallNum * I) * Math.PI / 180))
            ' Every PSmallNum-th tick is major and gets a thicker amber line plus a number label.
            If I Mod PSmallNum = 0 Then

                Y1 = CInt(Y0 - h * LayerBig * System.Math.Sin((PStart - steps / PSmallNum * I) * Math.PI / 180))
                X1 = CInt(X0 + h * LayerBig * System.Math.Cos((PStart - steps / PSmallNum * I) * Math.PI / 180))
                G.DrawLine(New Pen(Color.FromArgb(220, 150, 0), CInt(10 * PointerR / 200)), _
                X2, Y2, X1, Y1)

                ' m counts major ticks from 1, so the label is PMin + Scale * (major index). With
                ' the defaults, tick I = 15 gives m = 4 and the label 1500.
                m = I \ PSmallNum + 1
                strTmp = CStr(Scale * (m - 1) + PMin)
                If PEnabled Then
                    myBrush = New SolidBrush(Color.White)
                Else
                    myBrush = New SolidBrush(Color.Gray)
                End If

                FontSize = CSng(25 * (PointerR / 200))
                Font = New Font("Arial", FontSize, FontStyle.Bold)
                Dim mySize As SizeF = G.MeasureString(strTmp, Font)
                ' The label center sits inside the major tick, at 0.78 h horizontally and 0.82 h
                ' vertically. It is then shifted by half the measured text size so the string is
                ' centered on that point.
                X1 = CInt(X0 + h * 0.78 * System.Math.Cos((PStart - steps / PSmallNum * I) * Math.PI / 180))
                Y1 = CInt(Y0 - h * 0.82 * System.Math.Sin((PStart - steps / PSmallNum * I) * Math.PI / 180))
                X1 = CInt(X1 - mySize.Width / 2)
                Y1 = CInt(Y1 - mySize.Height / 2)
                G.DrawString(strTmp, Font, myBrush, X1, Y1)

            Else
                ' Minor ticks run from PointerR inward to 1.1 h, so they are shorter than the
                ' major ticks, which reach h.
                Y1 = CInt(Y0 - h * 1.1 * System.Math.Sin((PStart - steps / PSmallNum * I) * Math.PI / 180))
                X1 = CInt(X0 + h * 1.1 * System.Math.Cos((PStart - steps / PSmallNum * I) * Math.PI / 180))
                If PEnabled Then
                    G.DrawLine(New Pen(Color.FromArgb(255, 255, 255), CInt(6 * PointerR / 200)), _
                    X2, Y2, X1, Y1)
                Else
                    G.DrawLine(New Pen(Color.Gray, CInt(6 * PointerR / 200)), _
                    X2, Y2, X1, Y1)

                End If

            End If
        Next

#End Region

#Region "LayerLogo"
        ' The logo's width is 70 / 200 of PointerR. Its height follows the bitmap's own
        ' height-to-width ratio, and it is centered 0.34 PointerR above the dial center.
        If (PDisplayLog = True) Then
            X1 = X0
            Y1 = CInt(Y0 - PointerR * 0.34)
            Dim BitmapLog As Bitmap = My.Resources.log
            Dim nowidth As Int32 = BitmapLog.Width 'logo原始宽,可以在图片属性高级中查到
            Dim noheight As Int32 = BitmapLog.Height
            Dim logoscale As Double = noheight / nowidth
            Dim imgWidth As Int32 = CInt(70 * (PointerR / 200))
            Dim imgHeight As Int32 = CInt(imgWidth * logoscale)
            X1 = CInt(X1 - imgWidth / 2)
            Y1 = CInt(Y1 - imgHeight / 2)
            G.DrawImage(BitmapLog, New Rectangle(X1, Y1, imgWidth, imgHeight))
        End If
#End Region

#Region "LayerName:标题绘制"
        ' The name is centered, both horizontally and vertically, on a point 0.95 PointerR below
        ' the center, in the lower part of the face.
        X1 = X0
        Y1 = CInt(Y0 + PointerR * 0.95)

        If PEnabled Then
            myBrush = New SolidBrush(PCircleNameUnitColor)
        Else
            myBrush = New SolidBrush(Color.Gray)
        End If
        FontSize = CSng(22 * (PointerR / 200))
        Font = New Font("Arial", FontSize, FontStyle.Bold)
        Dim mySize2 As SizeF = G.MeasureString(PName, Font)
        G.DrawString(PName, Font, myBrush, X1 - mySize2.Width / 2, Y1 - mySize2.Height / 2)
#End Region

#Region "LayerValue:数值绘制"
        ' The value text is centered only horizontally. Y1, 0.45 PointerR below the center, is its
        ' top edge, and it uses the embedded digit font at 60 / 200 of PointerR.
        X1 = X0
        Y1 = CInt(Y0 + PointerR * 0.45)
        If PEnabled Then
            myBrush = New SolidBrush(PCircleValueColor)
        Else
            myBrush = New SolidBrush(Color.Gray)
        End If
        FontSize = CSng(60 * (PointerR / 200))
        Font = New Font(myFonts.Families(0), FontSize, FontStyle.Bold)
        ' Order of checks: status 32767 shows "+++", then 32766 shows "###", then any negative
        ' value shows "---", otherwise the number. While disabled all three checks fail and the
        ' number, already 0, is shown. The measuring chain here and the drawing chain below must
        ' test in the same order so the text is centered by its own width.
        If (_Ecu = 32767) And PEnabled Then
            mySize2 = G.MeasureString("+++", Font)
        ElseIf (_Ecu = 32766) And PEnabled Then
            mySize2 = G.MeasureString("###", Font)
        ElseIf (_PValue < 0) And PEnabled Then
            mySize2 = G.MeasureString("---", Font)
        Else
            mySize2 = G.MeasureString(CStr(PValue), Font)
        End If

        X1 = CInt(X1 - mySize2.Width / 2)
        If (_Ecu = 32767) And PEnabled Then
            G.DrawString("+++", Font, myBrush, X1, Y1)
        ElseIf (_Ecu = 32766) And PEnabled Then
            G.DrawString("###", Font, myBrush, X1, Y1)
        ElseIf (_PValue < 0) And PEnabled Then
            G.DrawString("---", Font, myBrush, X1, Y1)
        Else
            G.DrawString(CStr(PValue), Font, myBrush, X1, Y1)
        End If
#End Region

#Region "LayerUnit:单位绘制"
        ' The unit is centered on a point 0.3 PointerR below the center, just above the value
        ' digits.
        X1 = X0
        Y1 = CInt(Y0 + PointerR * 0.3)
        If PEnabled Then
            myBrush = New SolidBrush(PCircleNameUnitColor)
        Else
            myBrush = New SolidBrush(Color.Gray)
        End If
        FontSize = CSng(25 * (PointerR / 200))
        Font = New Font("Arial", FontSize, FontStyle.Bold)
        mySize2 = G.MeasureString(PUnit, Font)
        G.DrawString(PUnit, Font, myBrush, X1 - mySize2.Width / 2, Y1 - mySize2.Height / 2)
#End Region

#Region "指针绘制"
        Dim radian As Double
        Dim leftRadian, rightRadian As Double
        ' At or above PMax, the pointer is pinned to the last mark. The fraction (PMax - PMin) /
        ' (PMax - PMin) is 1, so the angle is PStart - steps * PBigNum, which is -30 degrees with
        ' the defaults.
        If (_PValue / _Pbl >= _PMax) And PEnabled Then
            radian = PStart - steps * PBigNum * (PMax - PMin) / (PMax - PMin)
            Y2 = CInt(Y0 - PointerR * 0.95 * System.Math.Sin((radian) * Math.PI / 180))
            X2 = CInt(X0 + PointerR * 0.95 * System.Math.Cos((radian) * Math.PI / 180))

            ' The pointer is a thin triangle. Its tip lies 0.95 PointerR out along the value
            ' angle, and its two base points lie 0.049 PointerR to either side at right angles.
            ' With PointerR 100 the base is about 10 pixels wide and the tip 95 pixels out.
            leftRadian = radian - 90
            rightRadian = radian + 90
            ' 需要用到三角函数,需要把角度转为弧度
            Dim gp As New GraphicsPath
            Dim LastPoint, CurPoint As PointF
            CurPoint = New PointF(X2, Y2) '最后一个点
            LastPoint = New PointF(CSng(X0 + PointerR * 0.049 * System.Math.Cos(leftRadian * Math.PI / 180)), CSng(Y0 - PointerR * 0.049 * System.Math.Sin(leftRadian * Math.PI / 180))) ' 开始的点
            gp.AddLine(CurPoint, LastPoint)
            CurPoint = LastPoint
            LastPoint = New PointF(CSng(X0 + PointerR * 0.049 * System.Math.Cos(rightRadian * Math.PI / 180)), CSng(Y0 - PointerR * 0.049 * System.Math.Sin(rightRadian * Math.PI / 180))) ' 开始的点
            gp.AddLine(CurPoint, LastPoint)
            CurPoint = LastPoint
            LastPoint = New PointF(X2, Y2)
            gp.AddLine(CurPoint, LastPoint)

            Dim SB As SolidBrush
            Dim P1 As Pen
            SB = New SolidBrush(PPointerColor)
            P1 = New Pen(Color.Red, 1)
            G.DrawPath(P1, gp)
            G.FillPath(SB, gp)
            G.DrawLine(New Pen(Color.FromArgb(210, 0, 0), 1), X0, Y0, X2, Y2)

        ElseIf (_PValue / _Pbl <= _PMin) And PEnabled Then
            ' At or below PMin the fraction is 0, so the pointer rests on the start angle PStart.
            radian = PStart - steps * PBigNum * (PMin - PMin) / (PMax - PMin)
            Y2 = CInt(Y0 - PointerR * 0.95 * System.Math.Sin((radian) * Math.PI / 180))
            X2 = CInt(X0 + PointerR * 0.95 * System.Math.Cos((radian) * Math.PI / 180))

            leftRadian = radian - 90
            rightRadian = radian + 90
            ' 需要用到三角函数,需要把角度转为弧度
            Dim gp As New GraphicsPath
            Dim LastPoint, CurPoint As PointF
            CurPoint = New PointF(X2, Y2) '最后一个点
            LastPoint = New PointF(CSng(X0 + PointerR * 0.049 * System.Math.Cos(leftRadian * Math.PI / 180)), CSng(Y0 - PointerR * 0.049 * System.Math.Sin(leftRadian * Math.PI / 180))) ' 开始的点
            gp.AddLine(CurPoint, LastPoint)
            CurPoint = LastPoint
            LastPoint = New PointF(CSng(X0 + PointerR * 0.049 * System.Math.Cos(rightRadian * Math.PI / 180)), CSng(Y0 - PointerR * 0.049 * System.Math.Sin(rightRadian * Math.PI / 180))) ' 开始的点
            gp.AddLine(CurPoint, LastPoint)
            CurPoint = LastPoint
            LastPoint = New PointF(X2, Y2)
            gp.AddLine(CurPoint, LastPoint)

            Dim SB As SolidBrush
            Dim P1 As Pen
            SB = New SolidBrush(PPointerColor)
            P1 = New Pen(Color.Red, 1)
            G.DrawPath(P1, gp)
            G.FillPath(SB, gp)
            G.DrawLine(New Pen(Color.FromArgb(210, 0, 0), 1), X0, Y0, X2, Y2)

        ElseIf (_PValue / _Pbl > _PMin) And (_PValue / _Pbl < _PMax) And PEnabled Then
            radian = PStart - steps * PBigNum * (PValue / _Pbl - PMin) / (PMax - PMin)
            Y2 = CInt(Y0 - PointerR * 0.95 * System.Math.Sin((radian) * Math.PI / 180))
            X2 = CInt(X0 + PointerR * 0.95 * System.Math.Cos((radian) * Math.PI / 180))

            leftRadian = radian - 90
            rightRadian = radian + 90
            ' 需要用到三角函数,需要把角度转为弧度
            Dim gp As New GraphicsPath
            Dim LastPoint, CurPoint As PointF
            CurPoint = New PointF(X2, Y2) '最后一个点
            LastPoint = New PointF(CSng(X0 + PointerR * 0.049 * System.Math.Cos(leftRadian * Math.PI / 180)), CSng(Y0 - PointerR * 0.049 * System.Math.Sin(leftRadian * Math.PI / 180))) ' 开始的点
            gp.AddLine(CurPoint, LastPoint)
            CurPoint = LastPoint
            LastPoint = New PointF(CSng(X0 + PointerR * 0.049 * System.Math.Cos(rightRadian * Math.PI / 180)), CSng(Y0 - PointerR * 0.049 * System.Math.Sin(rightRadian * Math.PI / 180))) ' 开始的点
            gp.AddLine(CurPoint, LastPoint)
            CurPoint = LastPoint
            LastPoint = New PointF(X2, Y2)
            gp.AddLine(CurPoint, LastPoint)

            Dim SB As SolidBrush
            Dim P1 As Pen
            SB = New SolidBrush(PPointerColor)
            P1 = New Pen(Color.Red, 1)
            G.DrawPath(P1, gp)
            G.FillPath(SB, gp)
            G.DrawLine(New Pen(Color.FromArgb(210, 0, 0), 1), X0, Y0, X2, Y2)

        End If

        ' The hub is drawn after the pointer so it covers the triangle's base. It consists of a
        ' dark disc of 0.12 PointerR, two thin rings, and a pointer-colored dot of 0.09 PointerR.
        SBrush = New SolidBrush(Color.FromArgb(40, 40, 40))
        FillCircle(G, X0, Y0, CInt(PointerR * 0.12), SBrush)

        P = New Pen(Color.FromArgb(119, 91, 91), CInt(2 * PointerR / 200))
        DrawCircle(G, X0, Y0, CInt(PointerR * 0.12), P)

        P = New Pen(Color.FromArgb(88, 93, 87), CInt(2 * PointerR / 200))
        DrawCircle(G, X0, Y0, CInt(PointerR * 0.11), P)


        SBrush = New SolidBrush(PPointerColor)
        FillCircle(G, X0, Y0, CInt(PointerR * 0.09), SBrush)

#End Region

#Region "光照绘制"

        Dim path As New GraphicsPath
        Dim pgb As PathGradientBrush

        ' The highlight ellipse starts at the backplate's top-left corner, with def = 1.23
        ' PointerR, and spans def * PLightRange. Its gradient center sits def * sin 45 up and to
        ' the left of the dial center, moved by PLightPosX and PLightPosY.
        Dim def As Int32 = CInt(PointerR * 1.23)
        path.AddEllipse(X0 - def, Y0 - def, CInt(def * PLightRange), CInt(def * PLightRange))
        pgb = New PathGradientBrush(path)
        pgb.CenterPoint = New PointF(CSng(X0 - def * System.Math.Sin(45 * Math.PI / 180) + PLightPosX), CSng(Y0 - def * System.Math.Cos(45 * Math.PI / 180) + PLightPosY))
        ' The center color is white with alpha PLightStrength, fading to fully transparent white
        ' at the edge of the path.
        pgb.CenterColor = Color.FromArgb(PLightStrength, 255, 255, 255)
        pgb.SurroundColors = {Color.FromArgb(0, 255, 255, 255)}
        G.FillEllipse(pgb, X0 - def, Y0 - def, def * 2, def * 2)

#End Region

        ' Copies the finished bitmap to the control and disposes G and the bitmap.
        Call DrawImage(G, MyBitmap)

    End Sub

    ''' <summary>
    ''' Paints the square dial, a quarter-circle scale rising from the left (180 degrees) to the top
    ''' (90 degrees) around a pivot below and right of the center. It then draws the pointer, hub,
    ''' value, highlight and name, and shows the frame through DrawImage.
    ''' </summary>
    Private Sub Draw_Square()
#Region "变量定义"

        Dim I As Int32
        Dim X1, Y1, X2, Y2 As Int32
        Dim Font As Font
        Dim strTmp As String
        Const LayerBig As Int32 = 1
        Dim Scale As Int32
        Dim steps As Single
        Dim m As Single
        Dim myBrush As SolidBrush
        Const Layer0 As Double = 0.75
        Const Layer1 As Double = 0.83
        Dim lgBr As LinearGradientBrush
        Dim myLRec As Rectangle
        Dim C, C2 As Color
        Dim FontSize As Single
        Dim h As Int32
        Dim SquareR As Int32
#End Region

        ' The square fits the shorter side. Rounding it down to an even number keeps SquareR / 2
        ' whole, so the frame is placed symmetrically about X0, Y0.
        If Me.Height < Me.Width Then
            SquareR = Me.Height
        Else
            SquareR = Me.Width
        End If

        If SquareR Mod 2 <> 0 Then SquareR -= 1

        Scale = (PMax - PMin) \ PBigNum
        If (PMax - PMin) Mod PBigNum > 0 Then Scale += 1
        ' The scale always spans 90 degrees, so each major division is 90 / PBigNum degrees: 15
        ' with 6 divisions. PStart and PStop play no part here.
        steps = CSng(90 / PBigNum)

        Dim MyBitmap As Bitmap
        MyBitmap = New Bitmap(Me.Width, Me.Height)
        G = Graphics.FromImage(MyBitmap)
        G.SmoothingMode = SmoothingMode.AntiAlias
        X0 = CInt(Me.Width / 2)
        Y0 = CInt(Me.Height / 2)
        If Not PEnabled Then _PValue = 0
#Region "画边框"
        Dim W2, H2 As Int32
        Dim SBrush As SolidBrush
        ' Three nested squares make the bezel: the full SquareR in PSquareSideColor, 0.95 of it in
        ' light gray, and 0.89 in white. Widths are rounded down to even numbers so each inset is
        ' centered exactly.
        SBrush = New SolidBrush(PSquareSideColor)
        W2 = SquareR
        H2 = SquareR
        myLRec = New Rectangle(CInt(X0 - W2 / 2), CInt(Y0 - H2 / 2), W2, H2)
        G.FillRectangle(SBrush, myLRec)

        SBrush = New SolidBrush(Color.FromArgb(200, 200, 200))
        W2 = CInt(SquareR * 0.95)
        H2 = CInt(SquareR * 0.95)
        If W2 Mod 2 <> 0 Then W2 -= 1
        If H2 Mod 2 <> 0 Then H2 -= 1
        myLRec = New Rectangle(CInt(X0 - W2 / 2), CInt(Y0 - H2 / 2), W2, H2)
        G.FillRectangle(SBrush, myLRec)

        SBrush = New SolidBrush(Color.FromArgb(255, 255, 255))
        W2 = CInt(SquareR * 0.89)
        H2 = CInt(SquareR * 0.89)
        If W2 Mod 2 <> 0 Then W2 -= 1
        If H2 Mod 2 <> 0 Then H2 -= 1
        myLRec = New Rectangle(CInt(X0 - W2 / 2), CInt(Y0 - H2 / 2), W2, H2)
        G.FillRectangle(SBrush, myLRec)


        ' The pie's bounding square is SquareR / 1.5 wide and centered on the bottom-right corner
        ' of the frame. Starting at 180 degrees and sweeping 90 paints the quarter that lies
        ' inside the face. With SquareR 200 this is a 133-pixel square centered at X0 + 100, Y0 +
        ' 100.
        If (PSquareDisplayPie = True) Then
            SBrush = New SolidBrush(Color.FromArgb(PSquarePieColorAlpha, PSquarePieColor))
            W2 = CInt(SquareR / 1.5)
            H2 = CInt(SquareR / 1.5)
            X1 = CInt(X0 + SquareR / 2)
            Y1 = CInt(Y0 + SquareR / 2)
            myLRec = New Rectangle(CInt(X1 - W2 / 2), CInt(Y1 - H2 / 2), W2, H2)
            G.FillPie(SBrush, myLRec, 180, 90)
        End If

#End Region

#Region "刻度绘制"

        ' The scale radius is 0.75 SquareR, and ticks start at 0.83 of it. SquareR 200 gives
        ' PointerR 150 and h = CInt(124.5) = 124, since VB rounds halves to even.
        PointerR = CInt(SquareR * Layer0)
        h = CInt(PointerR * Layer1)
        Dim X3 As Int32
        Dim Y3 As Int32
        ' The pivot X3, Y3 sits half a radius right of and below the center, so a 90-degree arc of
        ' radius PointerR stays inside the square.
        X3 = CInt(X0 + PointerR / 2)
        Y3 = CInt(Y0 + PointerR / 2)
        For I = 0 To PBigNum * PSmallNum
            X2 = CInt(X3 + PointerR * System.Math.Cos((180 - steps / PSmallNum * I) * Math.PI / 180))
            Y2 = CInt(Y3 - PointerR * System.Math.Sin((180 - steps / PSmallNum * I) * Math.PI / 180))
            If I Mod PSmallNum = 0 Then
                X1 = CInt(X3 + h * LayerBig * System.Math.Cos((180 - steps / PSmallNum * I) * Math.PI / 180))
                Y1 = CInt(Y3 - h * LayerBig * System.Math.Sin((180 - steps / PSmallNum * I) * Math.PI / 180))

                G.DrawLine(New Pen(Color.FromArgb(220, 150, 40), CInt(6 * PointerR / 200)), _
                X2, Y2, X1, Y1)

                m = I \ PSmallNum + 1
                strTmp = CStr(Scale * (m - 1) + PMin)

                If PEnabled Then
                    myBrush = New SolidBrush(Color.FromArgb(0, 0, 0))
                Else
                    myBrush = New SolidBrush(Color.Gray)

                End If


                FontSize = CSng(15 * (PointerR / 200))
                Font = New Font("Arial", FontSize, FontStyle.Bold)
                Dim mySize As SizeF = G.MeasureString(strTmp, Font)
                ' Labels are centered on a point at 0.88 h, inside the tick marks.
                X1 = CInt(X3 + h * 0.88 * System.Math.Cos((180 - steps / PSmallNum * I) * Math.PI / 180))
                Y1 = CInt(Y3 - h * 0.88 * System.Math.Sin((180 - steps / PSmallNum * I) * Math.PI / 180))
                X1 = CInt(X1 - mySize.Width / 2)
                Y1 = CInt(Y1 - mySize.Height / 2)
                G.DrawString(strTmp, Font, myBrush, X1, Y1)

            Else
                ' Minor ticks run from PointerR inward to 1.09 h, so they are shorter than the
                ' major ticks, which reach h.
                X1 = CInt(X3 + h * (1.09) * System.Math.Cos((180 - steps / PSmallNum * I) * Math.PI / 180))
                Y1 = CInt(Y3 - h * (1.09) * System.Math.Sin((180 - steps / PSmallNum * I) * Math.PI / 180))
                If PEnabled Then
                    G.DrawLine(New Pen(Color.FromArgb(0, 0, 0), CInt(3 * PointerR / 200)), _
                   X2, Y2, X1, Y1)
                Else
                    G.DrawLine(New Pen(Color.Gray, CInt(3 * PointerR / 200)), _
                   X2, Y2, X1, Y1)
                End If
            End If
        Next

#End Region

#Region "LayerUnit:单位绘制"
        ' The unit is centered inside the arc, 0.25 PointerR left of the pivot and 0.3 PointerR
        ' above it.
        X1 = CInt(X3 - PointerR * 0.25)
        Y1 = CInt(Y3 - PointerR * 0.3)
        If PEnabled Then
            myBrush = New SolidBrush(PSquareNameUnitColor)
        Else
            myBrush = New SolidBrush(Color.Gray)
        End If

        FontSize = CSng(24 * (PointerR / 200))
        Font = New Font("Arial", FontSize, FontStyle.Bold)
        Dim mySize2 As SizeF = G.MeasureString(PUnit, Font)
        G.DrawString(PUnit, Font, myBrush, X1 - mySize2.Width / 2, Y1 - mySize2.Height / 2)
#End Region

#Region "指针"
        Dim radian As Double
        Dim X4, Y4 As Int32
        Dim rightRadian, leftRadian As Double
        Dim path2 As GraphicsPath
        Dim myP As Pen
        Dim pt1, pt2 As PointF
        ' The angle uses PValue directly, not divided by _Pbl, and is not limited to the scale.
        ' With a 0..3000 range, 1500 gives 135 degrees and 3600 gives 72, past the last mark at
        ' 90.
        radian = 180 - steps * PBigNum * (PValue - PMin) / (PMax - PMin)
        X4 = CInt(X3 + PointerR * 0.95 * System.Math.Cos(radian * Math.PI / 180))
        Y4 = CInt(Y3 - PointerR * 0.95 * System.Math.Sin(radian * Math.PI / 180))
        leftRadian = radian - 90
        rightRadian = radian + 90
        ' 需要用到三角函数,需要把角度转为弧度
        path2 = New GraphicsPath
        ' Same triangle shape as the round dial's pointer, but with a narrower base: 0.025
        ' PointerR to each side of the pivot.
        pt1 = New PointF(X4, Y4) '最后一个点
        pt2 = New PointF(CSng(X3 + PointerR * 0.025 * System.Math.Cos(leftRadian * Math.PI / 180)), CSng(Y3 - PointerR * 0.025 * System.Math.Sin(leftRadian * Math.PI / 180))) ' 开始的点
        path2.AddLine(pt1, pt2)
        pt1 = pt2
        pt2 = New PointF(CSng(X3 + PointerR * 0.025 * System.Math.Cos(rightRadian * Math.PI / 180)), CSng(Y3 - PointerR * 0.025 * System.Math.Sin(rightRadian * Math.PI / 180))) ' 开始的点
        path2.AddLine(pt1, pt2)
        pt1 = pt2
        pt2 = New PointF(X4, Y4)
        path2.AddLine(pt1, pt2)
        myBrush = New SolidBrush(PPointerColor)
        myP = New Pen(Color.Red, 1)
        G.DrawPath(myP, path2)
        G.FillPath(myBrush, path2)
        G.DrawLine(New Pen(Color.FromArgb(210, 0, 0), 1), X3, Y3, X4, Y4)
#End Region

#Region "画中间突出图形"
        ' The hub is an ellipse of radius 0.08 PointerR with a 45-degree gradient from
        ' PSquareCircleColor to a shade that Common.StepColor derives from it. A pointer-colored
        ' dot of 0.056 PointerR sits on top.
        C = PSquareCircleColor
        C2 = Common.StepColor(C, 20)

        W2 = CInt(PointerR * 0.08)

        myLRec = New Rectangle(X3 - W2, Y3 - W2, W2 * 2, W2 * 2)

        lgBr = New LinearGradientBrush(myLRec, C, C2, 45)
        G.FillEllipse(lgBr, myLRec)

        SBrush = New SolidBrush(PPointerColor)
        FillCircle(G, X3, Y3, CInt(PointerR * 0.056), SBrush)
#End Region

#Region "画当前值"
        ' The value text sits right of and below the center. With SquareR 200, its horizontal
        ' middle is at X0 + 17.5 and its top at Y0 + 60.
        X1 = CInt(X0 + SquareR / 4 * 0.35)
        Y1 = CInt(Y0 + SquareR / 2 * 0.6)

        If PEnabled Then
            myBrush = New SolidBrush(PSquareValueColor)
        Else
            myBrush = New SolidBrush(Color.Gray)
        End If


        FontSize = CSng(30 * (PointerR / 200))

        Font = New Font(myFonts.Families(0), FontSize, FontStyle.Bold)

        ' Here the out-of-range marks come from OutRange, not from the status code and the value's
        ' sign as on the round dial.
        If (OutRange = _OutRange.MoreThan) And PEnabled Then
            mySize2 = G.MeasureString("+++", Font)
            G.DrawString("+++", Font, myBrush, X1 - mySize2.Width / 2, Y1)
        ElseIf (OutRange = _OutRange.LessThan) And PEnabled Then
            mySize2 = G.MeasureString("---", Font)
            G.DrawString("---", Font, myBrush, X1 - mySize2.Width / 2, Y1)
        Else
            mySize2 = G.MeasureString(CStr(PValue), Font)
            G.DrawString(CStr(PValue), Font, myBrush, X1 - mySize2.Width / 2, Y1)
        End If

#End Region

#Region "亮度层,一个全程,一个指针处有亮点"
        Dim GraphicsPath1 As GraphicsPath
        Dim PathGradientBrush1 As PathGradientBrush
        Dim widthh As Int32
        Dim heightt As Int32
        ' The highlight covers the 0.95 square, with its gradient center on the square's top-left
        ' corner, so the light fades from that corner across the face.
        GraphicsPath1 = New GraphicsPath()
        widthh = CInt(SquareR * 0.95)
        heightt = CInt(SquareR * 0.95)
        X1 = CInt(X0 - widthh / 2)
        Y1 = CInt(Y0 - heightt / 2)
        myLRec = New Rectangle(X1, Y1, widthh, heightt)
        GraphicsPath1.AddRectangle(myLRec)
        PathGradientBrush1 = New PathGradientBrush(GraphicsPath1)
        PathGradientBrush1.CenterPoint = New PointF(X1, Y1)
        PathGradientBrush1.CenterColor = Color.FromArgb(PLightStrength, 255, 255, 255)
        PathGradientBrush1.SurroundColors = {Color.FromArgb(0, 255, 255, 255)}
        G.FillRectangle(PathGradientBrush1, myLRec)
#End Region

#Region "画底部的标题"
        ' The name is drawn from the top-left of a box 0.85 by 0.88 of SquareR, pushed down by
        ' half its own height so it clears the bezel.
        widthh = CInt(SquareR * 0.85)
        heightt = CInt(SquareR * 0.88)
        X1 = CInt(X0 - widthh / 2)
        Y1 = CInt(Y0 - heightt / 2)
        If PEnabled Then
            myBrush = New SolidBrush(PSquareNameUnitColor)
        Else
            myBrush = New SolidBrush(Color.Gray)

        End If
        FontSize = CSng(16 * (PointerR / 200))
        Font = New Font("Arial", FontSize, FontStyle.Bold)
        mySize2 = G.MeasureString(PName, Font)
        G.DrawString(PName, Font, myBrush, X1, Y1 + mySize2.Height / 2)
#End Region

        Call DrawImage(G, MyBitmap)
    End Sub

    ''' <summary>
    ''' Paints the level gauge in order: background, a vertical tube filled from the bottom in
    ''' proportion to PValue read as a percentage, a base block, the name below, the value with its
    ''' unit above, and a corner highlight. It then shows the frame.
    ''' </summary>
    Private Sub Draw_Level()

#Region "变量定义"

        Dim X1, Y1 As Int32
        Dim Font As Font
        Dim myBrush As SolidBrush
        Dim lgBr As LinearGradientBrush
        Dim C, C2 As Color
        Dim FontSize As Single
        Dim left, top, w1, h1 As Int32
        Dim myRec, myRec0, myRec2 As Rectangle
        Dim myPen As Pen
        Dim myHB As HatchBrush
        Dim ratio As Double
        Dim myPath As GraphicsPath
        Dim pathGdBr As PathGradientBrush
        Dim h As Int32


#End Region


        ' The tube takes 0.7 of the height, and X0, Y0 is its top-left corner. Dividing the spare
        ' height by 2.1 instead of 2 lifts the tube slightly: a height of 200 gives h = 140 and Y0
        ' = CInt(28.57) = 29, so the tube spans 29 to 169.
        h = CInt(Me.Height * 0.7)
        Dim MyBitmap As Bitmap
        MyBitmap = New Bitmap(Me.Width, Me.Height)
        G = Graphics.FromImage(MyBitmap)
        G.SmoothingMode = SmoothingMode.AntiAlias
        X0 = CInt(Me.Width / 2 - PBarGraphwidth / 2)
        Y0 = CInt((Me.Height - h) / 2.1)
        If Not PEnabled Then _PValue = 0

        ' For the 3D background, the full area gets a horizontal gradient between
        ' PBarGraphBackcolor and a shade that Common.StepColor derives from it. An area inset by 4
        ' pixels then gets the reverse gradient, leaving a 4-pixel bevel.
        If PBarGraphDisplay3D Then
            left = 0
            top = 0
            w1 = Me.Width
            h1 = Me.Height
            myRec = New Rectangle(left, top, w1, h1)

            C = PBarGraphBackcolor
            C2 = Common.StepColor(C, 40)
            lgBr = New LinearGradientBrush(myRec, C, C2, 180)
            G.FillRectangle(lgBr, myRec)

            left = 4
            top = 4
            w1 = Me.Width - 8
            h1 = Me.Height - 8
            myRec = New Rectangle(left, top, w1, h1)

            lgBr = New LinearGradientBrush(myRec, C2, C, 180)
            G.FillRectangle(lgBr, myRec)
        Else
            ' The flat style also sets the control's own BackColor to match.
            Me.BackColor = PBarGraphBackcolor
            left = 0
            top = 0
            w1 = Me.Width
            h1 = Me.Height
            myRec = New Rectangle(left, top, w1, h1)

            myBrush = New SolidBrush(PBarGraphBackcolor)
            G.FillRectangle(myBrush, myRec)

        End If

        left = X0
        top = Y0
        w1 = CInt(PBarGraphwidth)
        h1 = h
        myRec = New Rectangle(left, top, w1, h1)

        C = PLevelBarcolor
        C2 = Common.StepColor(C, 40)
        If (PLevelBarDisplay3D = True) Then

            lgBr = New LinearGradientBrush(myRec, C2, C, 180)
            G.FillRectangle(lgBr, myRec)

            lgBr = New LinearGradientBrush(myRec, C, C2, 180)
            G.FillRectangle(lgBr, myRec)

        Else
            myBrush = New SolidBrush(PLevelBarcolor)
            G.FillRectangle(myBrush, myRec)

        End If



        ' PValue is read as a percentage of the tube, independent of PMin and PMax. ratio is
        ' clamped to 0..1 and sets only the fill color; the rectangle itself uses PValue directly.
        ratio = PValue / 100
        If (ratio > 1.0) Then ratio = 1.0
        If (ratio < 0.0) Then ratio = 0.0

        left = X0
        ' The fill rises from the bottom. PValue 25 with h 140 gives top = Y0 + 105 and a height
        ' of 35.
        top = CInt(Y0 + (100 - PValue) / 100 * h)
        w1 = CInt(PBarGraphwidth)
        h1 = CInt(PValue / 100 * h)
        myRec2 = New Rectangle(left, top, w1, h1)

        ' The color runs from red at 0 toward a blue-green at 100. Ratio 0.25 gives (CInt(191.25),
        ' CInt(37.5), CInt(57.5)) = (191, 38, 58), since VB rounds halves to even.
        myBrush = New SolidBrush(Color.FromArgb(CInt(255 * (1 - ratio)), CInt(150 * ratio), CInt(230 * ratio)))
        G.FillRectangle(myBrush, myRec2)

        ' Dashed horizontal azure lines on a transparent background are laid over the whole tube
        ' as graduation marks, followed by the tube's outline.
        myHB = New HatchBrush(HatchStyle.DashedHorizontal, Color.Azure, Color.FromArgb(0, 255, 255, 255))
        G.FillRectangle(myHB, myRec)

        myPen = New Pen(PLevelSidecolor)
        G.DrawRectangle(myPen, myRec)

        ' 底部
        left = CInt(X0 - PBarGraphwidth / 2)
        top = Y0 + h
        w1 = CInt(PBarGraphwidth * 2)
        h1 = CInt(PBarGraphwidth / 2)
        ' The base block is twice the tube width and half of it high, centered under the tube and
        ' starting at its bottom edge. It is shaded with two horizontal gradients of a fixed
        ' orange.
        myRec = New Rectangle(left, top, w1, h1)

        myBrush = New SolidBrush(Color.FromArgb(200, 200, 200))
        G.DrawRectangle(myPen, myRec)

        C = Color.FromArgb(250, 150, 80)
        C2 = Common.StepColor(C, 20)
        lgBr = New LinearGradientBrush(myRec, C2, C, LinearGradientMode.Horizontal)
        G.FillRectangle(lgBr, myRec)

        lgBr = New LinearGradientBrush(myRec, C, C2, LinearGradientMode.Horizontal)
        G.FillRectangle(lgBr, myRec)

        ' The name is centered under the base. A height of 200 and a width of 12 give Y1 = CInt(29
        ' + 140 + 6 + 4.2) = 179.
        X1 = CInt(X0 + PBarGraphwidth / 2)
        Y1 = CInt(Y0 + h + PBarGraphwidth / 2 + 6 * (h / 200))

        ' Font sizes scale with 0.75 of the control height. A height of 200 gives 150, so the name
        ' font is 7.5 points and the value font 15.
        PointerR = CInt(Me.Height * 0.75)
        If PEnabled Then
            myBrush = New SolidBrush(PBarGraphFontColor)
        Else
            myBrush = New SolidBrush(Color.Gray)
        End If
        FontSize = CSng(10 * (PointerR / 200))
        Font = New Font("Arial", FontSize, FontStyle.Bold)
        Dim mySize2 As SizeF = G.MeasureString(PName, Font)
        G.DrawString(PName, Font, myBrush, X1 - mySize2.Width / 2, Y1)


        PointerR = CInt(Me.Height * 0.75)
        If PEnabled Then
            myBrush = New SolidBrush(PBarGraphFontColor)
        Else
            myBrush = New SolidBrush(Color.Gray)
        End If


        FontSize = CSng(20 * (PointerR / 200))
        Font = New Font(myFonts.Families(0), FontSize, FontStyle.Bold)

        X1 = CInt(X0 + PBarGraphwidth / 2)
        Y1 = Y0

        ' The value and unit are drawn as one string, centered over the tube with its bottom edge
        ' on the tube's top.
        If (OutRange = _OutRange.MoreThan) And PEnabled Then
            mySize2 = G.MeasureString("+++" & PUnit, Font)
            G.DrawString("+++" & PUnit, Font, myBrush, X1 - mySize2.Width / 2, Y1 - mySize2.Height)
        ElseIf (OutRange = _OutRange.LessThan) And PEnabled Then
            mySize2 = G.MeasureString("---" & PUnit, Font)
            G.DrawString("---" & PUnit, Font, myBrush, X1 - mySize2.Width / 2, Y1 - mySize2.Height)
        Else
            mySize2 = G.MeasureString(CStr(PValue) & PUnit, Font)
            G.DrawString(CStr(PValue) & PUnit, Font, myBrush, X1 - mySize2.Width / 2, Y1 - mySize2.Height)
        End If

        ' The highlight rectangle is the size of the control, offset so its top-left corner lies
        ' half a control width left of and half a height above the tube's top-left corner. The
        ' gradient is brightest at that corner.
        myPath = New GraphicsPath()
        w1 = Me.Width
        h1 = Me.Height
        left = CInt(X0 - w1 / 2)
        top = CInt(Y0 - h1 / 2)
        myRec0 = New Rectangle(left, top, w1, h1)
        myPath.AddRectangle(myRec0)
        pathGdBr = New PathGradientBrush(myPath)
        pathGdBr.CenterPoint = New PointF(left, top)
        pathGdBr.CenterColor = Color.FromArgb(PLightStrength, 255, 255, 255)
        pathGdBr.SurroundColors = {Color.FromArgb(0, 255, 255, 255)}
        G.FillRectangle(pathGdBr, myRec0)

        Call DrawImage(G, MyBitmap)

    End Sub


    ''' <summary>
    ''' Paints the thermometer in order: background, tube, a tick scale with labels to its right,
    ''' and a red column whose height follows PValue / _Pbl between PMin and PMax. It then draws the
    ''' value with its unit above and a corner highlight, and shows the frame.
    ''' </summary>
    Private Sub Draw_Temperature()

#Region "变量定义"

        Dim I As Int32
        Dim X1, Y1, X2, Y2 As Int32
        Dim Font As Font
        Dim myBrush As SolidBrush
        Dim lgBr As LinearGradientBrush
        Dim C, C2 As Color
        Dim FontSize As Single
        Dim left, top, w1, h1 As Int32
        Dim myRec, myRec0 As Rectangle
        Dim myPen As Pen
        Dim LayerS As Double
        Dim ValueS As Int32
        Dim Cscale As Double
        Dim Cs As Int32
        Dim m As Int32
        Dim myPath As GraphicsPath
        Dim pathGdBr As PathGradientBrush
        Dim h As Int32
#End Region
        ' The tube takes 0.68 of the height and sits left of center, at width / 2.5, leaving room
        ' for the labels. X0, Y0 is its top-left corner.
        h = CInt(Me.Height * 0.68)
        Dim MyBitmap As Bitmap
        MyBitmap = New Bitmap(Me.Width, Me.Height)
        G = Graphics.FromImage(MyBitmap)
        G.SmoothingMode = SmoothingMode.AntiAlias
        X0 = CInt(Me.Width / 2.5 - PBarGraphwidth / 2)
        Y0 = CInt((Me.Height - h) / 2.3)
        If Not PEnabled Then _PValue = 0

        If PBarGraphDisplay3D Then
            left = 0
            top = 0
            w1 = Me.Width
            h1 = Me.Height
            myRec = New Rectangle(left, top, w1, h1)

            C = PBarGraphBackcolor
            C2 = Common.StepColor(C, 40)
            lgBr = New LinearGradientBrush(myRec, C, C2, 180)
            G.FillRectangle(lgBr, myRec)

            left = 4
            top = 4
            w1 = Me.Width - 8
            h1 = Me.Height - 8
            myRec = New Rectangle(left, top, w1, h1)

            lgBr = New LinearGradientBrush(myRec, C2, C, 180)
            G.FillRectangle(lgBr, myRec)
        Else
            Me.BackColor = PBarGraphBackcolor
            left = 0
            top = 0
            w1 = Me.Width
            h1 = Me.Height
            myRec = New Rectangle(left, top, w1, h1)

            myBrush = New SolidBrush(PBarGraphBackcolor)
            G.FillRectangle(myBrush, myRec)

        End If

        left = X0
        top = Y0
        w1 = CInt(PBarGraphwidth)
        h1 = h
        myRec = New Rectangle(left, top, w1, h1)

        C = PTemperatureBarcolor
        C2 = Common.StepColor(C, 20)
        ' The tube gets two gradients at angle 0 between PTemperatureBarcolor and a shade derived
        ' by Common.StepColor, then an outline in PTemperatureSidecolor.
        lgBr = New LinearGradientBrush(myRec, C2, C, 0)
        G.FillRectangle(lgBr, myRec)

        lgBr = New LinearGradientBrush(myRec, C, C2, 0)
        G.FillRectangle(lgBr, myRec)

        myPen = New Pen(PTemperatureSidecolor)
        G.DrawRectangle(myPen, myRec)

        X1 = X0
        ' The name goes below the tube, one tube width plus 12 / 200 of h under its bottom. It is
        ' shifted left from the tube's left edge by a quarter of its own width.
        Y1 = CInt(Y0 + h + PBarGraphwidth + 12 * (h / 200))

        PointerR = CInt(Me.Height * 0.75)
        If PEnabled Then
            myBrush = New SolidBrush(PBarGraphFontColor)
        Else
            myBrush = New SolidBrush(Color.Gray)
        End If
        FontSize = CSng(10 * (PointerR / 200))
        Font = New Font("Arial", FontSize, FontStyle.Bold)
        Dim mySize2 As SizeF = G.MeasureString(PName, Font)
        G.DrawString(PName, Font, myBrush, X1 - mySize2.Width / 4, Y1)
        ' The scale spans LayerS, which is h minus half the tube width, split into ValueS =
        ' PBigNum * PSmallNum steps. A height of 200 and a width of 12 give h 136, LayerS 130, 30
        ' steps and Cscale of about 4.33 pixels per step.
        LayerS = h - PBarGraphwidth / 2
        ValueS = PBigNum * PSmallNum
        Cscale = LayerS / ValueS

        Cs = CInt(PBarGraphwidth)
        If PEnabled Then
            myPen = New Pen(Color.FromArgb(255, 255, 255))
            myBrush = New SolidBrush(Color.FromArgb(255, 255, 255))
        Else
            myPen = New Pen(Color.Gray)
            myBrush = New SolidBrush(Color.Gray)
        End If


        FontSize = CSng(10 * (Me.Height * 0.75 / 200))
        Font = New Font("Arial", FontSize, FontStyle.Bold)
        For I = 0 To ValueS
            X1 = CInt(X0 + PBarGraphwidth)
            Y1 = CInt(Y0 + (ValueS - I) * Cscale)
            If (I Mod PSmallNum = 0) Then
                X2 = X1 + Cs
                Y2 = Y1

                G.DrawLine(myPen, X1, Y1, X2, Y2)
                ' Labels interpolate between PMin and PMax instead of stepping by a rounded scale.
                ' With 0..3000 and 30 steps, tick 15 reads 1500.
                m = CInt((PMax - PMin) / ValueS * I + PMin)

                mySize2 = G.MeasureString(CStr(m), Font)

                ' Dividing by 2.2 rather than 2 places the label's middle slightly below the tick.
                G.DrawString(CStr(m), Font, myBrush, X2 + 1, CSng(Y2 - mySize2.Height / 2.2))
            Else
                X2 = CInt(X1 + Cs / 2)
                Y2 = Y1

                G.DrawLine(myPen, X1, Y1, X2, Y2)

            End If

        Next


        ' The red column starts at the scale bottom on the tube's center line and uses a pen a
        ' third of the tube width. Above PMax it takes the full LayerS height, since (PMax - PMin)
        ' / (PMax - PMin) is 1.
        If (PValue / _Pbl > PMax) Then
            If (PMax > PMin) Then
                X1 = CInt(X0 + PBarGraphwidth / 2)
                Y1 = CInt(Y0 + ValueS * Cscale)
                X2 = X1
                If (PMax > PMax) Then
                    Y2 = CInt(Y1 - PMin / (PMax - PMin) * LayerS)
                Else
                    Y2 = CInt(Y1 - (PMax - PMin) / (PMax - PMin) * LayerS)
                End If

                myPen = New Pen(Color.FromArgb(255, 0, 0), CSng(PBarGraphwidth / 3))
                G.DrawLine(myPen, X1, Y1, X2, Y2)
            End If
        ElseIf (PValue / _Pbl < PMin) Then
            If (PMax > PMin) Then
                X1 = CInt(X0 + PBarGraphwidth / 2)
                Y1 = CInt(Y0 + ValueS * Cscale)
                X2 = X1
                If (PValue > PMax) Then
                    Y2 = CInt(Y1 - PMin / (PMax - PMin) * LayerS)
                Else
                    Y2 = CInt(Y1 - (PMin - PMin) / (PMax - PMin) * LayerS)
                End If

                myPen = New Pen(Color.FromArgb(255, 0, 0), CSng(PBarGraphwidth / 3))
                ' 画一个笔，粗细为PBarGraphwidth / 3
                G.DrawLine(myPen, X1, Y1, X2, Y2)
                ' 从起始点X1,Y1过度到X2,Y2，颜色是
                ' Color.FromArgb(255, 0, 0)中， DrawLine画出了红色的那根分割线 
            End If
        Else
            ' In range, the column is proportional: 1500 of 0..3000 with LayerS 130 gives Y2 = Y1
            ' - 65. PMax must exceed PMin for any column to be drawn.
            If (PMax > PMin) Then
                X1 = CInt(X0 + PBarGraphwidth / 2)
                Y1 = CInt(Y0 + ValueS * Cscale)
                X2 = X1
                If (PValue / _Pbl > PMax) Then
                    Y2 = CInt(Y1 - PMin / (PMax - PMin) * LayerS)
                Else
                    Y2 = CInt(Y1 - (PValue / _Pbl - PMin) / (PMax - PMin) * LayerS)
                End If

                myPen = New Pen(Color.FromArgb(255, 0, 0), CSng(PBarGraphwidth / 3))
                G.DrawLine(myPen, X1, Y1, X2, Y2)
            End If
        End If


        If PEnabled Then
            myBrush = New SolidBrush(PBarGraphFontColor)
        Else
            myBrush = New SolidBrush(Color.Gray)
        End If

        FontSize = CSng(20 * (Me.Height * 0.75 / 200))
        Font = New Font(myFonts.Families(0), FontSize, FontStyle.Bold)


        X1 = CInt(X0 + PBarGraphwidth / 2)
        Y1 = Y0

        ' Same order of checks as the round dial: status 32767, then 32766, then a negative value,
        ' then the number. Each mark is followed by PUnit.
        If (_Ecu = 32767) And PEnabled Then
            mySize2 = G.MeasureString("+++" & PUnit, Font)
            G.DrawString("+++" & PUnit, Font, myBrush, X1 - mySize2.Width / 2, Y1 - mySize2.Height)
        ElseIf (_Ecu = 32766) And PEnabled Then
            mySize2 = G.MeasureString("###" & PUnit, Font)
            G.DrawString("###" & PUnit, Font, myBrush, X1 - mySize2.Width / 2, Y1 - mySize2.Height)
        ElseIf (_PValue < 0) And PEnabled Then
            mySize2 = G.MeasureString("---" & PUnit, Font)
            G.DrawString("---" & PUnit, Font, myBrush, X1 - mySize2.Width / 2, Y1 - mySize2.Height)
        Else
            mySize2 = G.MeasureString(CStr(PValue) & PUnit, Font)
            ' The plain number is shifted left by a third of its width, not half as the marks
            ' above are.
            G.DrawString(CStr(PValue) & PUnit, Font, myBrush, X1 - mySize2.Width / 3, Y1 - mySize2.Height)
        End If


        ' Same corner highlight as the level gauge, placed relative to the tube's top-left corner.
        myPath = New GraphicsPath()
        w1 = Me.Width
        h1 = Me.Height
        left = CInt(X0 - w1 / 2)
        top = CInt(Y0 - h1 / 2)
        myRec0 = New Rectangle(left, top, w1, h1)
        myPath.AddRectangle(myRec0)
        pathGdBr = New PathGradientBrush(myPath)
        pathGdBr.CenterPoint = New PointF(left, top)
        pathGdBr.CenterColor = Color.FromArgb(PLightStrength, 255, 255, 255)
        pathGdBr.SurroundColors = {Color.FromArgb(0, 255, 255, 255)}
        G.FillRectangle(pathGdBr, myRec0)

        Call DrawImage(G, MyBitmap)

    End Sub


    ''' <summary>
    ''' Copies the finished bitmap onto the control at (0, 0) through a Graphics created for this
    ''' call. It then disposes that Graphics, the drawing Graphics and the bitmap, so neither
    ''' argument may be used afterwards. Every tenth frame it forces a garbage collection, since
    ''' each frame creates many brushes, pens and fonts.
    ''' </summary>
    Private Sub DrawImage(ByRef G As Graphics, ByRef bmp As Bitmap)

        Dim CG As Graphics = Me.CreateGraphics
        CG.DrawImage(bmp, 0, 0) ' '定位，0，0处开始画
        CG.Dispose()
        G.Dispose()
        bmp.Dispose()
        iCount += 1
        If (iCount >= 10) Then
            iCount = 0
            GC.Collect() ' 垃圾回收
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Repaints through Redraw. The frame reaches the screen through DrawImage's own Graphics, not
    ''' e.Graphics.
    ''' </summary>
    Private Sub Dashboard_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Call Redraw()
    End Sub
End Class
