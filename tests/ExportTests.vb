''' <summary>
''' Exports a log with two day files through FileExport. It checks that rows come out in date order
''' with a full date, and that each record carries its day's battery value in volts (3000 mV as 3).
''' It also checks that Lang picks the header's language.
''' </summary>
Public Class ExportTests
    <Fact>
    Sub FileExport_WritesEveryDayWithItsBattery()
        Dim folder = Scratch()
        WriteLog("L1", "2026_03_02", "00:00;9;2000", "00:00;2;3;2;-5;9;1000;0")
        WriteLog("L1", "2026_03_01", "23:58;9;3000", "23:58;2;1;2;-5;9;1000;0", "23:59;2;2;1;-5;9;1000;0")
        Dim csv = IO.Path.Combine(folder, "L1.csv")
        Lang = "PL"
        FileExport("L1", csv)
        Dim lines = IO.File.ReadAllLines(csv)
        Assert.StartsWith("czas; impulsy;", lines(0))
        Assert.Equal({"2026-03-01 23:58;1;2;-5;9;1000;0;3", "2026-03-01 23:59;2;1;-5;9;1000;0;3",
                      "2026-03-02 00:00;3;2;-5;9;1000;0;2"}, lines.Skip(1))
        Lang = "EN"
        FileExport("L1", csv)
        Assert.StartsWith("timestamp; total_usage;", IO.File.ReadAllLines(csv)(0))
    End Sub
End Class
