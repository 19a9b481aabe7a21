''' <summary>
''' The main window: the meters in range, read by a double click, and the saved logs, one per
''' folder under FilePath, opened by a double click or exported to one CSV file.
''' </summary>
Public Class frmScan

    Private Sub frmScan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
        Me.Text = AppName
        ShowDevices()
        ShowFiles()
    End Sub

    Private Sub ShowDevices()
        lstDevices.Items.Clear()
        For Each device In ScanDevices()
            If DeviceShow(device) Then lstDevices.Items.Add(device)
        Next
    End Sub

    Private Sub ShowFiles()
        lstFiles.Items.Clear()
        If Not IO.Directory.Exists(FilePath) Then Exit Sub
        For Each folder In IO.Directory.GetDirectories(FilePath)
            lstFiles.Items.Add(IO.Path.GetFileName(folder))
        Next
    End Sub

    ''' <summary>
    ''' Shows that a meter is being read, or clears it.
    ''' </summary>
    Sub ShowAction(ByVal busy As Boolean)
        Cursor = If(busy, Cursors.WaitCursor, Cursors.Default)
        lstDevices.Enabled = Not busy
        lstFiles.Enabled = Not busy
        Application.DoEvents()
    End Sub

    Private Sub btnScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScan.Click
        ShowDevices()
    End Sub

    Private Sub lstDevices_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDevices.DoubleClick
        If lstDevices.SelectedItem Is Nothing Then Exit Sub
        CurrDevice = lstDevices.SelectedItem
        ShowAction(True)
        DeviceClick()
        ShowFiles()
        ShowAction(False)
    End Sub

    Private Sub lstFiles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFiles.DoubleClick
        If lstFiles.SelectedItem Is Nothing Then Exit Sub
        FileClick(lstFiles.SelectedItem)
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        If lstFiles.SelectedItem Is Nothing Then Exit Sub
        Dim dialog As New SaveFileDialog With {.Filter = "CSV|*.csv", .FileName = lstFiles.SelectedItem & ".csv"}
        If dialog.ShowDialog() = DialogResult.OK Then FileExport(lstFiles.SelectedItem, dialog.FileName)
    End Sub
End Class
