''' <summary>
''' Options for "Sales by Customer (With Item)". ITPReportModule reads UnitSalePeriod,
''' InvoiceTotalsOnly and DeductionFormat from this form, and the report flags set on OK.
''' </summary>
Public Class FilterITSC
    ''' <summary>
    ''' "M" for units per month, "W" for units per week; ReportITP compares it with "M".
    ''' </summary>
    Public UnitSalePeriod As String = "M"
    Public InvoiceTotalsOnly As Short
    Public DeductionFormat As Boolean

    Private Sub FilterITSC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim N As Integer

        OptSortName.Checked = True
        If SortbyCustItem Then OptSortCustItem.Checked = True
        If SortbyCustID Then OptSortCustID.Checked = True
        If SortbySales Then OptSortSales.Checked = True

        OptAvCost.Checked = True
        If UseLastCost <> 0 Then OptLastCost.Checked = True
        If UseStandardCost <> 0 Then OptStdCost.Checked = True

        ' With neither source chosen before, invoices are offered.
        ChkInvoices.Checked = (IncludeInvoices <> 0 Or IncludeOrders = 0)
        ChkOrders.Checked = (IncludeOrders <> 0)
        ChkClosed.Checked = ClosedSalesOnlyITP
        ChkZeroLines.Checked = IncludeZeroLines
        ChkConvert.Checked = (ConvertToLocal <> 0)

        OptNoGroup.Checked = True
        If FilterByCustGroup <> 0 Then OptFilterCustGroup.Checked = True
        If ReportByCustGroup <> 0 Then OptReportCustGroup.Checked = True

        ' The group combos list the names of the customer and item custom lists, taken from the
        ' list table the cards were read against; rebuilding it here would leave their IDs stale.
        FillListNames(CmbCustList, "C", GroupDefinitionCustomer)
        FillListNames(CmbItemList, "I", GroupDefinitionItem)
        ChkIdentifiers.Checked = (SelectIdentifiers <> 0)
        ChkItemGroup.Checked = (ReportByItemGroup <> 0)
        ChkGroupTotals.Checked = (GroupTotalsOnly <> 0)

        ChkShipAddr.Checked = (UseShippingAddress <> 0)
        ChkDebtor.Checked = (IncludeDebtor <> 0)
        ChkCardDetails.Checked = (IncludeCardDetails <> 0)
        CmbAddress.Items.Clear()
        For N = 1 To 5
            CmbAddress.Items.Add("Address " & N)
        Next N
        ' UseAddress is the 0-based index of the customer's address.
        If UseAddress >= 0 And UseAddress < 5 Then CmbAddress.SelectedIndex = UseAddress Else CmbAddress.SelectedIndex = 0

        ChkInvNo.Checked = (IncludeInvNo <> 0)
        ChkInvTotals.Checked = (InvoiceTotalsOnly <> 0)
        ChkQty.Checked = (IncludeQty <> 0)
        ChkPrice.Checked = (IncludePrice <> 0)
        ChkSales.Checked = (IncludeSales <> 0)
        ChkUnitSales.Checked = (IncludeUnitSales <> 0)
        OptMonth.Checked = True
        If UnitSalePeriod = "W" Then OptWeek.Checked = True
        ChkDeduction.Checked = DeductionFormat

        EnableControls()
    End Sub

    Private Sub EnableControls()
        Dim ByCustGroup As Boolean = OptFilterCustGroup.Checked Or OptReportCustGroup.Checked
        ChkIdentifiers.Enabled = ByCustGroup
        CmbCustList.Enabled = ByCustGroup And Not ChkIdentifiers.Checked
        CmbItemList.Enabled = ChkItemGroup.Checked
        ChkDebtor.Enabled = ChkShipAddr.Checked
        CmbAddress.Enabled = ChkCardDetails.Checked
        OptMonth.Enabled = ChkUnitSales.Checked
        OptWeek.Enabled = ChkUnitSales.Checked
    End Sub

    Private Sub Options_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptNoGroup.CheckedChanged, OptFilterCustGroup.CheckedChanged, OptReportCustGroup.CheckedChanged, ChkIdentifiers.CheckedChanged, ChkItemGroup.CheckedChanged, ChkShipAddr.CheckedChanged, ChkCardDetails.CheckedChanged, ChkUnitSales.CheckedChanged
        EnableControls()
    End Sub

    Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        Dim ByCustGroup As Boolean = OptFilterCustGroup.Checked Or OptReportCustGroup.Checked

        ' Each check leaves the dialog open so the choice can be corrected.
        If Not ChkInvoices.Checked And Not ChkOrders.Checked Then
            iMsgR = MsgBox("Please include Invoices or Sales Orders", MsgBoxStyle.OkOnly, "Sales")
            Exit Sub
        End If
        If ByCustGroup And Not ChkIdentifiers.Checked And CmbCustList.SelectedIndex < 0 Then
            iMsgR = MsgBox("Please select a Customer Group", MsgBoxStyle.OkOnly, "Customer Group")
            Exit Sub
        End If
        If ChkItemGroup.Checked And CmbItemList.SelectedIndex < 0 Then
            iMsgR = MsgBox("Please select an Item Group", MsgBoxStyle.OkOnly, "Item Group")
            Exit Sub
        End If

        ' The deduction is defined before anything is stored; cancelling it keeps this dialog open.
        DeductionFormat = ChkDeduction.Checked
        If DeductionFormat Then
            DefineDeduction.ShowDialog()
            If Not ExitOkay Then Exit Sub
        End If

        SortbyName = OptSortName.Checked
        SortbyCustItem = OptSortCustItem.Checked
        SortbyCustID = OptSortCustID.Checked
        SortbySales = OptSortSales.Checked

        ' CShort gives -1 for a ticked box and 0 otherwise, the values the report tests.
        UseLastCost = CShort(OptLastCost.Checked)
        UseStandardCost = CShort(OptStdCost.Checked)

        IncludeInvoices = CShort(ChkInvoices.Checked)
        IncludeOrders = CShort(ChkOrders.Checked)
        ClosedSalesOnlyITP = ChkClosed.Checked
        IncludeZeroLines = ChkZeroLines.Checked
        ConvertToLocal = CShort(ChkConvert.Checked)

        FilterByCustGroup = CShort(OptFilterCustGroup.Checked)
        ReportByCustGroup = CShort(OptReportCustGroup.Checked)
        SelectIdentifiers = CShort(ByCustGroup And ChkIdentifiers.Checked)
        If ByCustGroup And Not ChkIdentifiers.Checked Then GroupDefinitionCustomer = CmbCustList.Text
        ReportByItemGroup = CShort(ChkItemGroup.Checked)
        If ChkItemGroup.Checked Then GroupDefinitionItem = CmbItemList.Text
        GroupTotalsOnly = CShort(ChkGroupTotals.Checked)
        ' Item totals and location summaries belong to the item report only.
        ItemTotalsOnly = 0
        SummariseByLocn = 0

        UseShippingAddress = CShort(ChkShipAddr.Checked)
        IncludeDebtor = CShort(ChkShipAddr.Checked And ChkDebtor.Checked)
        SelectDebtor = 0
        IncludeCardDetails = CShort(ChkCardDetails.Checked)
        UseAddress = CShort(CmbAddress.SelectedIndex)
        If UseAddress < 0 Then UseAddress = 0
        LinkPurchases = 0

        IncludeInvNo = CShort(ChkInvNo.Checked)
        InvoiceTotalsOnly = CShort(ChkInvTotals.Checked)
        IncludeQty = CShort(ChkQty.Checked)
        IncludePrice = CShort(ChkPrice.Checked)
        IncludeSales = CShort(ChkSales.Checked)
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
