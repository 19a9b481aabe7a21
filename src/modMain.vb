Imports System.IO

Module modMain
    Public AppName = "mireZa Energy 1.09"
    Public FindColor = Color.FromArgb(27, 198, 180)
    Public FilePath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\mireZa\Energy"
    Public CurrDevice As mireZa
    Public DeviceImage As Image
    Public Lang As String = "PL" 'language
    Public DevicePswd As String
    Public res As Resources.ResourceManager 'RES FILE

    ''' <summary>
    ''' Sets Lang to "PL" when the UI culture's two-letter code is "pl", otherwise to "EN", and
    ''' loads the resource manager; it must run before GetStringMsg, which reads res.
    ''' </summary>
    Sub Init()
        Lang = If(Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName = "pl", "PL", "EN")
        res = My.Resources.ResourceManager
    End Sub

    ''' <summary>
    ''' Looks up the resource key formed as name, an underscore and Lang, so "no_data" with Lang
    ''' "EN" reads "no_data_EN".
    ''' </summary>
    Function GetStringMsg(ByVal name As String) As String
        Return res.GetString(name & "_" & Lang)
    End Function

    ''' <summary>
    ''' True only when the high byte of Manuf is &amp;H82: &amp;H8217 And &amp;HFF00 gives
    ''' &amp;H8200 (True), while &amp;H8117 gives &amp;H8100 (False).
    ''' </summary>
    Function DeviceShow(ByVal device As mireZa) As Boolean
        If (device.Manuf And &HFF00) = &H8200 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' The energy form is shown only when ReadData succeeds, and it is disposed after it closes.
    ''' </summary>
    Sub DeviceClick()
        ReadNames()
        If ReadData() Then
            frmScan.ShowAction(False)
            frmEnergy.DeviceName = CurrDevice.Name
            frmEnergy.ShowDialog()
            frmEnergy.Dispose()
        End If
    End Sub

    Sub FileClick(ByVal devName As String)
        frmEnergy.DeviceName = devName
        frmEnergy.ShowDialog()
        frmEnergy.Dispose()
    End Sub

    ''' <summary>
    ''' Merges every file in the device folder whose path contains ".csv" into one output file. A
    ''' row of type 9 sets a running total, and each later type-2 row with exactly 8 fields is
    ''' written with that total divided by 1000. The total is not reset between files, so it carries
    ''' over from one file to the next.
    ''' </summary>
    Sub FileExport(ByVal devName As String, ByVal csvFile As String)
        Dim folder = FilePath & "\" & devName
        Dim aFiles() As String = IO.Directory.GetFiles(folder)
        Dim line, eTime As String
        Dim day As Date
        Dim total As UInteger
        Dim data() As String
        Dim sWrite As StreamWriter
        ' Names ending in a zero-padded yyyy_MM_dd date sort into date order.
        Array.Sort(aFiles)
        sWrite = New StreamWriter(csvFile, False)
        If Lang = "PL" Then
            sWrite.WriteLine("czas; impulsy; impulsy/min.; temperatura; oświtlenie; stała_licznika; jednostki; napięcie_baterii")
        Else
            sWrite.WriteLine("timestamp; total_usage; power; temperature; light_level; enter constant; unit; battery")
        End If

        ' Closed also when a file name or an input file fails, so that what was written is kept.
        Try
            For Each iFile In aFiles
                If InStr(iFile, ".csv") > 0 Then
                    day = getDate(iFile)
                    eTime = day.ToString("yyyy-MM-dd ") 'time stamp
                    FileOpen(1, iFile, OpenMode.Input)
                    Do While Not EOF(1)
                        line = LineInput(1)
                        data = line.Split(New Char() {";"c})
                        If data.Length >= 3 Then
                            Try
                                ' data(1) is converted to a number, so a non-numeric field throws
                                ' and the catch skips that row.
                                If data(1) = 2 Then
                                    If data.Length = 8 Then
                                        ' For example, "12:00;9;5000" then "12:15;2;a;b;c;d;e;f"
                                        ' writes the day, then "12:15;a;b;c;d;e;f;5".
                                        line = eTime + data(0) + ";" + data(2) + ";" + data(3) + ";" + data(4) + ";" + data(5) + ";" + data(6) + ";" + data(7) + ";" + (total / 1000).ToString()
                                        sWrite.WriteLine(line)
                                    End If
                                ElseIf data(1) = 9 Then
                                    total = Val(data(2))
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    Loop
                    FileClose(1)
                End If
            Next
        Finally
            sWrite.Close()
        End Try
    End Sub

    Private Function getDate(ByVal file As String) As Date
        ' Takes the 10 characters just before the last 4 (".csv"), which are expected to be
        ' yyyy_MM_dd; a shorter name throws.
        Dim tmp = file.Substring(file.Length - 14, 10), arr As String()
        arr = Split(tmp, "_")
        Return New Date(Val(arr(0)), Val(arr(1)), Val(arr(2)))
    End Function

    Private Function ReadData() As Boolean
        Dim data(65535) As Byte, value As Byte(), handle As UShort
        Dim total As UInteger, fName As String
        Dim now As Date = Date.Now
        ' Each device step must succeed in order, or ReadData returns False before anything is
        ' saved.
        If ReadByUuid(CommandUuid, 1, 65535) < 0 Then Return False
        handle = CharacteristicHandle
        value = New Byte() {&H7, &H1, &H20, &H0}
        If WriteAck(handle, value, 3000) <> 1 Then Return False
        If ReadByHandle(handle) <> 2 Then Return False
        value = CharacteristicValue
        ' The low 14 bits of the little-endian word give the factor, and the top 2 bits of byte 1
        ' give the unit. For bytes &H10,&H83, the word is &H8310, so the factor is &H0310 (784)
        ' and the unit is 2.
        EnergyFactor = BitConverter.ToUInt16(value, 0) And &H3FFF
        EnergyUnit = value(1) >> 6
        total = ReadEepromData(now, data)
        If ClearEepromData(Date.Now) = False Then Return False
        Disconnect()

        If IO.Directory.Exists("C:/temp") Then
            IO.File.WriteAllBytes("C:/temp/mireZa.bin", data)
        End If

        ' With no new data, ReadData still returns True when a folder from earlier reads exists,
        ' so saved files can be shown.
        If total = 0 Then
            MsgBox(GetStringMsg("no_data"), vbCritical)
            Return IO.Directory.Exists(FilePath & "/" & CurrDevice.Name)
        End If

        fName = FilePath & "/" & CurrDevice.Name
        If IO.Directory.Exists(fName) = False Then
            IO.Directory.CreateDirectory(fName)
        End If
        ' Stores the raw characteristic bytes from which the factor and unit above were decoded.
        IO.File.WriteAllBytes(fName & "/unit.bin", value)

        SaveCsvFile(fName, data, total, CurrDevice.Manuf)
        Return True
    End Function
End Module
