Imports System.IO

Public Class MainDialogsTests
    <Fact>
    Public Sub CompanyInformationAboutDiagnosticsAndRegistrationShowTheSampleFileAndDemoMode()
        ResetData()
        ' The captured values start empty or Nothing, so the assertions fail unless each dialog
        ' answer actually ran.
        Dim company As String() = Nothing, about = "", diag = "", reg = "", label = ""
        ' All four menu items are clicked in one job, and the answers follow the same order as the
        ' dialogs those clicks open.
        RunJob(Sub(main)
                   main.MnuCompInfo.PerformClick()
                   ' The label is read once the company dialog has closed, showing that the main
                   ' form's user label carries the company name.
                   label = main.LblUser.Text
                   main.MnuAbout.PerformClick()
                   main.MnuDiag.PerformClick()
                   main.MnuReg.PerformClick()
               End Sub,
               Dialog("CompanyInfo", Sub(f)
                                         Dim c = CType(f, CompanyInfo)
                                         company = {c.LblName.Text, c.LblAddress.Text, c.LblPhone.Text, c.LblFax.Text, c.LblSerial.Text, c.LblLinked.Text}
                                         Click(f, "Command1")
                                     End Sub),
               Dialog("AboutForm", Sub(f)
                                       Dim a = CType(f, AboutForm)
                                       about = a.LblTitle.Text & "|" & a.LblVersion.Text
                                       Click(f, "CmdOK")
                                   End Sub),
               Dialog("Diagnostics", Sub(f)
                                         diag = CType(f, Diagnostics).TxtInfo.Text
                                         Click(f, "CmdClose")
                                     End Sub),
               Dialog("RegOpts", Sub(f)
                                     Dim r = CType(f, RegOpts)
                                     ' Joining a Boolean with & turns ReadOnly into "True" or
                                     ' "False", so both facts fit one string.
                                     reg = r.LblStatus.Text & "|" & r.TxtUserKey.ReadOnly
                                     Click(f, "CmdClose")
                                 End Sub))
        Assert.Equal({"Cargo Sample Ltd", "120 Neilson Street" & vbCrLf & "Penrose" & vbCrLf & "Auckland 1061" & vbCrLf, "09 555 0100", "09 555 0101", "612345678901",
                      "Receivables: 1-1200    Freight: 4-2000" & vbCrLf & vbCrLf & "Payables: 2-1200    Freight: 5-2000"}, company)
        Assert.Equal("Cargo Sample Ltd", label)
        Assert.Equal("Cargo Manager|Version 1.0.0.0", about)
        Assert.Contains("Company file:  Cargo Sample Ltd" & vbCrLf, diag)
        ' Each diagnostics entry ends in vbCrLf, so the expected text includes the break to fix
        ' where each value ends.
        Assert.Contains("Company file Id:  c4a1f3e2-8b5d-4e7a-9f10-2d6c3b8a5e41" & vbCrLf & "User ID:  Administrator" & vbCrLf & "Connected:  Yes" & vbCrLf, diag)
        Assert.Contains("File location:  L (Local)", diag)
        Assert.Contains("CargoSettings.Ini" & vbCrLf, diag)
        ' The licence stays in force: the dialog only shows it and the program stays in Demo mode.
        Assert.Equal("Cargo Manager is not Registered (Demo)|True", reg)
        ' RunMode is unchanged after the registration dialog closes, as it only displays the
        ' licence.
        Assert.Equal("Demo", RunMode)
    End Sub

    <Fact>
    Public Sub TypedReportDatesChosenInPreferencesAreSavedAndUsedAtTheNextStart()
        ResetData()
        ' The index starts at -1, so an unset value can never pass for the expected 3.
        Dim firstMonth = -1, retain = False
        RunJob(Sub(main)
                   main.MnuPrefs.PerformClick()
                   main.MnuExit.PerformClick()
               End Sub,
               Dialog("Preferences", Sub(f)
                                         Dim p = CType(f, Preferences)
                                         firstMonth = p.CmbFirstMonth.SelectedIndex
                                         retain = p.ChkRetainPW.Checked
                                         p.ChkDatefromKeys.Checked = True
                                         Click(f, "Exit_Renamed")
                                     End Sub))
        Assert.Equal(3, firstMonth)
        Assert.True(retain)
        ' VB stores True as -1, so the ticked box is saved as DateFromKeys=-1.
        Assert.Contains("DateFromKeys=-1" & vbCrLf, File.ReadAllText(Path.Combine(Folder, "CargoSettings.Ini")))

        ' The next start reads it from the settings file: the report asks for typed dates. The
        ' phone number chosen in Company Information heads the report; Cancel in the output
        ' choice goes back to the report's filter.
        DatefromKeys = 0
        ' The flag and the remembered dates are cleared, so nothing from the first run carries
        ' over in memory; only the settings file can bring typed dates back.
        LastFromDate = ""
        LastToDate = ""
        RunJob(Sub(main)
                   main.MnuCompInfo.PerformClick()
                   main.MnuRptSalesCustSP.PerformClick()
               End Sub,
               Dialog("CompanyInfo", Sub(f)
                                         CType(f, CompanyInfo).ChkPhone.Checked = True
                                         Click(f, "Exit_Renamed")
                                     End Sub),
               Dialog("DateRange", Sub(f)
                                       Dim d = CType(f, DateRange)
                                       d.TxtFromDate.Text = "1/11/2026"
                                       ' Day 31 of a 30-day month is refused with "The date is not
                                       ' valid", which must be the first message. DateRange then
                                       ' opens again, and only the end date is corrected.
                                       d.TxtToDate.Text = "31/11/2026"
                                       f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))
                                   End Sub),
               Dialog("DateRange", Sub(f)
                                       CType(f, DateRange).TxtToDate.Text = "30/11/2026"
                                       Click(f, "Exit_Renamed")
                                   End Sub),
               Dialog("FilterCustSP", Sub(f) f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))),
               Dialog("PrintOptions", Sub(f) Click(f, "Command1")),
               Dialog("FilterCustSP", Sub(f) f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))),
               Dialog("PrintOptions", Sub(f)
                                          ' On the second pass, Excel output is chosen so the
                                          ' workbook is written and saved.
                                          CType(f, PrintOptions).OptExcel.Checked = True
                                          Click(f, "Exit_Renamed")
                                      End Sub),
               Reply(DialogResult.Yes),
               SaveAs("TypedDates"))
        Assert.Equal("The date is not valid", Messages(0))
        Dim rows = SheetRows("TypedDates")
        ' The phone line appears among the heading rows only because ChkPhone was ticked in
        ' Company Information.
        Assert.Equal({"|||Cargo Sample Ltd", "|||120 Neilson Street", "|||Penrose", "|||Auckland 1061", "|||Phone: 09 555 0100", "",
                      "|||Sales by Customer (With Salesperson)", "|||01/11/2026 to 30/11/2026"}, rows.Take(8).ToArray())
        ' November's sales: Auckland Hardware's invoice 107 and Island Traders' invoice 106.
        Assert.StartsWith("Total Sales = 4448.46", Messages(1))
        ' On this report, margin % is margin over sales: 4448.46 − 2170.00 = 2278.46, and
        ' 2278.46/4448.46 = 0.51. The last figure is 4448.46 − 14000.00 = −9551.54.
        Assert.Contains("||||||||4448.46|2170.00|2278.46|0.51|0.00|4448.46||0.51||0.00|14000.00|0.30|-9551.54", rows)
    End Sub
End Class
