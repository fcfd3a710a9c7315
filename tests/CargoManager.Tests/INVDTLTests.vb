''' <summary>
''' Checks the Item Details report. A first pick with nothing ticked is refused, then every item
''' except SV-FRT is ticked and the saved sheet is read back as pipe-joined rows. Below the heading
''' row, with blank rows dropped, the body must be the seven inventory items in number order, and
''' two rows are compared field by field.
''' </summary>
Public Class INVDTLTests
    <Fact>
    Public Sub ItemDetailsGivesOneRowPerTickedItemAfterRefusingNoTicks()
        ResetData()
        RunJob(Sub(main) main.MnuRptItemDtls.PerformClick(),
               NothingTicked(),
               TickAllBut("SV-FRT"),
               SaveAs("InvDtl"))
        Assert.Contains("Please select an entry or Cancel", Messages)
        Dim rows = SheetRows("InvDtl")
        Dim first = RowAt(rows, "Item Number|Item Name|Description|Buy|Sell|Inventory|Buying Unit|Per Buying Unit|Last Cost|Standard Cost|Average Cost|Selling Unit|Per Selling Unit|Selling Price|Tax Inclusive|Selling Tax Code|On Hand|Value On Hand|Committed|On Order|Available|Minimum Level|Default ReOrder|Supplier|Supplier Item Number|Custom List 1|Custom List 2|Custom List 3|Custom Field 1|Custom Field 2|Custom Field 3")
        Dim body = rows.Skip(first + 1).Where(Function(r) r <> "").ToArray()
        ' The seven inventory items by number; the freight item was not chosen.
        Assert.Equal({"FD-300", "FD-310", "HW-100", "HW-110", "KIT-01", "TX-200", "TX-210"}, body.Select(Function(r) r.Split("|"c)(0)).ToArray())
        Assert.Equal("FD-300|Macadamia Nuts 1kg (Ctn 10)|Macadamia Nuts 1kg (Ctn 10)|Y|Y|Y|Each|1.00|150.00|150.00|150.00|Each|1.00|260.00||GST|23.00|3450.00|0.00|0.00|23.00|6.00|12.00|Sunshine Coast Foods Pty Ltd|SCF-MAC10|Food|Australia||0.03", body(0))
        ' body(4) is KIT-01 because the rows follow item number order. Its empty supplier fields
        ' show as adjacent pipes.
        Assert.Equal("KIT-01|Workshop Starter Kit|Workshop Starter Kit|Y|Y|Y|Each|1.00|300.00|300.00|300.00|Each|1.00|650.00||GST|4.00|1200.00|1.00|0.00|3.00|2.00|4.00|||Kits|USA||0.57", body(4))
    End Sub
End Class
