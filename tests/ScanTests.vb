''' <summary>
''' Checks the main window's lists against meter files and saved log folders, and that Init picks
''' the message language from the UI culture.
''' </summary>
Public Class ScanTests
    ''' <summary>
    ''' The main window lists the meters of the family (8200 to 82FF) and the saved logs.
    ''' </summary>
    <Fact>
    Sub MainWindowListsMetersAndSavedLogs()
        Scratch()
        WriteMeter("E1", Memory(&H8201, 1000, Nothing))
        WriteMeter("G1", Memory(&H82FF, &H4064, Nothing))
        ' Manufacturer 8101 hex is outside the family, so it must not be listed.
        WriteMeter("T1", Memory(&H8101, 0, Nothing))
        WriteLog("L1", "2026_03_01", "10:00;9;3000")
        Using scan As New frmScan
            scan.Show()
            ' The device order follows the file listing, which is not fixed, so names are sorted
            ' before comparing.
            Assert.Equal({"E1", "G1"}, scan.lstDevices.Items.Cast(Of mireZa).Select(Function(d) d.Name).OrderBy(Function(n) n))
            Assert.Equal({"L1"}, scan.lstFiles.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Sub InitTakesTheLanguageOfTheUserInterface()
        ' The culture is restored in Finally so that other tests keep their own.
        Dim culture = Threading.Thread.CurrentThread.CurrentUICulture
        Try
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("pl-PL")
            Init()
            Assert.Equal("Brak danych", GetStringMsg("no_data"))
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("en-GB")
            Init()
            Assert.Equal("No data", GetStringMsg("no_data"))
        Finally
            Threading.Thread.CurrentThread.CurrentUICulture = culture
        End Try
    End Sub
End Class
