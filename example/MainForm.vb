''' <summary>
''' The host's part: one Meters of each PType, a number written to PValue of all four and a
''' box for PEnabled of all four.
''' </summary>
Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Filled once by the constructor in the order of the Type_Num values, and then only read by
    ''' both handlers, which push the same setting to every gauge.
    ''' </summary>
    Private ReadOnly Gauges As New List(Of Meters.Meters)
    Private WithEvents ValueBox As New NumericUpDown With {.Maximum = 3000}
    ''' <summary>
    ''' The box starts checked, but no handler runs for that starting value, so the gauges keep
    ''' their own PEnabled until the box is first toggled.
    ''' </summary>
    Private WithEvents EnabledBox As New CheckBox With {.Text = "PEnabled", .Checked = True}

    Public Sub New()
        Text = "Meters"
        AutoSize = True
        Dim Panel As New FlowLayoutPanel With {.AutoSize = True}
        ' Adds one gauge for each Type_Num value, so adding a value to the enum adds a gauge here.
        For Each T As Meters.Meters.Type_Num In [Enum].GetValues(GetType(Meters.Meters.Type_Num))
            Dim Gauge As New Meters.Meters With {.PType = T}
            Gauges.Add(Gauge)
            Panel.Controls.Add(Gauge)
        Next
        ' The break after the fourth gauge puts the two boxes on a row of their own. This needs at
        ' least four enum values.
        Panel.SetFlowBreak(Gauges(3), True)
        Panel.Controls.Add(ValueBox)
        Panel.Controls.Add(EnabledBox)
        Controls.Add(Panel)
    End Sub

    Private Sub ValueBox_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ValueBox.ValueChanged
        For Each Gauge As Meters.Meters In Gauges
            ' The Decimal from the box is converted to PValue's type when it is assigned.
            Gauge.PValue = ValueBox.Value
        Next
    End Sub

    Private Sub EnabledBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EnabledBox.CheckedChanged
        For Each Gauge As Meters.Meters In Gauges
            Gauge.PEnabled = EnabledBox.Checked
        Next
    End Sub
End Class

Module Program
    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread()> Sub Main()
        Application.Run(New MainForm)
    End Sub
End Module
