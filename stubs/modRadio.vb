''' <summary>
''' Stand-in for the Bluetooth LE adapter and the meters in range, which are a device and can't be
''' had here. Each *.bin file in the folder that the environment variable METERS_DIR names is one
''' meter: the file's name is the meter's name and its bytes are the meter's memory (64 KiB at
''' most, bytes past the end read FF). The calls act on CurrDevice's meter.
''' </summary>
Module modRadio
    Public CharacteristicHandle As UShort
    Public CharacteristicValue As Byte()
    Const NameHandle As UShort = 3
    Const CommandHandle As UShort = 16
    ' What the next read of the command characteristic returns.
    Dim pending As Byte() = {}

    Function ScanDevices() As List(Of mireZa)
        Dim found As New List(Of mireZa)
        Dim folder = Environment.GetEnvironmentVariable("METERS_DIR")
        If folder = "" OrElse Not IO.Directory.Exists(folder) Then Return found
        For Each meter In IO.Directory.GetFiles(folder, "*.bin")
            found.Add(New mireZa With {.Name = IO.Path.GetFileNameWithoutExtension(meter), .Manuf = BitConverter.ToUInt16(Memory(meter), 0)})
        Next
        Return found
    End Function

    Private Function MeterFile() As String
        Return IO.Path.Combine(Environment.GetEnvironmentVariable("METERS_DIR"), CurrDevice.Name & ".bin")
    End Function

    Private Function Memory(ByVal meter As String) As Byte()
        Dim mem(65535) As Byte, bytes = IO.File.ReadAllBytes(meter)
        For i = 0 To mem.Length - 1
            mem(i) = If(i < bytes.Length, bytes(i), &HFF)
        Next
        Return mem
    End Function

    Function ReadByUuid(ByVal uuid As String, ByVal first As Integer, ByVal last As Integer) As Integer
        Dim handle As UShort
        Select Case uuid
            Case "2A00" : handle = NameHandle
            Case CommandUuid : handle = CommandHandle
            Case Else : Return -1
        End Select
        If handle < first OrElse handle > last Then Return -1
        CharacteristicHandle = handle
        Return ReadByHandle(handle)
    End Function

    Function ReadByHandle(ByVal handle As UShort) As Integer
        If Not IO.File.Exists(MeterFile()) Then Return -1
        Select Case handle
            Case NameHandle : CharacteristicValue = Text.Encoding.UTF8.GetBytes(CurrDevice.Name)
            Case CommandHandle : CharacteristicValue = pending
            Case Else : Return -1
        End Select
        Return CharacteristicValue.Length
    End Function

    ''' <summary>
    ''' [7, n, lo, hi] makes the next read return n words from address hi*256+lo; [8, yy, MM, dd,
    ''' HH, mm] empties the log and sets its start time. Returns 1 when the meter acknowledges.
    ''' </summary>
    Function WriteAck(ByVal handle As UShort, ByVal value As Byte(), ByVal timeout As Integer) As Integer
        If handle <> CommandHandle OrElse Not IO.File.Exists(MeterFile()) Then Return 0
        Dim mem = Memory(MeterFile())
        If value.Length = 4 AndAlso value(0) = 7 Then
            Dim address As Integer = value(3) * 256 + value(2)
            pending = New Byte(value(1) * 2 - 1) {}
            For i = 0 To pending.Length - 1
                pending(i) = If(address + i < mem.Length, mem(address + i), &HFF)
            Next
        ElseIf value.Length = 6 AndAlso value(0) = 8 Then
            mem(&H22) = 0
            mem(&H23) = 0
            Array.Copy(value, 1, mem, &H24, 5)
            Dim size = Math.Max(New IO.FileInfo(MeterFile()).Length, &H29)
            IO.File.WriteAllBytes(MeterFile(), mem.Take(size).ToArray())
        Else
            Return 0
        End If
        Return 1
    End Function

    Sub Disconnect()
        pending = {}
    End Sub
End Module
