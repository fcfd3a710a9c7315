' Loads one shipment record workbook through Excel interop into module-level shipment fields, and
' supplies helpers for the shipment arrays, currency lookup, cost conversion and item volume
' multipliers. The reader builds a file name from the shipment direction and number and scans the
' top of the first sheet for label cells. It fills string fields from the cell beside each label,
' puts "Unknown" into empty fields and then releases Excel. The helpers work on shared state such
' as MaxShipSub, CurrencySub, N and ItemSub, which callers must set before calling them.
Option Explicit On
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.General
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase

Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Services.General
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Services.Contact
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Services.Company


Partial Module CommonRoutines

    Public Sub ReadMultiLineShippingExcel(ByVal sShipNbr As String)

        ' With no shipping folder known, the dialog is shown first; if it ends with ExitOkay
        ' False, the sub leaves before any field or Excel object is touched.
        If ShippingPath = "" Then
            FilterFileTerms.ShowDialog()
            If ExitOkay = False Then Exit Sub
        End If

        ' ExcelField gets indexes 0 to 10, but only 1 to 10 are filled, so each index matches a
        ' column number.
        ReDim ExcelField(10)
        NbrExcelFields = 10

        SheetNbr = 1
        ' Leading spaces are removed so the number fits both the file name and the "Shipment No"
        ' check, e.g. " 447" with direction IN gives ShippingTermIn & " In 447.XLSX".
        sShipNbr = LTrim(sShipNbr)

        If ShipDirection = "IN" Then sX = ShippingTermIn & " In "
        If ShipDirection = "OUT" Then sX = ShippingTermOut & " Out "

        ShippingFile = sX & sShipNbr & ".XLSX"

        ' ShippingPath is joined to the name directly, so it must already end with a folder
        ' separator.
        If My.Computer.FileSystem.FileExists(ShippingPath & ShippingFile) Then
            FileOkay = True
        Else
            FileOkay = False
            sTxt = "The Shipping Record file " & ShippingFile & " does not exist." & vbCrLf
            sTxt = sTxt & " " & vbCrLf
            iMsgR = MsgBox(sTxt, vbOKOnly, "File not found")
            Exit Sub
        End If
        If FileOkay = False Then GoTo SkipRead


        ' If any Excel step fails, the Catch releases whichever objects exist and rethrows, so the
        ' defaults and the message below are skipped and the caller gets the error.
        Try
        XLWS = Nothing
        XLWB = Nothing
        XLAPP = New Microsoft.Office.Interop.Excel.Application
        XLWB = XLAPP.Workbooks.Open(ShippingPath & ShippingFile)
        XLWS = XLWB.Worksheets(SheetNbr)


        ' Only rows 1 to 20 and columns 1 to 10 are read, so labels further down are ignored.
        For RowNbr = 1 To 20

            For ColNbr = 1 To 10
                If ColNbr <= NbrExcelFields Then
                    ExcelField(ColNbr) = XLWS.Cells(RowNbr, ColNbr).Value
                    ExcelField(ColNbr) = RTrim(ExcelField(ColNbr))
                End If
            Next


            ' Heading version.1

            ' Shipment No.	SN000000447
            ' Supplier
            ' Shipping Company
            ' Date Started	05/11/2022

            ' Staff Name

            ' Vessel Name
            ' Departure Port
            ' Departure Date	05/04/2022
            ' Arrival Port
            ' Arrival Date	26/04/2022
            ' Consignment No	90
            ' Weight KG	5642

            ' Status	All Received
            ' Receiving Wharehouse	4
            ' Received Date	26/04/2022
            ' Inwards No	36
            ' Value in ' Date Changed
            ' Value in Euros	$14,720.00
            ' Invoice Number	3632-0029
            ' Last Change	28/04/2022 5:26 PM



            If UCase(ExcelField(1)) = "SHIPMENT NO" Then
                ' The sheet's number must equal the requested one exactly once trailing spaces are
                ' trimmed; on a mismatch the scan stops, so no later row is read.
                sX = ExcelField(2)
                If sX = sShipNbr Then
                Else
                    FileOkay = False
                    Exit For
                End If
            End If


            ' Either label fills both the supplier and the current customer name.
            If UCase(ExcelField(1)) = "SUPPLIER" Or UCase(ExcelField(1)) = "CUSTOMER" Then
                sSupplier = ExcelField(2)
                sCrtCustName = ExcelField(2)
            End If
            If UCase(ExcelField(1)) = "SHIPPING COMPANY" Then sShipCompany = ExcelField(2)
            If UCase(ExcelField(1)) = "DATE STARTED" Then sDateStarted = ExcelField(2)

            If UCase(ExcelField(1)) = "STAFF NAME" Then sStaffName = ExcelField(2)


            ' The vessel label comes from the carrier term for the direction, e.g. a CarrierOut of
            ' "Truck" matches the label "TRUCK NAME".
            If ShipDirection = "IN" Then
                sX = UCase(CarrierIn)
            Else
                sX = UCase(CarrierOut)
            End If
            sX = sX & " NAME"
            If UCase(ExcelField(1)) = sX Then sVesselName = ExcelField(2)

            If UCase(ExcelField(1)) = "DEPARTURE PORT" Then sDeparturePort = ExcelField(2)
            If UCase(ExcelField(1)) = "DEPARTURE DATE" Then sDepartureDate = ExcelField(2)
            If UCase(ExcelField(1)) = "ARRIVAL PORT" Then sArrivalPort = ExcelField(2)
            If UCase(ExcelField(1)) = "ARRIVAL DATE" Then sArrivalDate = ExcelField(2)
            If UCase(ExcelField(1)) = "CONSIGNMENT NO" Then sConsignNo = ExcelField(2)
            ' Any label that contains WEIGHT matches, so the last such row within the 20 wins.
            If UCase(ExcelField(1)) = "WEIGHT KG" Or UCase(ExcelField(1)).Contains("WEIGHT") Then sWeight = ExcelField(2)


            ' The second label column is 4, with its value in column 5, as in the layout shown
            ' above.
            If UCase(ExcelField(4)) = "STATUS" Then sShipStatus = ExcelField(5)
            If UCase(ExcelField(4)) = "RECEIVING WHAREHOUSE" Then sReceiveWhouse = ExcelField(5)
            If UCase(ExcelField(4)) = "RECEIVED DATE" Then sReceiveDate = ExcelField(5)
            If UCase(ExcelField(4)) = "INWARDS NO" Then sInwardsNo = ExcelField(5)
            If UCase(ExcelField(4)) = "VALUE IN" Then sValueIn = ExcelField(5)
            If UCase(ExcelField(4)) = "VALUE IN EUROS" Then sValueEuros = ExcelField(5)
            If UCase(ExcelField(4)) = "INVOICE AMOUNT" Then sInvoiceAmount = ExcelField(5)
            If UCase(ExcelField(4)) = "LAST CHANGE" Then sLastChange = ExcelField(5)
        Next
        Catch
            If XLWS IsNot Nothing Then ReleaseExcelObject(XLWS)
            XLWS = Nothing
            If XLWB IsNot Nothing Then
                XLWB.Close()
                ReleaseExcelObject(XLWB)
            End If
            XLWB = Nothing
            If XLAPP IsNot Nothing Then
                XLAPP.Quit()
                ReleaseExcelObject(XLAPP)
            End If
            XLAPP = Nothing
            Throw
        End Try

