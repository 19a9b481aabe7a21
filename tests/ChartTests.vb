''' <summary>
''' Opens saved logs through FileClick and checks each modal frmEnergy: the date shown, stepping
''' between day files, the scale and constant labels and the drawn figures. Every test starts with
''' Scratch, and Opened returns how many modal forms appeared, so a test can require exactly one
''' chart.
''' </summary>
Public Class ChartTests
    ''' <summary>
    ''' A battery row (type 9, 3000 mV), then two minute records (type 2) of 7 and 8 pulses with
    ''' constant 1000 and unit 0.
    ''' </summary>
    Shared ReadOnly Rows As String() = {"10:00;9;3000", "10:00;2;500;7;21;30;1000;0", "10:01;2;2507;8;21;30;1000;0"}

    Private Shared Function Opened(ByVal name As String, ByVal check As Action(Of frmEnergy)) As Integer
        Return Modal(Sub() FileClick(name), Sub(f) check(DirectCast(f, frmEnergy))).Count
    End Function

    ''' <summary>
    ''' Whether the 720 px chart shows text where DrawInfo draws the figure at offset from its centre.
    ''' </summary>
    Private Shared Function Shows(ByVal chart As frmEnergy, ByVal text As String, ByVal offset As Integer) As Boolean
        ' The expected image is the bare scale_m background with the text drawn at x = 396 +
        ' offset, y = 24, and only that 100 by 30 px box is compared pixel by pixel.
        Dim shown = DirectCast(chart.picChart1.Image, Bitmap), expected = My.Resources.scale_m, x = 396 + offset
        Graphics.FromImage(expected).DrawString(text, New Font("Tahoma", 10), Brushes.Black, New RectangleF(x, 24, 200, 30), New StringFormat)
        Return Enumerable.Range(x, 100).All(Function(px) Enumerable.Range(24, 30).All(Function(py) shown.GetPixel(px, py) = expected.GetPixel(px, py)))
    End Function

    <Fact>
    Sub FileClick_OpensTheNewestDayAndStepsBetweenDays()
        Scratch()
        For Each day In {"2026_02_27", "2026_03_02"}
            WriteLog("L1", day, Rows)
        Next
        ' The middle day holds only a battery row, so it is a day file with no records.
        WriteLog("L1", "2026_03_01", Rows(0))
        IO.Directory.CreateDirectory(IO.Path.Combine(FilePath, "L0"))
        ' A log folder without day files opens no form.
        Assert.Empty(Modal(Sub() FileClick("L0")))
        Assert.Equal(1, Opened("L1",
            Sub(chart)
                Assert.Equal("L1", chart.Text)
                ' The newest day opens first, shown as dd-MM-yyyy.
                Assert.Equal("02-03-2026", chart.lblDate.Text)
                Click(chart.picNext)
                Assert.Equal("02-03-2026", chart.lblDate.Text)
                Click(chart.picBack)
                Assert.Equal("01-03-2026", chart.lblDate.Text)
                ' A day without records still draws, with a zero minimum and a zero sum.
                Assert.True(Shows(chart, "min= 0.0 kW", -240) AndAlso Shows(chart, "∑= 0.0 kWh", 180))
                Click(chart.picFBack)
                Assert.Equal("27-02-2026", chart.lblDate.Text)
                Click(chart.picFNext)
                Assert.Equal("02-03-2026", chart.lblDate.Text)
            End Sub))
    End Sub

    ''' <summary>
    ''' Without unit.bin both the scale and the constant cycle on clicks and are kept in the
    ''' settings; with it the constant is the meter's.
    ''' </summary>
    <Fact>
    Sub ScaleAndConstantClicksCycle()
        Scratch()
        WriteLog("L2", "2026_03_01", Rows)
        ' Index 2 shows 20 kW and index 8 shows 6400 imp/kWh. The label and the picture both
        ' advance the value, and the cycle wraps from 100 kW to 5 kW and from the last constant to
        ' 300.
        My.MySettings.Default.scale_chart = 2
        My.MySettings.Default.imp_const = 8
        Assert.Equal(1, Opened("L2",
            Sub(chart)
                Assert.Equal({"20 kW", "6400 imp/kWh"}, {chart.lblScale.Text, chart.lblImp.Text})
                Click(chart.lblScale)
                Assert.Equal("50 kW", chart.lblScale.Text)
                Click(chart.picScale)
                Assert.Equal("100 kW", chart.lblScale.Text)
                Click(chart.lblScale)
                Assert.Equal("5 kW", chart.lblScale.Text)
                Click(chart.lblImp)
                Assert.Equal("300 imp/kWh", chart.lblImp.Text)
                Click(chart.picImp)
                Assert.Equal("400 imp/kWh", chart.lblImp.Text)
            End Sub))
        ' The chosen indices stay in the settings after the chart closes.
        Assert.Equal({0, 1}, {CInt(My.MySettings.Default.scale_chart), CInt(My.MySettings.Default.imp_const)})

        ' This is setting word 4064 hex: its low 14 bits give constant 100, and the bits above
        ' give unit 1, m³.
        IO.File.WriteAllBytes(IO.Path.Combine(FilePath, "L2", "unit.bin"), {&H64, &H40})
        Opened("L2",
            Sub(chart)
                Click(chart.lblImp)
                Assert.Equal({"1 m³/h", "100 imp/m³"}, {chart.lblScale.Text, chart.lblImp.Text})
                ' 7 pulses a minute at 100 imp/m³ is 0.07 m³, times 60 gives 4.2 m³/h, formatted
                ' in the current culture as the chart does.
                Assert.True(Shows(chart, "min= " & 4.2.ToString("#0.00") & " m³/h", -240))
            End Sub)
    End Sub

    ''' <summary>
    ''' Each log opens as it would first in a run: a plain-pulse log, which hides the constant,
    ''' leaves nothing behind for the next.
    ''' </summary>
    <Fact>
    Sub EachLogOpensAfresh()
        Scratch()
        ' 83E8 hex gives constant 1000 and unit 2, plain pulses. unit.bin goes into the folder
        ' that WriteLog returns.
        IO.File.WriteAllBytes(IO.Path.Combine(WriteLog("P1", "2026_03_01", Rows), "unit.bin"), {&HE8, &H83})
        WriteLog("L3", "2026_03_01", Rows)
        Opened("P1", Sub(chart) Assert.False(chart.lblImp.Visible))
        Assert.Equal(1, Opened("L3", Sub(chart) Assert.True(chart.lblImp.Visible)))
    End Sub
End Class
