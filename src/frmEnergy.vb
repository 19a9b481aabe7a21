' Shows one day of meter pulse data as a bar chart, one day per CSV file in a folder named after
' the device. Shown lists and sorts the files and loads the last one. readData fills the
' per-minute table, the hourly counter readings and the min/max/avg/total figures. paintChart then
' picks a routine by mode and Unit; each routine draws on a background resource bitmap and calls
' DrawScale and DrawInfo. ShowSettings must run before any painting, because it sets ImpFactor and
' ScaleFactor, which every bar height uses. The navigation and setting clicks update the index or
' a setting, reload data where needed, and repaint.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Drawing.Imaging

Public Class frmEnergy
    ''' <summary>
    ''' Paths of the device's CSV files, sorted by name in Shown; fileIndex is the position of the
    ''' day on screen, and the navigation handlers keep it between 0 and Files.Length - 1.
    ''' </summary>
    Dim Files() As String
    Dim fileIndex As Integer
    ''' <summary>
    ''' Yo is the chart's baseline row and Xo its left column in the background bitmaps; bars rise
    ''' from row 440 to Yo - height - 2, and DrawInfo places its text around Xo + width / 2.
    ''' </summary>
    Const Yo As Integer = 442
    Const Xo As Integer = 36
    ''' <summary>
    ''' Load sets this to 1440 in mode 1 or 720 in mode 2, the number of chart columns.
    ''' </summary>
    Dim ChartWidth As UInt32
    Public DeviceName As String
    ''' <summary>
    ''' Per-minute pulse counts for the loaded day, filled by readData; MinValue starts at 30000 so
    ''' the first accepted minute replaces it.
    ''' </summary>
    Dim MaxValue As UInt32
    Dim MinValue As UInt32
    Dim AvgValue As UInt32
    ''' <summary>
    ''' Counter reading of the last accepted row minus that of the first; AvgValue is this total
    ''' divided by the hours between those two rows.
    ''' </summary>
    Dim TotalValue As UInt64
    ''' <summary>
    ''' Indexed by minute of day (hour * 60 + minute); -1 marks a minute with no accepted row, and
    ''' the charts repeat the previous height there.
    ''' </summary>
    Dim EnergyTab(1440) As Short
    ''' <summary>
    ''' Minute indexes of the first and last accepted rows; the per-minute charts draw only this
    ''' range.
    ''' </summary>
    Dim LastPoint As UInt16
    Dim FirstPoint As UInt16
    ''' <summary>
    ''' Counter reading (column 2) of the first accepted row, and the starting baseline for the
    ''' hourly bars.
    ''' </summary>
    Dim startValue As UInt64
    ''' <summary>
    ''' 0 to 4, cycled by the scale clicks and kept in settings; ShowSettings turns it into
    ''' ScaleFactor and the scale label.
    ''' </summary>
    Dim ScaleChart As UInt16
    Dim ScaleFactor As Single
    ''' <summary>
    ''' 0 to 8, the index of a fixed pulse constant, used only when no unit.bin exists; ImpFactor is
    ''' the number of pulses per kWh or m³ used to scale every value.
    ''' </summary>
    Dim ImpConst As UInt16
    Dim ImpFactor As Single
    ''' <summary>
    ''' 1 draws one minute per pixel column and 2 draws two minutes per column; Load picks the value
    ''' from the screen width.
    ''' </summary>
    Dim mode As Integer
    Dim infoTime As Integer
    Dim infoMode As Boolean
    ''' <summary>
    ''' True when unit.bin supplies the pulse constant; the imp clicks then do nothing and
    ''' ShowSettings leaves ImpFactor alone.
    ''' </summary>
    Dim AutomaticFactor As Boolean
    ''' <summary>
    ''' 0 selects kW/kWh labels, 1 selects m³ labels and hourly bars, and any other value selects
    ''' raw pulse labels.
    ''' </summary>
    Dim Unit As Byte
    ''' <summary>
    ''' Last counter reading seen in each hour of the day; 0 means the hour had no accepted row, and
    ''' the hourly charts skip it.
    ''' </summary>
    Dim SumEnergyTab(23) As UInt32

    Private Sub frmEnergy_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Writes out scale_chart and imp_const, which the scale and imp clicks change only in
        ' memory.
        My.Settings.Save()
    End Sub

    Private Sub frmEnergy_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ExeLoc As String = New FileInfo(Application.ExecutablePath).DirectoryName
        pnlTitle.BackColor = Color.FromArgb(51, 56, 60)
        lblDay.BackColor = Color.FromArgb(206, 241, 237)
        lblDate.BackColor = Color.FromArgb(206, 241, 237)
        picBack.BackColor = FindColor
        picNext.BackColor = FindColor
        picFBack.BackColor = FindColor
        picFNext.BackColor = FindColor
        ' The saved settings are read before ShowSettings turns them into factors and labels.
        ImpConst = My.Settings.imp_const
        ScaleChart = My.Settings.scale_chart
        ' unit.bin holds a 16-bit value in BitConverter's byte order: the low 14 bits are the
        ' pulse constant and the top two bits of the second byte are the unit. For example, bytes
        ' E8 43 give 0x43E8 = 17384; And 16383 gives 1000, and 0x43 >> 6 gives 1, so the label
        ' reads 1000 imp/m³.
        Dim fname As String = FilePath & "/" & DeviceName & "/unit.bin"
        If File.Exists(fname) Then
            Dim data() As Byte
            data = System.IO.File.ReadAllBytes(fname)
            ImpFactor = BitConverter.ToUInt16(data, 0) And 16383
            Unit = data(1) >> 6
            Select Case Unit
                Case 0
                    lblImp.Text = ImpFactor.ToString + " imp/kWh"
                Case 1
                    lblImp.Text = ImpFactor.ToString + " imp/m³"
                Case Else
                    lblImp.Text = ImpFactor.ToString + " imp"
                    ' For raw pulses, ImpFactor is fixed at 1000 so the bar height formula keeps
                    ' working, and the pulse constant controls are hidden.
                    ImpFactor = 1000
                    lblImp.Visible = False
                    picImp.Visible = False
            End Select
            ' With a file-supplied constant the imp controls cannot cycle, so they get the default
            ' cursor; without one they show a hand cursor to signal that a click is possible.
            AutomaticFactor = True
            picImp.Cursor = Cursors.Default
            lblImp.Cursor = Cursors.Default
        Else
            AutomaticFactor = False
            picImp.Cursor = Cursors.Hand
            lblImp.Cursor = Cursors.Hand
        End If

        ' This runs after ImpFactor, Unit and AutomaticFactor are known, because ShowSettings
        ' branches on all of them.
        ShowSettings()
        ' Wide screens get 1440 one-minute columns and narrow ones 720 two-minute columns; in both
        ' cases the picture is 72 pixels wider than the chart area, which leaves room for the axis
        ' labels.
        If Screen.PrimaryScreen.Bounds.Width > 1528 Then
            mode = 1
            Width = 1518
            picChart1.Width = 1512
            ChartWidth = 1440
        Else
            mode = 2
            Width = 798
            picChart1.Width = 792
            ChartWidth = 720
        End If
        Height = 566

        ' An optional logo.png next to the executable is centred vertically in the title panel, or
        ' cut to the panel's height if taller, and right-aligned with a 10-pixel margin. For
        ' example, a 40-pixel logo in a 60-pixel panel gets Top = 10.
        If File.Exists(Path.Combine(ExeLoc, "logo.png")) Then
            picLogo.Image = New Bitmap(Path.Combine(ExeLoc, "logo.png"))
            If picLogo.Height <= pnlTitle.Height Then
                picLogo.Top = (pnlTitle.Height - picLogo.Height) / 2
            Else
                picLogo.Height = pnlTitle.Height
                picLogo.Top = 0
            End If
            picLogo.Left = Me.Width - picLogo.Width - 10
        Else
            picLogo.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Keeps the title panel at full form width and the logo pinned to the right edge.
    ''' </summary>
    Private Sub frmEnergy_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        pnlTitle.Width = Me.Width
        If picLogo.Visible = True Then
            picLogo.Left = Me.Width - picLogo.Width - 10
        End If
    End Sub

    Private Sub frmEnergy_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Sorting puts dated names in day order when they share a prefix and use zero-padded year,
        ' month and day, so the last index is the newest day.
        Files = IO.Directory.GetFiles(FilePath & "\" & DeviceName, "*.csv")

        Array.Sort(Of String)(Files)

        ' An empty folder has no day to show, so the form closes.
        fileIndex = Files.Length - 1
        If fileIndex < 0 Then Close() : Exit Sub
        ' Data is loaded before the labels and the chart because paintChart draws from the fields
        ' that readData fills.
        readData(Files(fileIndex))
        Dim currentDay As Date = getDate(Files(fileIndex))
        lblDate.Text = currentDay.ToString("dd-MM-yyyy")
        lblDay.Text = currentDay.ToString("dddd")
        Me.Text = DeviceName
        paintChart()
    End Sub

    ''' <summary>
    ''' Expects each name to end in a YYYY_MM_DD date followed by a four-character extension such as
    ''' ".csv"; it takes the 10 characters before that extension and splits them on underscores into
    ''' year, month and day. A shorter or differently shaped name throws here.
    ''' </summary>
    Private Function getDate(ByVal file As String) As Date
        Dim dateStr As String = file.Substring(file.Length - 14, 10)
        Dim parts As String() = Split(dateStr, "_")
        getDate = New DateTime(Val(parts(0)), Val(parts(1)), Val(parts(2)))
    End Function

    ''' <summary>
    ''' Fills the day's tables and statistics from one CSV file. It returns False only when the
    ''' counter ends lower than it started; the callers here ignore the result.
    ''' </summary>
    Private Function readData(ByVal file As String) As Boolean
        Dim First As Boolean
        For i As UInt16 = 0 To 1440 - 1
            EnergyTab(i) = -1
        Next
        For i As UInt16 = 0 To 23
            SumEnergyTab(i) = 0
        Next
        MaxValue = 0
        MinValue = 30000
        ' A day with no accepted row, or with a counter reset, keeps nothing of the previous day.
        LastPoint = 0 : FirstPoint = 0 : startValue = 0 : TotalValue = 0 : AvgValue = 0
        Dim FirstDate As DateTime
        Dim LastDate As DateTime
        Dim LastEnergy As UInt64
        Dim reader As New StreamReader(file)
        Dim line As String
        Dim columns() As String = Nothing
        Dim point As UInt16 = 0
        ' In VB, comparing a String with Nothing is also true for an empty string, so a blank line
        ' ends reading just as the end of the file does.
        While True
            line = reader.ReadLine()
            If line = Nothing Then Exit While
            ' Columns are separated by semicolons. Column 0 is a timestamp, 1 is a record type, 2
            ' is the running counter and 3 is the pulses in that minute. Only type 2 rows with at
            ' least eight columns are used, and a parse failure drops the rest of the row it
            ' occurs in.
            columns = line.Split(";")
            If columns.Length >= 2 Then
                Try
                    If columns(1) = 2 Then 'COMPRESS DATA
                        If columns.Length >= 8 Then
                            Dim rowTime As DateTime = DateTime.Parse(columns(0))
                            ' Minute of day; for example, a row at 13:45 gives 13 * 60 + 45 = 825.
                            point = rowTime.Minute + rowTime.Hour * 60
                            ' The first accepted row fixes the start time, the starting counter
                            ' and the first chart minute for the whole day.
                            If First = False Then
                                FirstDate = rowTime
                                startValue = UInt64.Parse(columns(2))
                                FirstPoint = point
                                First = True
                            End If
                            LastDate = rowTime
                            LastEnergy = UInt64.Parse(columns(2))
                            EnergyTab(point) = UInt32.Parse(columns(3))
                            ' Each later row in the same hour overwrites the slot, so the slot
                            ' ends up holding the last reading of that hour.
                            SumEnergyTab(rowTime.Hour) = UInt32.Parse(columns(2))
                            LastPoint = point
                            If EnergyTab(point) > MaxValue Then MaxValue = EnergyTab(point)
                            If EnergyTab(point) < MinValue Then MinValue = EnergyTab(point)
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
        End While
        reader.Close()
        ' No accepted row, or rows only at minute 0, leaves the day empty: the statistics stay
        ' zero and True is returned.
        If LastPoint < 1 Then
            MaxValue = 0
            MinValue = 0
            AvgValue = 0
            Return True
        End If
        ' A counter that is lower at the end than at the start gives no total. False is returned
        ' and TotalValue and AvgValue stay zero.
        If startValue > LastEnergy Then Return False
        TotalValue = LastEnergy - startValue
        ' Average pulses per hour over the span between the first and last rows. For example, a
        ' total of 1500 over 3 hours gives 500. A single row gives a zero span and an average of
        ' 0, which avoids dividing by zero.
        If (LastDate - FirstDate).TotalHours > 0 Then
            AvgValue = TotalValue / (LastDate - FirstDate).TotalHours
        Else
            AvgValue = 0
        End If
        Return True
    End Function

    Private Sub paintChart3(ByRef pic As PictureBox)

    End Sub

    ''' <summary>
    ''' Narrow per-minute chart: 720 columns, two minutes per column. The height is pulses *
    ''' ScaleFactor * 2400 / ImpFactor, capped at 399. For example, 2 pulses at 1000 imp/kWh and
    ''' ScaleFactor 1 give 4.8, stored as 5 pixels.
    ''' </summary>
    Private Sub paintChart2(ByRef pic As PictureBox)
        Dim pRed250Size1 As Pen = New Pen(Color.FromArgb(250, 98, 0), 1)
        ' Each read of a My.Resources image property returns a new Bitmap, so every repaint starts
        ' from a clean background.
        Dim chartBmp As Bitmap = My.Resources.scale_m
        Dim g As Graphics = Graphics.FromImage(chartBmp)
        DrawScale(g)
        Dim Y2, Y1 As Integer
        Dim lastValue As Integer = 0
        For i As UInt16 = FirstPoint To LastPoint
            Y1 = EnergyTab(i)
            ' A minute with no row reuses the last computed height, so gaps between rows show as a
            ' flat run rather than a drop to zero.
            If Y1 = -1 Then Y1 = lastValue Else Y1 = Y1 * ScaleFactor * 2400 / ImpFactor : lastValue = Y1
            If Y1 > 399 Then Y1 = 399
            Dim x As Integer = i / 2
            ' Odd minutes are only stored in Y2; each even minute is averaged with the odd minute
            ' before it and drawn at column i / 2.
            If (i And 1) = 0 Then
                Y1 = (Y1 + Y2) / 2
                g.DrawLine(pRed250Size1, x + Xo, 440, x + Xo, Yo - Y1 - 2)
                If Y1 = 0 Then Y1 = 1
            Else
                Y2 = Y1
            End If
        Next
        DrawInfo(g, 720)
        pic.SizeMode = PictureBoxSizeMode.AutoSize
        pic.Image = chartBmp
    End Sub

    ''' <summary>
    ''' Narrow hourly bars, 30 pixels per hour. An hour's use is its last counter reading minus the
    ''' previous hour's, starting from startValue. Hours without rows are skipped and do not move
    ''' the baseline. A reading below the baseline draws no bar but still becomes the new baseline.
    ''' </summary>
    Private Sub paintChart2_gaz(ByRef pic As PictureBox)
        Dim chartBmp As Bitmap = My.Resources.scale_m
        Dim g As Graphics = Graphics.FromImage(chartBmp)
        DrawScale(g)
        Dim Y1 As UInt32
        Dim lastValue As Integer = startValue
        For i As Integer = 0 To 23
            If SumEnergyTab(i) > 0 Then
                If SumEnergyTab(i) >= lastValue Then
                    Y1 = SumEnergyTab(i) - lastValue
                    ' For example, 100 pulses at 1000 imp/m³ with ScaleFactor 10 give 100 * 10 *
                    ' 40 / 1000 = 40 pixels.
                    Y1 = Y1 * ScaleFactor * 40 / ImpFactor
                    g.FillRectangle(New SolidBrush(Color.Gold), Xo + i * 30 + 2, Yo - Y1 - 1, 26, Y1 - 1)
                End If
                lastValue = SumEnergyTab(i)
            End If
        Next
        DrawInfo(g, 720)
        pic.SizeMode = PictureBoxSizeMode.AutoSize
        pic.Image = chartBmp
    End Sub

    ''' <summary>
    ''' Wide per-minute chart: one pixel column per minute, using the same height formula as the
    ''' narrow chart.
    ''' </summary>
    Private Sub paintChart1(ByRef pic As PictureBox)
        Dim pRed250Size1 As Pen = New Pen(Color.FromArgb(250, 98, 0), 1)
        Dim chartBmp As Bitmap = My.Resources.scale_h
        Dim g As Graphics = Graphics.FromImage(chartBmp)
        DrawScale(g)
        Dim Y1 As Integer
        Dim lastValue As Integer = 0
        For i As UInt16 = FirstPoint To LastPoint
            Y1 = EnergyTab(i)
            If Y1 = -1 Then Y1 = lastValue Else Y1 = Y1 * ScaleFactor * 2400 / ImpFactor : lastValue = Y1
            If Y1 > 399 Then Y1 = 399
            ' A height of 1 pixel keeps every minute in the range visible, even minutes with no
            ' pulses.
            If Y1 = 0 Then Y1 = 1
            g.DrawLine(pRed250Size1, i + Xo, 440, i + Xo, Yo - Y1 - 2)
        Next
        DrawInfo(g, 1440)
        pic.SizeMode = PictureBoxSizeMode.AutoSize
        pic.Image = chartBmp
    End Sub

    ''' <summary>
    ''' Wide hourly bars: the same counter differences as the narrow version, drawn as 56-pixel bars
    ''' on 60-pixel steps across 24 * 60 = 1440 columns.
    ''' </summary>
    Private Sub paintChart1_gaz(ByRef pic As PictureBox)
        Dim chartBmp As Bitmap = My.Resources.scale_h
        Dim g As Graphics = Graphics.FromImage(chartBmp)
        DrawScale(g)
        Dim Y1 As Integer
        Dim lastValue As Integer = startValue
        For i As Integer = 0 To 23
            If SumEnergyTab(i) > 0 Then
                If SumEnergyTab(i) >= lastValue Then
                    Y1 = SumEnergyTab(i) - lastValue
                    Y1 = Y1 * ScaleFactor * 40 / ImpFactor
                    g.FillRectangle(New SolidBrush(Color.Gold), Xo + i * 60 + 2, Yo - Y1 - 1, 56, Y1 - 1)
                End If
                lastValue = SumEnergyTab(i)
            End If
        Next
        DrawInfo(g, 1440)
        pic.SizeMode = PictureBoxSizeMode.AutoSize
        pic.Image = chartBmp
    End Sub
    ''' <summary>
    ''' Draws the unit caption at the top left and the y-axis labels. ScaleChart 0 gives four labels
    ''' 80 pixels apart, from row 355 up to 115; values 1 to 4 give nine labels 40 pixels apart,
    ''' from 395 up to 75. The label text follows Unit and ScaleChart.
    ''' </summary>
    Private Sub DrawScale(ByVal g As Graphics)
        Dim FontDesc As Font = New Font("Arial", 8)
        Dim b As New SolidBrush(Color.Black)
        Dim drawFormat As New StringFormat
        Dim nineLabels As Boolean
        Dim posX As New RectangleF(2, 0, 100, 30)
        Dim pBlack1Fine1 As Pen = New Pen(Color.Black, 1)
        Dim scale(8) As String
        Select Case Unit
            Case 0
                posX.X = 14
                posX.Y = 42
                g.DrawString("kW", FontDesc, b, posX, drawFormat)
                Select Case ScaleChart
                    Case 0
                        scale(0) = "1"
                        scale(1) = "2"
                        scale(2) = "3"
                        scale(3) = "4"
                        nineLabels = False
                    Case 1
                        scale(0) = "1"
                        scale(1) = "2"
                        scale(2) = "3"
                        scale(3) = "4"
                        scale(4) = "5"
                        scale(5) = "6"
                        scale(6) = "7"
                        scale(7) = "8"
                        scale(8) = "9"
                        nineLabels = True
                    Case 2
                        scale(0) = "2"
                        scale(1) = "4"
                        scale(2) = "6"
                        scale(3) = "8"
                        scale(4) = "10"
                        scale(5) = "12"
                        scale(6) = "14"
                        scale(7) = "16"
                        scale(8) = "18"
                        nineLabels = True
                    Case 3
                        scale(0) = "5"
                        scale(1) = "10"
                        scale(2) = "15"
                        scale(3) = "20"
                        scale(4) = "25"
                        scale(5) = "30"
                        scale(6) = "35"
                        scale(7) = "40"
                        scale(8) = "45"
                        nineLabels = True
                    Case 4
                        scale(0) = "10"
                        scale(1) = "20"
                        scale(2) = "30"
                        scale(3) = "40"
                        scale(4) = "50"
                        scale(5) = "60"
                        scale(6) = "70"
                        scale(7) = "80"
                        scale(8) = "90"
                        nineLabels = True
                End Select
            Case 1
                posX.X = 20
                posX.Y = 32
                g.DrawString("m³", FontDesc, b, posX, drawFormat)
                g.DrawLine(pBlack1Fine1, 18, 45, 30, 45)
                posX.Y = 44
                g.DrawString("h", FontDesc, b, posX, drawFormat)
                Select Case ScaleChart
                    Case 0
                        scale(0) = "0.2"
                        scale(1) = "0.4"
                        scale(2) = "0.6"
                        scale(3) = "0.8"
                        nineLabels = False
                    Case 1
                        scale(0) = "0.2"
                        scale(1) = "0.4"
                        scale(2) = "0.6"
                        scale(3) = "0.8"
                        scale(4) = "1.0"
                        scale(5) = "1.2"
                        scale(6) = "1.4"
                        scale(7) = "1.6"
                        scale(8) = "1.8"
                        nineLabels = True
                    Case 2
                        scale(0) = "0.5"
                        scale(1) = "1.0"
                        scale(2) = "1.5"
                        scale(3) = "2.0"
                        scale(4) = "2.5"
                        scale(5) = "3.0"
                        scale(6) = "3.5"
                        scale(7) = "4.0"
                        scale(8) = "4.5"
                        nineLabels = True
                    Case 3
                        scale(0) = "1"
                        scale(1) = "2"
                        scale(2) = "3"
                        scale(3) = "4"
                        scale(4) = "5"
                        scale(5) = "6"
                        scale(6) = "7"
                        scale(7) = "8"
                        scale(8) = "9"
                        nineLabels = True
                    Case 4
                        scale(0) = "2"
                        scale(1) = "4"
                        scale(2) = "6"
                        scale(3) = "8"
                        scale(4) = "10"
                        scale(5) = "12"
                        scale(6) = "14"
                        scale(7) = "16"
                        scale(8) = "18"
                        nineLabels = True
                End Select
            Case Else
                posX.X = 12
                posX.Y = 32
                g.DrawString("imp", FontDesc, b, posX, drawFormat)
                g.DrawLine(pBlack1Fine1, 12, 46, 30, 46)
                posX.Y = 47
                g.DrawString("min.", FontDesc, b, posX, drawFormat)
                Select Case ScaleChart
                    Case 0
                        scale(0) = "1"
                        scale(1) = "2"
                        scale(2) = "3"
                        scale(3) = "4"
                        nineLabels = False
                    Case 1
                        scale(0) = "1"
                        scale(1) = "2"
                        scale(2) = "3"
                        scale(3) = "4"
                        scale(4) = "5"
                        scale(5) = "6"
                        scale(6) = "7"
                        scale(7) = "8"
                        scale(8) = "9"
                        nineLabels = True
                    Case 2
                        scale(0) = "2"
                        scale(1) = "4"
                        scale(2) = "6"
                        scale(3) = "8"
                        scale(4) = "10"
                        scale(5) = "12"
                        scale(6) = "14"
                        scale(7) = "16"
                        scale(8) = "18"
                        nineLabels = True
                    Case 3
                        scale(0) = "5"
                        scale(1) = "10"
                        scale(2) = "15"
                        scale(3) = "20"
                        scale(4) = "25"
                        scale(5) = "30"
                        scale(6) = "35"
                        scale(7) = "40"
                        scale(8) = "45"
                        nineLabels = True
                    Case 4
                        scale(0) = "10"
                        scale(1) = "20"
                        scale(2) = "30"
                        scale(3) = "40"
                        scale(4) = "50"
                        scale(5) = "60"
                        scale(6) = "70"
                        scale(7) = "80"
                        scale(8) = "90"
                        nineLabels = True
                End Select
        End Select
        ' All labels share column 16; only the row changes, stepping upward from the baseline.
        posX.X = 16
        posX.Y = 395
        If nineLabels Then
            g.DrawString(scale(0), FontDesc, b, posX, drawFormat)
            posX.Y = 355
            g.DrawString(scale(1), FontDesc, b, posX, drawFormat)
            posX.Y = 315
            g.DrawString(scale(2), FontDesc, b, posX, drawFormat)
            posX.Y = 275
            g.DrawString(scale(3), FontDesc, b, posX, drawFormat)
            posX.Y = 235
            g.DrawString(scale(4), FontDesc, b, posX, drawFormat)
            posX.Y = 195
            g.DrawString(scale(5), FontDesc, b, posX, drawFormat)
            posX.Y = 155
            g.DrawString(scale(6), FontDesc, b, posX, drawFormat)
            posX.Y = 115
            g.DrawString(scale(7), FontDesc, b, posX, drawFormat)
            posX.Y = 75
            g.DrawString(scale(8), FontDesc, b, posX, drawFormat)
        Else
            posX.Y = 355
            g.DrawString(scale(0), FontDesc, b, posX, drawFormat)
            posX.Y = 275
            g.DrawString(scale(1), FontDesc, b, posX, drawFormat)
            posX.Y = 195
            g.DrawString(scale(2), FontDesc, b, posX, drawFormat)
            posX.Y = 115
            g.DrawString(scale(3), FontDesc, b, posX, drawFormat)
        End If
    End Sub

    ''' <summary>
    ''' Writes min, avg, max and total above the chart, the device name at the left and the date
    ''' near the right edge. The width argument (720 or 1440) centres the figures on the chart.
    ''' </summary>
    Private Sub DrawInfo(ByVal g As Graphics, ByVal width As UInt32)
        Dim FontDesc As Font = New Font("Tahoma", 10)
        Dim b As New SolidBrush(Color.Black)
        Dim drawFormat As New StringFormat
        Dim posX As New RectangleF(2, 0, 200, 30)
        posX.Y = 24
        Select Case Unit
            Case 0
                ' The four figures sit at fixed offsets around the chart centre, Xo + width / 2.
                posX.X = Xo + width / 2 - 240
                ' MinValue and MaxValue are pulses per minute, so dividing by ImpFactor / 60 gives
                ' a per-hour rate. For example, 50 pulses per minute at 1000 imp/kWh gives 50 /
                ' 16.67 = 3.0 kW.
                g.DrawString("min= " + (MinValue / (ImpFactor / 60)).ToString("#0.0") + " kW", FontDesc, b, posX, drawFormat)
                posX.X = Xo + width / 2 - 100
                ' AvgValue is already pulses per hour, so dividing by ImpFactor alone gives kW.
                g.DrawString("avg= " + (AvgValue / ImpFactor).ToString("#0.0") + " kW", FontDesc, b, posX, drawFormat)
                posX.X = Xo + width / 2 + 40
                g.DrawString("max= " + (MaxValue / (ImpFactor / 60)).ToString("#0.0") + " kW", FontDesc, b, posX, drawFormat)
                posX.X = Xo + width / 2 + 180
                g.DrawString("∑= " + (TotalValue / ImpFactor).ToString("#0.0") + " kWh", FontDesc, b, posX, drawFormat)
            Case 1
                posX.X = Xo + width / 2 - 240
                g.DrawString("min= " + (MinValue / (ImpFactor / 60)).ToString("#0.00") + " m³/h", FontDesc, b, posX, drawFormat)
                posX.X = Xo + width / 2 - 100
                g.DrawString("avg= " + (AvgValue / ImpFactor).ToString("#0.00") + " m³/h", FontDesc, b, posX, drawFormat)
                posX.X = Xo + width / 2 + 40
                g.DrawString("max= " + (MaxValue / (ImpFactor / 60)).ToString("#0.00") + " m³/h", FontDesc, b, posX, drawFormat)
                posX.X = Xo + width / 2 + 180
                g.DrawString("∑= " + (TotalValue / ImpFactor).ToString("#0.00") + " m³", FontDesc, b, posX, drawFormat)
            Case Else
                posX.X = Xo + width / 2 - 240
                g.DrawString("min= " + MinValue.ToString("#0") + " imp/min.", FontDesc, b, posX, drawFormat)
                posX.X = Xo + width / 2 - 100
                ' For raw pulses, the hourly average is divided by 60 to show pulses per minute,
                ' like min and max.
                g.DrawString("avg= " + (AvgValue / 60).ToString("#0.0") + " imp/min.", FontDesc, b, posX, drawFormat)
                posX.X = Xo + width / 2 + 40
                g.DrawString("max= " + MaxValue.ToString("#0") + " imp/min.", FontDesc, b, posX, drawFormat)
                posX.X = Xo + width / 2 + 180
                g.DrawString("∑= " + TotalValue.ToString("#0") + " imp", FontDesc, b, posX, drawFormat)
        End Select
        posX.X = Xo
        g.DrawString(Me.Text, FontDesc, b, posX, drawFormat)
        posX.X = Xo + width - 70
        g.DrawString(lblDate.Text, FontDesc, b, posX, drawFormat)
    End Sub

    ''' <summary>
    ''' Picks the drawing routine: mode gives the chart width, and Unit 1 draws hourly bars instead
    ''' of per-minute lines.
    ''' </summary>
    Private Sub paintChart()
        Select Case mode
            Case 1
                If Unit = 1 Then
                    paintChart1_gaz(picChart1)
                Else
                    paintChart1(picChart1)
                End If
            Case 2
                If Unit = 1 Then
                    paintChart2_gaz(picChart1)
                Else
                    paintChart2(picChart1)
                End If
            Case 3
                paintChart3(picChart1)
        End Select
    End Sub

    ''' <summary>
    ''' Steps one file back (one day older) and redraws; it does nothing at index 0.
    ''' </summary>
    Private Sub picBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picBack.Click
        If fileIndex = 0 Then Exit Sub
        fileIndex -= 1
        readData(Files(fileIndex))
        Dim currentDay As Date = getDate(Files(fileIndex))
        lblDate.Text = currentDay.ToString("dd-MM-yyyy")
        lblDay.Text = currentDay.ToString("dddd")

        paintChart()
    End Sub

    Private Sub picFBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picFBack.Click
        If fileIndex = 0 Then Exit Sub
        ' Jumps 20 files back, stopping at the oldest. For example, index 25 goes to 5 and index
        ' 15 goes to 0.
        If fileIndex > 20 Then
            fileIndex -= 20
        Else
            fileIndex = 0
        End If
        readData(Files(fileIndex))
        Dim currentDay As Date = getDate(Files(fileIndex))
        lblDate.Text = currentDay.ToString("dd-MM-yyyy")
        lblDay.Text = currentDay.ToString("dddd")

        paintChart()
    End Sub

    ''' <summary>
    ''' Steps one file forward and redraws; it does nothing at the newest file.
    ''' </summary>
    Private Sub picNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picNext.Click
        If fileIndex = Files.Length - 1 Then Exit Sub
        fileIndex += 1
        readData(Files(fileIndex))
        Dim currentDay As Date = getDate(Files(fileIndex))
        lblDate.Text = currentDay.ToString("dd-MM-yyyy")
        lblDay.Text = currentDay.ToString("dddd")
        paintChart()
    End Sub

    Private Sub picFNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picFNext.Click
        If fileIndex = Files.Length - 1 Then Exit Sub
        ' Jumps 20 files forward, stopping at the newest. For example, with 30 files, index 5 goes
        ' to 25 and index 12 goes to 29.
        If fileIndex < Files.Length - 20 Then
            fileIndex += 20
        Else
            fileIndex = Files.Length - 1
        End If
        readData(Files(fileIndex))
        Dim currentDay As Date = getDate(Files(fileIndex))
        lblDate.Text = currentDay.ToString("dd-MM-yyyy")
        lblDay.Text = currentDay.ToString("dddd")
        paintChart()
    End Sub


    ''' <summary>
    ''' Cycles the scale through 0 to 4 and saves it. The repaint uses the day already loaded, since
    ''' only ScaleFactor and the labels change.
    ''' </summary>
    Private Sub picScale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picScale.Click
        ScaleChart += 1
        If ScaleChart >= 5 Then ScaleChart = 0
        My.Settings.scale_chart = ScaleChart
        ShowSettings()
        paintChart()
    End Sub

    ''' <summary>
    ''' Does the same as the scale picture, so the label can be clicked too.
    ''' </summary>
    Private Sub lblScale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblScale.Click
        ScaleChart += 1
        If ScaleChart >= 5 Then ScaleChart = 0
        My.Settings.scale_chart = ScaleChart
        ShowSettings()
        paintChart()
    End Sub

    ''' <summary>
    ''' Cycles the pulse constant through 0 to 8 and repaints with the new ImpFactor. This is
    ''' ignored when unit.bin supplies the constant.
    ''' </summary>
    Private Sub picImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picImp.Click
        If AutomaticFactor Then Exit Sub
        ImpConst += 1
        If ImpConst >= 9 Then ImpConst = 0
        My.Settings.imp_const = ImpConst
        ShowSettings()
        paintChart()
    End Sub

    ''' <summary>
    ''' Does the same as the imp picture, so the label can be clicked too.
    ''' </summary>
    Private Sub lblImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblImp.Click
        If AutomaticFactor Then Exit Sub
        ImpConst += 1
        If ImpConst >= 9 Then ImpConst = 0
        My.Settings.imp_const = ImpConst
        ShowSettings()
        paintChart()
    End Sub

    ''' <summary>
    ''' Turns the settings indexes into ImpFactor, ScaleFactor and the label texts. Without
    ''' unit.bin, ImpConst picks one of nine pulse constants and the scale is always in kW. With it,
    ''' ImpFactor stays as read and the scale text follows Unit.
    ''' </summary>
    Private Sub ShowSettings()
        If AutomaticFactor = False Then
            Select Case ImpConst
                Case 0
                    lblImp.Text = "300 imp/kWh"
                    ImpFactor = 300
                Case 1
                    lblImp.Text = "400 imp/kWh"
                    ImpFactor = 400
                Case 2
                    lblImp.Text = "500 imp/kWh"
                    ImpFactor = 500
                Case 3
                    lblImp.Text = "800 imp/kWh"
                    ImpFactor = 800
                Case 4
                    lblImp.Text = "1000 imp/kWh"
                    ImpFactor = 1000
                Case 5
                    lblImp.Text = "1500 imp/kWh"
                    ImpFactor = 1500
                Case 6
                    lblImp.Text = "1600 imp/kWh"
                    ImpFactor = 1600
                Case 7
                    lblImp.Text = "2000 imp/kWh"
                    ImpFactor = 2000
                Case 8
                    lblImp.Text = "6400 imp/kWh"
                    ImpFactor = 6400
            End Select
            ' Each ScaleFactor sets the full chart height of 400 pixels to the labelled value. For
            ' example, at 1000 imp/kWh, 5 kW is 83.33 pulses per minute, and 83.33 * 2 * 2400 /
            ' 1000 = 400.
            Select Case ScaleChart
                Case 0
                    lblScale.Text = "5 kW"
                    ScaleFactor = 2
                Case 1
                    lblScale.Text = "10 kW"
                    ScaleFactor = 1
                Case 2
                    lblScale.Text = "20 kW"
                    ScaleFactor = 1 / 2
                Case 3
                    lblScale.Text = "50 kW"
                    ScaleFactor = 1 / 5
                Case 4
                    lblScale.Text = "100 kW"
                    ScaleFactor = 1 / 10
            End Select
        Else
            Select Case Unit
                Case 0
                    Select Case ScaleChart
                        Case 0
                            lblScale.Text = "5 kW"
                            ScaleFactor = 2
                        Case 1
                            lblScale.Text = "10 kW"
                            ScaleFactor = 1
                        Case 2
                            lblScale.Text = "20 kW"
                            ScaleFactor = 1 / 2
                        Case 3
                            lblScale.Text = "50 kW"
                            ScaleFactor = 1 / 5
                        Case 4
                            lblScale.Text = "100 kW"
                            ScaleFactor = 1 / 10
                    End Select
                Case 1
                    Select Case ScaleChart
                        Case 0
                            lblScale.Text = "1 m³/h"
                            ScaleFactor = 10
                        Case 1
                            lblScale.Text = "2 m³/h"
                            ScaleFactor = 5
                        Case 2
                            lblScale.Text = "5 m³/h"
                            ScaleFactor = 2
                        Case 3
                            lblScale.Text = "10 m³/h"
                            ScaleFactor = 1
                        Case 4
                            lblScale.Text = "20 m³/h"
                            ScaleFactor = 1 / 2
                    End Select
                Case Else
                    ' For raw pulses, ImpFactor is 1000, so 5 pulses per minute * 33.33332 * 2.4
                    ' is about 400 pixels and fills the chart; each later factor is scaled down to
                    ' match its label.
                    Select Case ScaleChart
                        Case 0
                            lblScale.Text = "5 imp/min."
                            ScaleFactor = 33.33332F
                        Case 1
                            lblScale.Text = "10 imp/min."
                            ScaleFactor = 16.66666F
                        Case 2
                            lblScale.Text = "20 imp/min."
                            ScaleFactor = 8.33333F
                        Case 3
                            lblScale.Text = "50 imp/min."
                            ScaleFactor = 3.333332F
                        Case 4
                            lblScale.Text = "100 imp/min."
                            ScaleFactor = 1.666666F
                    End Select
            End Select
        End If
    End Sub
End Class