SkipRead:

        ' The fields are never cleared at the start, so a label missing from this file leaves
        ' whatever an earlier call stored. Only these fields get the "Unknown" default; the weight
        ' and most column-4 fields stay as read.
        If sSupplier = "" Then sSupplier = "Unknown"
        If sShipCompany = "" Then sShipCompany = "Unknown"
        If sShipStatus = "" Then sShipStatus = "Unknown"
        If sDateStarted = "" Then sDateStarted = "Unknown"
        If sStaffName = "" Then sStaffName = "Unknown"
        If sVesselName = "" Then sVesselName = "Unknown"
        If sDeparturePort = "" Then sDeparturePort = "Unknown"
        If sDepartureDate = "" Then sDepartureDate = "Unknown"
        If sArrivalPort = "" Then sArrivalPort = "Unknown"
        If sArrivalDate = "" Then sArrivalDate = "Unknown"
        If sConsignNo = "" Then sConsignNo = "Unknown"


        ' FileOkay is False here only after a shipment number mismatch.
        If FileOkay Then

        Else
            sTxt = "The Shipping Record file " & ShippingFile & " does not have valid headings." & vbCrLf
            sTxt = sTxt & " " & vbCrLf
            iMsgR = MsgBox(sTxt, vbOKOnly, "Shipping File not valid")


        End If

        Progress.Hide()
        Progress.Close()
        ProgressShowing = False

        ' On the normal path Excel is released in order: the worksheet, then the closed workbook,
        ' then the application after Quit.
        ReleaseExcelObject(XLWS)
        XLWB.Close()
        ReleaseExcelObject(XLWB)
        XLWB = Nothing
        XLAPP.Quit()
        ReleaseExcelObject(XLAPP)
        XLAPP = Nothing

    End Sub
    ''' <summary>
    ''' Each array is resized to the current MaxShipSub, keeping its entries, so one index still
    ''' selects the same shipment in every array. The caller raises MaxShipSub first.
    ''' </summary>
    Public Sub IncreaseShippingArrays()

        ReDim Preserve ShipFileName(MaxShipSub)
        ReDim Preserve ShipFileDate(MaxShipSub)
        ReDim Preserve ShipFileNo(MaxShipSub)
        ReDim Preserve ShipFileBillType(MaxShipSub)
        ReDim Preserve ShipRecordType(MaxShipSub)
        ReDim Preserve ShipShipmentNo(MaxShipSub)
        ReDim Preserve ShipOrderNo(MaxShipSub)
        ReDim Preserve ShipArrivalPort(MaxShipSub)
        ReDim Preserve ShipArrivalDate(MaxShipSub)
        ReDim Preserve ShipConsignNo(MaxShipSub)
        ReDim Preserve ShipContainerNo(MaxShipSub)
        ReDim Preserve ShipDateStarted(MaxShipSub)
        ReDim Preserve ShipDeparturePort(MaxShipSub)
        ReDim Preserve ShipDepartureDate(MaxShipSub)
        ReDim Preserve ShipInwardsNo(MaxShipSub)
        ReDim Preserve ShipInvoiceAmount(MaxShipSub)
        ReDim Preserve ShipInvoiceNo(MaxShipSub)
        ReDim Preserve ShipLastChange(MaxShipSub)
        ReDim Preserve ShipNotes(MaxShipSub)
        ReDim Preserve ShipReceiveWareHouse(MaxShipSub)
        ReDim Preserve ShipReceiveDate(MaxShipSub)
        ReDim Preserve ShipStatus(MaxShipSub)
        ReDim Preserve ShipStaffName(MaxShipSub)
        ReDim Preserve ShipSupplier(MaxShipSub)
        ReDim Preserve ShipShipCompany(MaxShipSub)
        ReDim Preserve ShipTotal(MaxShipSub)
        ReDim Preserve ShipVoyageNo(MaxShipSub)
        ReDim Preserve ShipWeight(MaxShipSub)
        ReDim Preserve ShipValueIn(MaxShipSub)
        ReDim Preserve ShipValueInEuros(MaxShipSub)
        ReDim Preserve ShipVesselName(MaxShipSub)
    End Sub
    ''' <summary>
    ''' Both arguments are ByRef: a zero rate is changed to 1 for the caller too, and COGS is
    ''' divided, e.g. 150 at rate 0.75 gives 200, then passed to Roundup with 2.
    ''' </summary>
    Public Sub ConvertCOS(ByRef COGS As Decimal, ByRef XExchRate As Decimal)
        If XExchRate = 0 Then XExchRate = 1
        COGS = COGS / XExchRate

        Call Roundup(COGS, 2)
    End Sub
    ''' <summary>
    ''' sCrtForeignCode is compared exactly with each stored code. On a match CurrencySub keeps the
    ''' matched index, the trimmed code, name and rate are returned, and the symbol argument keeps
    ''' whatever the caller passed.
    ''' </summary>
    Public Sub GetCurrencyValues(ByRef sXCurrCode As String, ByRef sXCurrName As String, ByRef sXCurrSymbol As String, ByRef XCurrRate As Decimal)

        sXCurrCode = ""


        For CurrencySub = 1 To TotCurrencySub


            If sCrtForeignCode = CurrencyCode(CurrencySub) Then
                sXCurrCode = RTrim(CurrencyCode(CurrencySub))

                sXCurrName = CurrencyName(CurrencySub)
                XCurrRate = CurrencyRate(CurrencySub)
                Exit For
            End If

        Next
        ' When nothing matched, the loop leaves CurrencySub at TotCurrencySub + 1, so it is reset
        ' to 0. The local currency depends on UserCountry: AUD for "AU", NZD for any other value,
        ' both at rate 1.
        If sXCurrCode = "" Then
            CurrencySub = 0
            If UserCountry = "AU" Then
                sXCurrCode = "AUD"
                sXCurrName = "Local Currency"
                sXCurrSymbol = "$"
                XCurrRate = 1
            Else
                sXCurrCode = "NZD"
                sXCurrName = "Local Currency"
                sXCurrSymbol = "$"
                XCurrRate = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' N selects the source for item ItemSub: 0 gives 1, 1 to 3 look up the item's custom list
    ''' entry text, and 4 to 6 read its custom fields. Val takes the leading number, e.g. "2.5 kg"
    ''' gives 2.5.
    ''' </summary>
    Public Sub GetVolumeMultiplier()
        If N = 0 Then VolumeMultiplier = 1

        If N > 0 And N < 4 Then
            If N = 1 Then XListID = ItemList1ID(ItemSub)
            If N = 2 Then XListID = ItemList2ID(ItemSub)
            If N = 3 Then XListID = ItemList3ID(ItemSub)
            ' A list ID of 0, or an N above 6, leaves VolumeMultiplier at its previous value
            ' before the zero check.
            If XListID > 0 Then
                sX = ""
                For I = 1 To TotListSub
                    If CustomListID(I) = XListID Then
                        sX = CustomListText(I)
                        Exit For
                    End If
                Next
                ' With no matching list entry sX stays empty, Val gives 0, and the check below
                ' turns that into 1.
                VolumeMultiplier = Val(sX)
            End If
        End If
        If N = 4 Then VolumeMultiplier = Val(ItemField1(ItemSub))
        If N = 5 Then VolumeMultiplier = Val(ItemField2(ItemSub))
        If N = 6 Then VolumeMultiplier = Val(ItemField3(ItemSub))

        ' An empty base string marks that no multiplier was found; otherwise the base holds the
        ' number as text, e.g. "2.5".
        If VolumeMultiplier = 0 Then
            sVolumeMultiplierBase = ""
            VolumeMultiplier = 1
        Else
            sVolumeMultiplierBase = VolumeMultiplier
        End If

    End Sub
End Module
