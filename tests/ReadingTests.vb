''' <summary>
''' Drives meter reads from memory files: DeviceClick saving and clearing, ReadEepromData filling in
''' a missing start time, and SaveCsvFile splitting and appending day files. Each test calls Scratch
''' first and takes CurrDevice from ScanDevices, since the radio calls act on that meter.
''' </summary>
Public Class ReadingTests
    ''' <summary>
    ''' Reading a meter saves its day files and unit.bin, shows its newest day and clears it; a
    ''' second read finds no data and saves nothing more.
    ''' </summary>
    <Fact>
    Sub DeviceClick_SavesTheLogAndClearsTheMeter()
        Scratch()
        ' Setting word 1600, with its unit bits zero, gives constant 1600 and unit 0 in each row.
        ' One battery value of 3000 mV gives a single battery row.
        Dim meter = WriteMeter("E1", Memory(&H8201, 1600, #3/1/2026 10:00#, {500, 7, 21, 30, 3000}, {507, 8, 21, 30, 3000}))
        CurrDevice = ScanDevices()(0)
        Dim forms = Modal(AddressOf DeviceClick,
            Sub(f)
                Dim chart = DirectCast(f, frmEnergy)
                Assert.Equal("E1", chart.Text)
                Assert.Equal("01-03-2026", chart.lblDate.Text)
            End Sub)
        Assert.Single(forms)
        Dim day = IO.Path.Combine(FilePath, "E1", "2026_03_01.csv")
        Dim rows = {"10:00;9;3000", "10:00;2;500;7;21;30;1600;0", "10:01;2;507;8;21;30;1600;0"}
        Assert.Equal(rows, IO.File.ReadAllLines(day))
        ' unit.bin keeps the setting word little-endian: 1600 is 0640 hex.
        Assert.Equal(New Byte() {&H40, &H6}, IO.File.ReadAllBytes(IO.Path.Combine(FilePath, "E1", "unit.bin")))
        Dim mem = IO.File.ReadAllBytes(meter)
        Assert.Equal(0, BitConverter.ToUInt16(mem, &H22))
        ' Clearing set the log length to 0 and stamped the start time with the time of reading.
        Assert.Equal(Date.Now.Year - 2000, CInt(mem(&H24)))

        ' The cleared meter has no records, so only a non-chart form shows and the day file stays
        ' unchanged.
        forms = Modal(AddressOf DeviceClick)
        Assert.IsNotType(Of frmEnergy)(forms(0))
        Assert.Equal(rows, IO.File.ReadAllLines(day))
    End Sub

    <Fact>
    Sub DeviceClick_OnAnEmptyMeterWithNoSavedLogOnlySaysNoData()
        Scratch()
        WriteMeter("E2", Memory(&H8201, 1000, Nothing))
        CurrDevice = ScanDevices()(0)
        Dim forms = Modal(AddressOf DeviceClick)
        Assert.IsNotType(Of frmEnergy)(Assert.Single(forms))
    End Sub

    <Fact>
    Sub ReadEepromData_TakesTheStartFromNowWhereNeverSet()
        Scratch()
        WriteMeter("E3", Memory(&H8201, 1000, Nothing, {1, 1, 20, 0, 3000}, {2, 1, 20, 0, 3000}, {3, 1, 20, 0, 3000}))
        CurrDevice = ScanDevices()(0)
        Dim data(65535) As Byte
        ' Three records are 33 bytes. With the start unset, it becomes 12:30 minus two minutes,
        ' which is 12:28, so the third record falls in 12:30.
        Assert.Equal(33UI, ReadEepromData(#5/10/2026 12:30:45 PM#, data))
        Assert.Equal(New Byte() {26, 5, 10, 12, 28}, data.Skip(&H24).Take(5))
        Assert.Equal(3UI, BitConverter.ToUInt32(data, &H100 + 22))
    End Sub

    ''' <summary>
    ''' Records that cross midnight go to two days; a later read appends to its day's file, with a
    ''' battery row first and wherever the battery changes.
    ''' </summary>
    <Fact>
    Sub SaveCsvFile_SplitsAtMidnightAndAppendsToTheDay()
        Dim folder = Scratch()
        EnergyFactor = 1000 : EnergyUnit = 0
        SaveCsvFile(folder, Memory(&H8201, 1000, #3/1/2026 11:59 PM#, {1, 2, -5, 9, 3000}, {3, 2, -5, 9, 3000}), 22, &H8201)
        ' The first call's 23:59 and 00:00 records split over two files. This call appends from
        ' 00:01, and it writes a battery row again because a new writer starts, then once more
        ' when the value changes to 2990.
        SaveCsvFile(folder, Memory(&H8201, 1000, #3/2/2026 12:01 AM#, {5, 2, -5, 9, 3000}, {7, 2, -5, 9, 2990}), 22, &H8201)
        Assert.Equal({"23:59;9;3000", "23:59;2;1;2;-5;9;1000;0"}, IO.File.ReadAllLines(folder & "/2026_03_01.csv"))
        Assert.Equal({"00:00;9;3000", "00:00;2;3;2;-5;9;1000;0", "00:01;9;3000", "00:01;2;5;2;-5;9;1000;0",
                      "00:02;9;2990", "00:02;2;7;2;-5;9;1000;0"}, IO.File.ReadAllLines(folder & "/2026_03_02.csv"))
    End Sub
End Class
