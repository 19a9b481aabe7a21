<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helpers: a scratch folder for the saved logs and the meters after the start's Init, meters written as their
''' memory, saved logs written as their CSV rows, clicks, and the forms that a call shows modally.
''' </summary>
Module Helpers
    Function Scratch() As String
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "renraRo-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(folder, "meters"))
        Environment.SetEnvironmentVariable("METERS_DIR", IO.Path.Combine(folder, "meters"))
        Init()
        FilePath = IO.Path.Combine(folder, "logs")
        Return folder
    End Function

    ''' <summary>
    ''' A meter's memory: manufacturer code, setting word, start time (Nothing: never set) and
    ''' records of {counter, pulses, temperature, light, battery}.
    ''' </summary>
    Function Memory(ByVal manuf As UShort, ByVal setting As UShort, ByVal start As Date?, ByVal ParamArray records()() As Integer) As Byte()
        Dim mem(&H100 + records.Length * 11 - 1) As Byte
        For i = 0 To &HFF : mem(i) = &HFF : Next
        BitConverter.GetBytes(manuf).CopyTo(mem, 0)
        BitConverter.GetBytes(setting).CopyTo(mem, &H20)
        BitConverter.GetBytes(CUShort(records.Length * 11)).CopyTo(mem, &H22)
        If start.HasValue Then
            Dim t = start.Value
            mem(&H24) = t.Year - 2000 : mem(&H25) = t.Month : mem(&H26) = t.Day : mem(&H27) = t.Hour : mem(&H28) = t.Minute
        End If
        For i = 0 To records.Length - 1
            Dim r = records(i), a = &H100 + i * 11
            BitConverter.GetBytes(CUInt(r(0))).CopyTo(mem, a)
            BitConverter.GetBytes(CUShort(r(1))).CopyTo(mem, a + 4)
            mem(a + 6) = r(2) And &HFF
            BitConverter.GetBytes(CUShort(r(3))).CopyTo(mem, a + 7)
            BitConverter.GetBytes(CUShort(r(4))).CopyTo(mem, a + 9)
        Next
        Return mem
    End Function

    Function WriteMeter(ByVal name As String, ByVal mem As Byte()) As String
        Dim meter = IO.Path.Combine(Environment.GetEnvironmentVariable("METERS_DIR"), name & ".bin")
        IO.File.WriteAllBytes(meter, mem)
        Return meter
    End Function

    Function WriteLog(ByVal name As String, ByVal day As String, ByVal ParamArray rows() As String) As String
        Dim folder = IO.Path.Combine(FilePath, name)
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllLines(IO.Path.Combine(folder, day & ".csv"), rows)
        Return folder
    End Function

    Sub Click(ByVal control As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Runs work and hands each form that it shows modally to check, then closes it. Returns those
    ''' forms; a failed check fails the call.
    ''' </summary>
    Function Modal(ByVal work As Action, Optional ByVal check As Action(Of Form) = Nothing) As List(Of Form)
        Dim shown As New List(Of Form), failure As Exception = Nothing
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                For Each f In Application.OpenForms.OfType(Of Form)().Where(Function(x) x.Modal AndAlso Not shown.Contains(x)).ToList()
                    shown.Add(f)
                    Try
                        If check IsNot Nothing Then check(f)
                    Catch ex As Exception
                        failure = If(failure, ex)
                    End Try
                    f.Close()
                Next
            End Sub
        timer.Start()
        Try
            work()
        Finally
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Throw failure
        Return shown
    End Function
End Module
