Imports System.IO

Public Class StartTests
    <Fact>
    Public Sub StartOpensTheSampleFileListsReportsAndToolsAndExitWritesTheSettings()
        ResetData()
        Dim label = "", status = "", reports = 0, tools = 0
        ' Values are read into locals inside the job and asserted once RunJob has returned.
        RunJob(Sub(main)
                   label = main.LblUser.Text
                   status = main.StatusBar1.Panels(1).Text
                   main.CmdReports.PerformClick()
                   ' Each count leaves out the grid's new-row placeholder, so 19 and 5 are the
                   ' listed reports and tools.
                   reports = main.DGReports.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
                   main.CmdRptClose.PerformClick()
                   main.CmdTools.PerformClick()
                   tools = main.DGTools.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
                   main.CmdRptClose.PerformClick()
                   ' Exit comes last, after both lists have been closed, and the settings file is
                   ' checked after it.
                   main.CmdExit.PerformClick()
               End Sub)
        Assert.Equal("Cargo Sample Ltd", label)
        Assert.Equal("Local file", status)
        Assert.Equal(19, reports)
        Assert.Equal(5, tools)
        ' The shipped settings file has a few keys; WriteSystemFile at Exit writes all of them.
        Assert.Contains("AllocateValue=", File.ReadAllText(Path.Combine(Folder, "CargoSettings.Ini")))
    End Sub
End Class
