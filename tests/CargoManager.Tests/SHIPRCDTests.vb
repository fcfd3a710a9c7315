Imports System.IO
Imports OfficeOpenXml

''' <summary>
''' Steps shared by the shipping reports (SHIPRCD, SHIPITEM): the shipping records workbook and
''' choosing it in FilterFileLocation.
''' </summary>
Public Module ShippingSteps
    ''' <summary>
    ''' Writes a small shipping records workbook: title rows, the heading row, then shipments each
    ''' followed by their order lines (order lines leave the shipment columns empty). The shipment
    ''' numbers start with the prefix.
    ''' </summary>
    Public Function MakeShippingRecords(ByVal name As String, Optional ByVal titleRows As Integer = 1, Optional ByVal prefix As String = "SH") As String
        Dim file = Path.Combine(Folder, name & ".xlsx")
        If IO.File.Exists(file) Then IO.File.Delete(file)
        Dim rows = Enumerable.Repeat("Shipping Records 2026", titleRows).Concat({
            "Type|Shipment No|Date Started|Staff Name|Supplier|Status|Arrival Port|Arrival Date|Shipping Company|Consignment No|Container No|Vessel Name|Voyage No|Order No|Total",
            "Shipment|SH-101|04/12/2026|Ann Lee|Pacific Metalworks Inc|In Transit|Auckland|20/01/2027|Maersk Line|CN-5501|MSKU1234567|Maersk Elba|612E||350",
            "Order|||||||||||||00000401",
            "Shipment|SH-102|08/12/2026|Tom Reid|Kiwi Textiles Ltd|Booked|Lyttelton|05/02/2027|ANL|CN-5502|ANLU7654321|ANL Wangaratta|77S",
            "Order|||||||||||||00000402",
            "BILL|||||||||||||00000304",
            "Shipment|SH-090|15/09/2026|Ann Lee|Pacific Metalworks Inc|Received|Auckland|30/10/2026|Maersk Line|CN-5400|MSKU1111111|Maersk Elba|598E||120",
            "Order|||||||||||||00000302",
            "Shipment|SH-201|02/12/2026|Tom Reid|Wellington Trade Centre Ltd|Loading|Wellington|18/12/2026|Mainfreight|CN-6001|MFTU5550001|Truck 12|80N",
            "Order|||||||||||||00000202"}).ToArray()
        Using pkg As New ExcelPackage(New FileInfo(file))
            Dim ws = pkg.Workbook.Worksheets.Add("Shipping")
            For r = 0 To rows.Length - 1
                Dim cells = rows(r).Replace("SH-", prefix & "-").Split("|"c)
                For c = 0 To cells.Length - 1
                    If cells(c) <> "" Then ws.Cells(r + 1, c + 1).Value = cells(c)
                Next
            Next
            pkg.Save()
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Answers FilterFileLocation: the Excel File button, its open dialog (the file name typed,
    ''' then Open), then OK.
    ''' </summary>
    Public Function ChooseShippingFile(ByVal file As String) As Answer()
        Return {Dialog("FilterFileLocation", Sub(f) f.BeginInvoke(Sub() Click(f, "ShipButton"))),
                OpenFile(file),
                Dialog("FilterFileLocation", Sub(f) Click(f, "Exit_Renamed"))}
    End Function

End Module

Public Class SHIPRCDTests
    ''' <summary>
    ''' The inward summary's December shipments from MakeShippingRecords. SH-090 started in September.
    ''' Totals are the sheet's Total plus the lines of the purchase orders and bills listed under each
    ''' shipment (SH-101: 350 + order 401; SH-102: order 402 and bill 304); SH-201's sale order is no
    ''' purchase. Sorted by type, then shipment.
    ''' </summary>
    Private Shared ReadOnly InwardSummary As String() =
        {"SH-201|02/12/2026|Tom Reid|Wellington Trade Centre Ltd|Loading|Wellington|18/12/2026|Mainfreight|CN-6001|MFTU5550001|Truck 12|80N|0.00",
         "SH-101|04/12/2026|Ann Lee|Pacific Metalworks Inc|In Transit|Auckland|20/01/2027|Maersk Line|CN-5501|MSKU1234567|Maersk Elba|612E|7858.48|ORDER",
         "SH-102|08/12/2026|Tom Reid|Kiwi Textiles Ltd|Booked|Lyttelton|05/02/2027|ANL|CN-5502|ANLU7654321|ANL Wangaratta|77S|3515.00|BILL"}

    ''' <summary>Answers FilterShipping (sorted by shipping record) and its PrintOptions.</summary>
    Private Shared Function Options(ByVal outward As Boolean, ByVal detail As Boolean, ByVal includeItems As Boolean) As Answer()
        Return {Dialog("FilterShipping", Sub(f)
                                             Dim d = CType(f, FilterShipping)
                                             If outward Then d.OptShipOut.Checked = True Else d.OptShipIn.Checked = True
                                             If detail Then d.OptDetail.Checked = True Else d.OptSummary.Checked = True
                                             d.SrtShip.Checked = True
                                             d.ChkIncludeItems.Checked = includeItems
                                             f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))
                                         End Sub),
                Dialog("PrintOptions", Sub(f) Click(f, "Exit_Renamed"))}
    End Function

    <Fact>
    Public Sub ShippingRecordsListsTheShipmentsStartedInThePeriodWithTheirOrderTotals()
        ResetData()
        Dim answers = Options(False, False, True).ToList()
        answers.Add(Dialog("FilterFileLocation", Sub(f) f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))))
        answers.AddRange(ChooseShippingFile(MakeShippingRecords("ShipRecords")))
        answers.AddRange({Months(12, 2026, 12, 2026), TickAll("FilterTickBoxes"), SaveAs("ShipRcd")})
        RunJob(Sub(main) main.MnuRptShipStatus.PerformClick(), answers.ToArray())
        Assert.Contains("Please provide a Shipping Record file name", Messages)
        Dim rows = SheetRows("ShipRcd")
        Dim first = RowAt(rows, "Shipping Company|Consignment No|Container No|Vessel Name|Voyage No|Total|Type")
        Assert.Equal(InwardSummary, rows.Skip(first + 1).Where(Function(r) r <> "").ToArray())
    End Sub

    <Fact>
    Public Sub ShippingRecordsInDetailListsTheSaleOrderLinesOfOutwardShipments()
        ResetData()
        Dim answers = Options(True, True, True).ToList()
        answers.AddRange(ChooseShippingFile(MakeShippingRecords("ShipRecords")))
        answers.AddRange({Months(12, 2026, 12, 2026), TickAll("FilterTickBoxes"), SaveAs("ShipRcdOut")})
        RunJob(Sub(main) main.MnuRptShipStatus.PerformClick(), answers.ToArray())
        Dim rows = SheetRows("ShipRcdOut").Where(Function(r) r <> "").ToList()
        Dim at = RowAt(rows, "Shipping Record|SH-201||Status|Loading")
        Assert.Equal("Truck Name|Truck 12||Value In|2290.00", rows(at + 10))
        ' Sale order 202 is listed under SH-201 with its lines net of tax; the other shipments have none.
        Assert.Equal({"Date|ID No|Item Number|Description|Location|Quantity|Price|Total|Type",
                      "03/12/2026|00000202|TX-200|Cotton Canvas Roll 50m||10.00|159.00|1590.00|ORDER",
                      "03/12/2026|00000202|FD-310|Roasted Coffee Beans 1kg (Ctn 6)||4.00|175.00|700.00|ORDER",
                      "|||||||2290.00",
                      "|||Total Orders||||2290.00"}, rows.Skip(at + 16).ToArray())
        Assert.Equal(2, rows.Where(Function(r) r = "|||Total Orders||||0.00").Count())
    End Sub

    <Fact>
    Public Sub ShippingRecordsRefusesAPeriodWithoutShipmentsAndAWorkbookWithoutHeadingsInItsFirstRows()
        ResetData()
        Dim answers = Options(False, False, False).ToList()
        answers.AddRange(ChooseShippingFile(MakeShippingRecords("ShipRecords")))
        answers.Add(Months(1, 2027, 1, 2027))
        RunJob(Sub(main) main.MnuRptShipStatus.PerformClick(), answers.ToArray())
        Assert.Equal({"No Shipping Records found with 'Date Started' within the date range"}, Messages.ToArray())

        ' The headings of a second workbook are looked for afresh, in its first three rows only.
        answers = Options(False, False, False).ToList()
        answers.AddRange(ChooseShippingFile(MakeShippingRecords("ShipNoHeadings", 3)))
        answers.Add(Months(12, 2026, 12, 2026))
        RunJob(Sub(main) main.MnuRptShipStatus.PerformClick(), answers.ToArray())
        Assert.Equal({"The Shipping Record file ShipNoHeadings.xlsx does not have valid headings." & vbNewLine & " " & vbNewLine,
                      "No Shipping Records found "}, Messages.ToArray())
    End Sub

    <Fact>
    Public Sub ShippingRecordsReadsOnPastSingleBlankRowsBetweenShipments()
        ResetData()
        ' A blank row after each shipment's block puts SH-201 after the third gap.
        Dim file = MakeShippingRecords("ShipGaps")
        Using pkg As New ExcelPackage(New FileInfo(file))
            For Each r In {10, 8, 5}
                pkg.Workbook.Worksheets(1).InsertRow(r, 1)
            Next
            pkg.Save()
        End Using
        Dim answers = Options(False, False, True).ToList()
        answers.AddRange(ChooseShippingFile(file))
        answers.AddRange({Months(12, 2026, 12, 2026), TickAll("FilterTickBoxes"), SaveAs("ShipRcdGaps")})
        RunJob(Sub(main) main.MnuRptShipStatus.PerformClick(), answers.ToArray())
        Dim rows = SheetRows("ShipRcdGaps")
        Dim first = RowAt(rows, "Shipping Company|Consignment No|Container No|Vessel Name|Voyage No|Total|Type")
        Assert.Equal(InwardSummary, rows.Skip(first + 1).Where(Function(r) r <> "").ToArray())
    End Sub

    <Fact>
    Public Sub EachShipmentsOrderTableStartsWithItsOwnLinesAndSummaryOnNewPagesKeepsItsHeadings()
        ResetData()
        ' Inward in detail: SH-201 has no purchase, SH-101 lists order 401 and SH-102 order 402, each
        ' table with its own lines first.
        Dim answers = Options(False, True, True).ToList()
        answers.AddRange(ChooseShippingFile(MakeShippingRecords("ShipRecords")))
        answers.AddRange({Months(12, 2026, 12, 2026), TickAll("FilterTickBoxes"), SaveAs("ShipRcdIn")})
        RunJob(Sub(main) main.MnuRptShipStatus.PerformClick(), answers.ToArray())
        Dim rows = SheetRows("ShipRcdIn").Where(Function(r) r <> "").ToList()
        Dim tables = Enumerable.Range(0, rows.Count).Where(Function(i) rows(i) = "Date|ID No|Item Number|Description|Location|Quantity|Price|Total|Type").ToList()
        Assert.Equal({"", "00000401", "00000402"}, tables.Select(Function(i) rows(i + 1).Split("|"c)(1)).ToArray())

        ' The summary with a new page for each record still heads its columns.
        answers = Options(False, False, True).ToList()
        answers.AddRange(ChooseShippingFile(MakeShippingRecords("ShipRecords")))
        answers.AddRange({Months(12, 2026, 12, 2026),
                          Dialog("FilterTickBoxes", Sub(f)
                                                        CType(f, FilterTickBoxes).ChkNewPage.Checked = True
                                                        Click(f, "CmdAll")
                                                        Click(f, "Exit_Renamed")
                                                    End Sub),
                          SaveAs("ShipRcdNewPage")})
        RunJob(Sub(main) main.MnuRptShipStatus.PerformClick(), answers.ToArray())
        rows = SheetRows("ShipRcdNewPage")
        Dim first = RowAt(rows, "Shipping Company|Consignment No|Container No|Vessel Name|Voyage No|Total|Type")
        Assert.StartsWith("SH-201|", rows(first + 1))
    End Sub
End Class
