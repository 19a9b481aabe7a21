''' <summary>
''' The program's side of the meter link: reads the meter's name, header and log through its
''' command characteristic, clears the log, and saves the records as one CSV file a day.
''' Memory, little-endian, addresses in hex: 20 setting word, 22 log length in bytes, 24 to 28 the
''' time of the first record (yy MM dd HH mm, FF when never set); from 100 one 11-byte record a
''' minute: counter UInt32, pulses UInt16, temperature SByte, light UInt16, battery UInt16 (mV).
''' </summary>
Module modDevice
    Public EnergyFactor As UInt16 'pulse constant, low 14 bits of the setting word
    Public EnergyUnit As Byte '0 kWh, 1 m3, else plain pulses
    Public Const CommandUuid As String = "0000CB4C5EFD45BEB5BE158DF376D8AD"

    Sub ReadNames()
        If ReadByUuid("2A00", 1, 65535) > 0 Then CurrDevice.Name = Text.Encoding.UTF8.GetString(CharacteristicValue)
    End Sub

    ''' <summary>
    ''' Reads the header and the log into data at the meter's own addresses and returns the log's
    ''' length in bytes. A start time never set is taken so that the last record falls in now's minute.
    ''' </summary>
    Function ReadEepromData(ByVal now As Date, ByVal data() As Byte) As UInteger
        If ReadByUuid(CommandUuid, 1, 65535) < 0 Then Return 0
        Dim handle = CharacteristicHandle
        If Not ReadWords(handle, &H20, data) Then Return 0
        Dim length As Integer = BitConverter.ToUInt16(data, &H22)
        For address = &H100 To &H100 + length - 1 Step 20
            If Not ReadWords(handle, address, data) Then Return 0
        Next
        If data(&H24) = &HFF Then TimeBytes(now.AddMinutes(1 - length \ 11)).CopyTo(data, &H24)
        Return length
    End Function

    Private Function ReadWords(ByVal handle As UShort, ByVal address As Integer, ByVal data() As Byte) As Boolean
        If WriteAck(handle, New Byte() {7, 10, address And &HFF, address >> 8}, 3000) <> 1 Then Return False
        If ReadByHandle(handle) <> 20 Then Return False
        Array.Copy(CharacteristicValue, 0, data, address, Math.Min(20, data.Length - address))
        Return True
    End Function

    Private Function TimeBytes(ByVal time As Date) As Byte()
        Return New Byte() {time.Year - 2000, time.Month, time.Day, time.Hour, time.Minute}
    End Function

    Function ClearEepromData(ByVal time As Date) As Boolean
        If ReadByUuid(CommandUuid, 1, 65535) < 0 Then Return False
        Return WriteAck(CharacteristicHandle, New Byte() {8}.Concat(TimeBytes(time)).ToArray(), 3000) = 1
    End Function

    ''' <summary>
    ''' Appends each record as "HH:mm;2;counter;pulses;temperature;light;EnergyFactor;EnergyUnit" to
    ''' its day's file folder/yyyy_MM_dd.csv, with a battery row "HH:mm;9;mV" before the first row
    ''' written to each file and wherever the battery value changes.
    ''' </summary>
    Sub SaveCsvFile(ByVal folder As String, ByVal data() As Byte, ByVal total As UInteger, ByVal manuf As UShort)
        Dim time As New Date(2000 + data(&H24), data(&H25), data(&H26), data(&H27), data(&H28), 0)
        Dim fName As String = "", day As String, battery As Integer = -1, mV As Integer, temperature As Integer
        Dim sWrite As IO.StreamWriter = Nothing
        For address = &H100 To &H100 + CInt(total) - 11 Step 11
            day = folder & "/" & time.ToString("yyyy_MM_dd") & ".csv"
            If fName <> day Then
                If sWrite IsNot Nothing Then sWrite.Close()
                fName = day
                sWrite = New IO.StreamWriter(fName, True)
                battery = -1
            End If
            mV = BitConverter.ToUInt16(data, address + 9)
            If mV <> battery Then
                battery = mV
                sWrite.WriteLine(time.ToString("HH:mm") & ";9;" & battery)
            End If
            temperature = data(address + 6)
            If temperature > 127 Then temperature -= 256
            sWrite.WriteLine(String.Join(";", time.ToString("HH:mm"), 2, BitConverter.ToUInt32(data, address),
                BitConverter.ToUInt16(data, address + 4), temperature, BitConverter.ToUInt16(data, address + 7), EnergyFactor, EnergyUnit))
            time = time.AddMinutes(1)
        Next
        If sWrite IsNot Nothing Then sWrite.Close()
    End Sub
End Module
