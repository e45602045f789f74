Public Class Common
    ''' <summary>
    ''' A darker shade of C for the gauges' gradients: R, G and B each lowered by Stp, none
    ''' below 0, alpha kept. It darkens because the default colours are light.
    ''' </summary>
    Public Shared Function StepColor(ByVal C As Color, ByVal Stp As Int32) As Color
        Return Color.FromArgb(C.A, System.Math.Max(C.R - Stp, 0), _
                              System.Math.Max(C.G - Stp, 0), System.Math.Max(C.B - Stp, 0))
    End Function
End Class
