''' <summary>
''' Options for "Sales by Item (With Customer)". ITPReportModule reads DeductionFormat,
''' SummariseByLocation and UnitSalePeriod from this form, and the report flags set on OK.
''' </summary>
Public Class FilterITSM
    Public DeductionFormat As Boolean
    Public SummariseByLocation As Short
    ''' <summary>
    ''' "M" for units per month, "W" for units per week; ReportITP compares it with "M".
    ''' </summary>
    Public UnitSalePeriod As String = "M"

    Private Sub FilterITSM_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OptSortItem.Checked = True
        If SortbyName And Not SortbyItem Then OptSortName.Checked = True

        OptLocnNone.Checked = True
        If SortByLocation Then OptSortLocn.Checked = True
        If SummariseByLocation <> 0 Then OptSummLocn.Checked = True

        OptAvCost.Checked = True
        If UseLastCost <> 0 Then OptLastCost.Checked = True
        If UseStandardCost <> 0 Then OptStdCost.Checked = True

        ' With neither source chosen before, invoices are offered.
        ChkInvoices.Checked = (IncludeInvoices <> 0 Or IncludeOrders = 0)
        ChkOrders.Checked = (IncludeOrders <> 0)
        ChkClosed.Checked = ClosedSalesOnlyITP
        ChkZeroLines.Checked = IncludeZeroLines
        ChkShipAddr.Checked = (UseShippingAddress <> 0)

        OptNoGroup.Checked = True
        If FilterByItemGroup <> 0 Then OptFilterItemGroup.Checked = True
        If ReportByItemGroup <> 0 Then OptReportItemGroup.Checked = True
        If ReportByCustGroup <> 0 Then OptReportCustGroup.Checked = True

        ' The group combos list the names of the item and customer custom lists, taken from the
        ' list table the cards were read against; rebuilding it here would leave their IDs stale.
        FillListNames(CmbItemList, "I", GroupDefinitionItem)
        FillListNames(CmbCustList, "C", GroupDefinitionCustomer)
        ChkIdentifiers.Checked = (SelectIdentifiers <> 0)
        ChkGroupTotals.Checked = (GroupTotalsOnly <> 0)
        ChkItemTotals.Checked = (ItemTotalsOnly <> 0)

        ChkNoCost.Checked = (NoCostCols <> 0)
        ChkInvNo.Checked = (IncludeInvNo <> 0)
        ChkQty.Checked = (IncludeQty <> 0)
        ChkPrice.Checked = (IncludePrice <> 0)
        ChkSales.Checked = (IncludeSales <> 0)
        ChkGST.Checked = (IncludeGSTCol <> 0)
        ChkUnitSales.Checked = (IncludeUnitSales <> 0)
        OptMonth.Checked = True
        If UnitSalePeriod = "W" Then OptWeek.Checked = True
        ChkDeduction.Checked = DeductionFormat

        EnableControls()
    End Sub

    Private Sub EnableControls()
        ' Locations and groups exclude each other in the report, so a location choice turns the
        ' group options off.
        Dim ByLocation As Boolean = Not OptLocnNone.Checked
        GrpGroup.Enabled = Not ByLocation
        CmbItemList.Enabled = OptFilterItemGroup.Checked Or OptReportItemGroup.Checked
        ChkIdentifiers.Enabled = OptReportCustGroup.Checked
        CmbCustList.Enabled = OptReportCustGroup.Checked And Not ChkIdentifiers.Checked
        ' The invoice number, quantity, price, sales and GST choices shape the columns only
        ' without the cost columns.
        ChkInvNo.Enabled = ChkNoCost.Checked
        ChkPrice.Enabled = ChkNoCost.Checked
        ChkSales.Enabled = ChkNoCost.Checked
        ChkGST.Enabled = ChkNoCost.Checked
        OptMonth.Enabled = ChkUnitSales.Checked
        OptWeek.Enabled = ChkUnitSales.Checked
    End Sub

    Private Sub Options_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptLocnNone.CheckedChanged, OptSortLocn.CheckedChanged, OptSummLocn.CheckedChanged, OptNoGroup.CheckedChanged, OptFilterItemGroup.CheckedChanged, OptReportItemGroup.CheckedChanged, OptReportCustGroup.CheckedChanged, ChkIdentifiers.CheckedChanged, ChkNoCost.CheckedChanged, ChkUnitSales.CheckedChanged
        EnableControls()
    End Sub

    Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        Dim ByLocation As Boolean = Not OptLocnNone.Checked
        Dim ByItemGroup As Boolean = Not ByLocation And (OptFilterItemGroup.Checked Or OptReportItemGroup.Checked)
        Dim ByCustGroup As Boolean = Not ByLocation And OptReportCustGroup.Checked

        ' Each check leaves the dialog open so the choice can be corrected.
        If Not ChkInvoices.Checked And Not ChkOrders.Checked Then
            iMsgR = MsgBox("Please include Invoices or Sales Orders", MsgBoxStyle.OkOnly, "Sales")
            Exit Sub
        End If
        If ByItemGroup And CmbItemList.SelectedIndex < 0 Then
            iMsgR = MsgBox("Please select an Item Group", MsgBoxStyle.OkOnly, "Item Group")
            Exit Sub
        End If
        If ByCustGroup And Not ChkIdentifiers.Checked And CmbCustList.SelectedIndex < 0 Then
            iMsgR = MsgBox("Please select a Customer Group", MsgBoxStyle.OkOnly, "Customer Group")
            Exit Sub
        End If

        ' The deduction is defined before anything is stored; cancelling it keeps this dialog open.
        DeductionFormat = ChkDeduction.Checked
        If DeductionFormat Then
            DefineDeduction.ShowDialog()
            If Not ExitOkay Then Exit Sub
        End If

        SortbyItem = OptSortItem.Checked
        SortbyName = OptSortName.Checked
        SortByLocation = OptSortLocn.Checked
        SummariseByLocation = CShort(OptSummLocn.Checked)

        ' CShort gives -1 for a ticked box and 0 otherwise, the values the report tests.
        UseLastCost = CShort(OptLastCost.Checked)
        UseStandardCost = CShort(OptStdCost.Checked)

        IncludeInvoices = CShort(ChkInvoices.Checked)
        IncludeOrders = CShort(ChkOrders.Checked)
        ClosedSalesOnlyITP = ChkClosed.Checked
        IncludeZeroLines = ChkZeroLines.Checked
        UseShippingAddress = CShort(ChkShipAddr.Checked)

        FilterByItemGroup = CShort(ByItemGroup And OptFilterItemGroup.Checked)
        ReportByItemGroup = CShort(ByItemGroup And OptReportItemGroup.Checked)
        If ByItemGroup Then GroupDefinitionItem = CmbItemList.Text
        ReportByCustGroup = CShort(ByCustGroup)
        SelectIdentifiers = CShort(ByCustGroup And ChkIdentifiers.Checked)
        If ByCustGroup And Not ChkIdentifiers.Checked Then GroupDefinitionCustomer = CmbCustList.Text
        GroupTotalsOnly = CShort(ChkGroupTotals.Checked)
        ItemTotalsOnly = CShort(ChkItemTotals.Checked)

        NoCostCols = CShort(ChkNoCost.Checked)
        IncludeInvNo = CShort(ChkInvNo.Checked)
        IncludeQty = CShort(ChkQty.Checked)
        IncludePrice = CShort(ChkPrice.Checked)
        IncludeSales = CShort(ChkSales.Checked)
        IncludeGSTCol = CShort(ChkGST.Checked)
        IncludeUnitSales = CShort(ChkUnitSales.Checked)
        If OptWeek.Checked Then UnitSalePeriod = "W" Else UnitSalePeriod = "M"

        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
