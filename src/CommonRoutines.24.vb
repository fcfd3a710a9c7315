' Reads a shipping spreadsheet through Excel automation into the module's parallel Ship* arrays,
' one entry for each data row that has content. Heading text in the first rows decides which of
' the first 26 columns feeds each field. Once the record type and shipment number columns are
' found, each later row is copied in: blanks become "Unknown", and order rows inherit the last
' shipment number. Reading ends after three consecutive empty rows. If no headings turn up by row
' 3, the file is reported as having invalid headings. The Excel application, workbook and sheet
' live in shared fields and are quit and released at the end, or before an exception is rethrown.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.Office.Interop
Partial Module CommonRoutines
	
	''' <summary>
	''' ShippingPath is joined directly to ShippingFile with no separator added, so the path value
	''' must already end where the file name begins.
	''' </summary>
	Public Sub ReadSingleLineShippingExcel()
        'hard coded allows existing older code to be used to read new spreadsheet
        'fields are in different columns in new files to speed up programming changes
        'new showing all lines individually rather than haveing a header then single shipping record
        'header information being filled down

        Dim Col As Short
        ' Counts consecutive rows whose type, shipment and order cells are all blank; any row with
        ' data resets it to 0.
        Dim MissLine As Short

        ' With no path set, the FilterFileTerms dialog is shown, and the read is abandoned if
        ' ExitOkay is False after the dialog closes.
        If ShippingPath = "" Then
            FilterFileTerms.ShowDialog()
            If ExitOkay = False Then
                Exit Sub
            End If
        End If

        ' The arrays start with a single element at index 0; records are stored from index 1, so
        ' TotShipSub is both the last used index and the record count.
        TotShipSub = 0
        MaxShipSub = 0

        ' ReDim without Preserve discards any records from a previous read.
        ReDim ShipFileName(MaxShipSub)
        ReDim ShipFileDate(MaxShipSub)
        ReDim ShipFileNo(MaxShipSub)
        ReDim ShipFileBillType(MaxShipSub)
        ReDim ShipRecordType(MaxShipSub)
        ReDim ShipShipmentNo(MaxShipSub)
        ReDim ShipOrderNo(MaxShipSub)
        ReDim ShipArrivalPort(MaxShipSub)
        ReDim ShipArrivalDate(MaxShipSub)
        ReDim ShipConsignNo(MaxShipSub)
        ReDim ShipContainerNo(MaxShipSub)
        ReDim ShipDateStarted(MaxShipSub)
        ReDim ShipDeparturePort(MaxShipSub)
        ReDim ShipDepartureDate(MaxShipSub)
        ReDim ShipInwardsNo(MaxShipSub)
        ReDim ShipInvoiceAmount(MaxShipSub)
        ReDim ShipInvoiceNo(MaxShipSub)
        ReDim ShipLastChange(MaxShipSub)
        ReDim ShipNotes(MaxShipSub)
        ReDim ShipReceiveWareHouse(MaxShipSub)
        ReDim ShipReceiveDate(MaxShipSub)
        ReDim ShipStatus(MaxShipSub)
        ReDim ShipStaffName(MaxShipSub)
        ReDim ShipSupplier(MaxShipSub)
        ReDim ShipShipCompany(MaxShipSub)
        ReDim ShipTotal(MaxShipSub)
        ReDim ShipVoyageNo(MaxShipSub)
        ReDim ShipWeight(MaxShipSub)
        ReDim ShipValueIn(MaxShipSub)
        ReDim ShipValueInEuros(MaxShipSub)
        ReDim ShipVesselName(MaxShipSub)

        MissLine = 0


        ' Only columns 1 to 26 are read, so a heading further right is never found. A heading that
        ' is not found leaves its column at 0, and ExcelField(0) is never filled by the row loop.
        NbrExcelFields = 26
        ReDim ExcelField(NbrExcelFields)
        RecCount = 0
        SheetNbr = 1
        ' Started stays false until a heading row is recognised; until then each row is treated as
        ' a possible heading row.
        Started = 0
        ' The heading columns are found afresh in each file.
        ShipRecordTypeCol = 0 : ShipShipmentNoCol = 0 : ShipOrderNoCol = 0 : ShipStatusCol = 0 : ShipContainerNoCol = 0 : ShipArrivalPortCol = 0 : ShipArrivalDateCol = 0
        ShipConsignNoCol = 0 : ShipDateStartedCol = 0 : ShipDeparturePortCol = 0 : ShipDepartureDateCol = 0 : ShipInvoiceNoCol = 0 : ShipInvoiceAmountCol = 0 : ShipInwardsNoCol = 0
        ShipLastChangeCol = 0 : ShipNotesCol = 0 : ShipReceiveWareHouseCol = 0 : ShipReceiveDateCol = 0 : ShipShipCompanyCol = 0 : ShipStaffNameCol = 0 : ShipSupplierCol = 0
        ShipTotalCol = 0 : ShipValueInCol = 0 : ShipValueInEurosCol = 0 : ShipVesselNameCol = 0 : ShipVoyageNoCol = 0 : ShipWeightCol = 0

        If My.Computer.FileSystem.FileExists(ShippingPath & ShippingFile) Then
            FileOkay = True
        Else
            FileOkay = False
            sTxt = "The Shipping Record file " & ShippingFile & " does not exist." & vbNewLine
            sTxt = sTxt & " " & vbNewLine
            iMsgR = MsgBox(sTxt, 0, "File not found")
            Exit Sub
        End If

        If FileOkay Then
            Try
            XLWS = Nothing
            XLWB = Nothing
            XLApp = New Excel.Application

            XLWB = XLApp.Workbooks.Open(ShippingPath & ShippingFile)

            ' Only the first worksheet is read.
            XLWS = XLWB.Worksheets(SheetNbr)

            ' LastRow is the row of the sheet's last used cell, which can lie past the real data;
            ' the blank-row rule below usually stops the loop first.
            LastRow = XLWS.Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell).Row

            For RowNbr = 1 To LastRow
                If RowNbr = 1 Then
                    ' The progress bar is set up once, on the first row, with LastRow as its
                    ' maximum.
                    Progress.PBar.Minimum = 0
                    Progress.PBar.Maximum = LastRow
                    Progress.Text = "Reading Shipping Records ..."
                    Progress.Show()
                    ProgressShowing = True
                End If


                For ColNbr = 1 To NbrExcelFields
                    ' A blank cell's Value is Nothing, and RTrim returns an empty string for it.
                    ' Numbers and dates reach ExcelField as text through RTrim's string parameter.
                    ExcelField(ColNbr) = XLWS.Cells(RowNbr, ColNbr).Value
                    ExcelField(ColNbr) = RTrim(ExcelField(ColNbr))
                Next

                If Started Then

                    ' A row with no type, shipment or order number is skipped. Three such rows
                    ' in a row end the read.
                    If ExcelField(ShipRecordTypeCol) = "" And ExcelField(ShipShipmentNoCol) = "" And ExcelField(ShipOrderNoCol) = "" Then
                        ' A skipped row jumps past the store, but it still passes through the
                        ' label, where the three-blank-row limit is checked.
                        MissLine = MissLine + 1
                        GoTo MissingLine
                    End If
                    MissLine = 0

                    ' On the first pass, a blank type with an order number present becomes
                    ' "ORDER"; after that the condition is false, so later passes turn blank
                    ' fields into "Unknown". For example, type "" with order "PO1" gives type
                    ' "ORDER", and the row is then handled as an order row below.
                    For I = 1 To NbrExcelFields
                        If ExcelField(ShipRecordTypeCol) = "" And ExcelField(ShipOrderNoCol) <> "" Then
                            ExcelField(ShipRecordTypeCol) = "ORDER"
                        Else
                            If ExcelField(I) = "" Then
                                ExcelField(I) = "Unknown"
                            End If
                        End If
                    Next

                    TotShipSub = TotShipSub + 1

                    ' Capacity grows in steps of 100: the first record takes MaxShipSub from 0 to
                    ' 100, and the 101st takes it to 200.
                    If TotShipSub > MaxShipSub Then
                        MaxShipSub = MaxShipSub + 100
                        IncreaseShippingArrays()
                    End If
                    ' Any type containing SHIP is normalised to "SHIPMENT", and its shipment
                    ' number becomes the one later order rows inherit.
                    If UCase(ExcelField(ShipRecordTypeCol)).Contains("SHIP") Then
                        ExcelField(ShipRecordTypeCol) = "SHIPMENT"
                        sLastShipmentNo = ExcelField(ShipShipmentNoCol)
                    End If
                    ' An order row always takes the last shipment's number, replacing whatever its
                    ' own shipment cell held.
                    If UCase(ExcelField(ShipRecordTypeCol)).Contains("ORDER") Then
                        ExcelField(ShipRecordTypeCol) = "ORDER"
                        ExcelField(ShipShipmentNoCol) = sLastShipmentNo
                    End If
                    ' A blank shipment number has already become "Unknown" above, so both values
                    ' are treated as missing. Example: a shipment row "S100" followed by a row
                    ' with no shipment number stores "S100" for both.
                    If ExcelField(ShipShipmentNoCol) = "" Or ExcelField(ShipShipmentNoCol) = "Unknown" Then
                        ExcelField(ShipShipmentNoCol) = sLastShipmentNo
                    End If
                    ' Every record from this reader is tagged as file 1.
                    ShipFileNo(TotShipSub) = 1

                    ShipRecordType(TotShipSub) = ExcelField(ShipRecordTypeCol)
                    ShipShipmentNo(TotShipSub) = ExcelField(ShipShipmentNoCol)
                    ShipOrderNo(TotShipSub) = ExcelField(ShipOrderNoCol)
                    ShipArrivalPort(TotShipSub) = ExcelField(ShipArrivalPortCol)
                    ShipArrivalDate(TotShipSub) = ExcelField(ShipArrivalDateCol)
                    ShipConsignNo(TotShipSub) = ExcelField(ShipConsignNoCol)
                    ShipContainerNo(TotShipSub) = ExcelField(ShipContainerNoCol)
                    ShipDateStarted(TotShipSub) = ExcelField(ShipDateStartedCol)
                    ShipDeparturePort(TotShipSub) = ExcelField(ShipDeparturePortCol)
                    ShipDepartureDate(TotShipSub) = ExcelField(ShipDepartureDateCol)
                    ShipInwardsNo(TotShipSub) = ExcelField(ShipInwardsNoCol)
                    ShipInvoiceAmount(TotShipSub) = ExcelField(ShipInvoiceAmountCol)
                    ShipInvoiceNo(TotShipSub) = ExcelField(ShipInvoiceNoCol)
                    ShipLastChange(TotShipSub) = ExcelField(ShipLastChangeCol)
                    ShipNotes(TotShipSub) = ExcelField(ShipNotesCol)
                    ShipReceiveWareHouse(TotShipSub) = ExcelField(ShipReceiveWareHouseCol)
                    ShipReceiveDate(TotShipSub) = ExcelField(ShipReceiveDateCol)
                    ShipStatus(TotShipSub) = ExcelField(ShipStatusCol)
                    ShipStaffName(TotShipSub) = ExcelField(ShipStaffNameCol)
                    ShipSupplier(TotShipSub) = ExcelField(ShipSupplierCol)
                    ShipShipCompany(TotShipSub) = ExcelField(ShipShipCompanyCol)
                    ' A blank Total has become "Unknown" above, which Val reads as 0.
                    ShipTotal(TotShipSub) = Val(ExcelField(ShipTotalCol))
                    ShipVoyageNo(TotShipSub) = ExcelField(ShipVoyageNoCol)
                    ShipValueIn(TotShipSub) = ExcelField(ShipValueInCol)
                    ShipValueInEuros(TotShipSub) = ExcelField(ShipValueInEurosCol)
                    ShipVesselName(TotShipSub) = ExcelField(ShipVesselNameCol)
                    ShipWeight(TotShipSub) = ExcelField(ShipWeightCol)
                Else
                    ' Each heading cell is tested against every field, so when several cells match
                    ' the same test, the rightmost one wins. Tests using Contains match any
                    ' heading holding that word, for example any heading with ORDER in it.
                    For Col = 1 To NbrExcelFields
                        If UCase(ExcelField(Col)).Contains("TYPE") Then
                            ShipRecordTypeCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "SHIPMENT NO" Then
                            ShipShipmentNoCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "STATUS" Then
                            ShipStatusCol = Col
                        End If
                        ' "CONTAINER" is matched both by Contains here and exactly below; either
                        ' way the column is assigned.
                        If UCase(ExcelField(Col)).Contains("ORDER") Then
                            ShipOrderNoCol = Col
                        End If
                        If UCase(ExcelField(Col)).Contains("CONTAINER") Then
                            ShipContainerNoCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "ARRIVAL PORT" Then
                            ShipArrivalPortCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "ARRIVAL DATE" Then
                            ShipArrivalDateCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "CONSIGNMENT NO" Then
                            ShipConsignNoCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "CONTAINER NO" Then
                            ShipContainerNoCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "DATE STARTED" Then
                            ShipDateStartedCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "DEPARTURE PORT" Then
                            ShipDeparturePortCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "DEPARTURE DATE" Then
                            ShipDepartureDateCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "INVOICE NO" Then
                            ShipInvoiceNoCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "INVOICE AMOUNT" Then
                            ShipInvoiceAmountCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "INWARDS NO" Then
                            ShipInwardsNoCol = Col
                        End If
                        If UCase(ExcelField(Col)).Contains("CHANGE") Then
                            ShipLastChangeCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "NOTES" Then
                            ShipNotesCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "RECEIVING WAREHOUSE" Then
                            ShipReceiveWareHouseCol = Col
                        End If
                        ' Either heading name maps to the received date.
                        If UCase(ExcelField(Col)) = "RECEIVED DATE" Or UCase(ExcelField(Col)) = "LANDED DATE" Then
                            ShipReceiveDateCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "SHIPPING COMPANY" Then
                            ShipShipCompanyCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "STAFF NAME" Then
                            ShipStaffNameCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "TOTAL" Then
                            ShipTotalCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "SUPPLIER" Then
                            ShipSupplierCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "VALUE IN" Then
                            ShipValueInCol = Col
                        End If
                        If UCase(ExcelField(Col)).Contains("EUROS") Then
                            ShipValueInEurosCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "VESSEL NAME" Then
                            ShipVesselNameCol = Col
                        End If
                        If UCase(ExcelField(Col)) = "VOYAGE NO" Then
                            ShipVoyageNoCol = Col
                        End If
                        ' The Contains test already covers "WEIGHT KG", so any heading mentioning
                        ' WEIGHT is taken.
                        If UCase(ExcelField(Col)) = "WEIGHT KG" Or UCase(ExcelField(Col)).Contains("WEIGHT") Then
                            ShipWeightCol = Col
                        End If

                        ' Once both key columns are known, Started is set, but the remaining cells
                        ' of the same row are still scanned, so headings to their right are also
                        ' mapped.
                        If ShipRecordTypeCol > 0 And ShipShipmentNoCol > 0 Then
                            Started = True
                        End If
                    Next
                End If


                ' Headings must be on row 1, 2 or 3; a third row without them marks the file
                ' invalid and stops reading.
                If Not Started And RowNbr > 2 Then
                    FileOkay = False
                    Exit For
                End If

' Blank rows and heading rows also reach this point. On these, sLastShipmentNo is reset from the
' last stored record, or from index 0 before any record exists.
MissingLine:
                sLastShipmentNo = ShipShipmentNo(TotShipSub)

                ' The third consecutive blank row ends the read before it is counted in the
                ' progress bar.
                If MissLine >= 3 Then
                    Exit For
                End If

                RecCount = RecCount + 1
                Progress.PBar.Value = RecCount
                ' Lets the progress form repaint during a long read.
                Application.DoEvents()
            Next
            Catch
                If XLWS IsNot Nothing Then
                    ReleaseExcelObject(XLWS)
                    XLWS = Nothing
                End If
                If XLWB IsNot Nothing Then
                    XLWB.Close()
                    ReleaseExcelObject(XLWB)
                    XLWB = Nothing
                End If
                If XLApp IsNot Nothing Then
                    XLApp.Quit()
                    ReleaseExcelObject(XLApp)
                    XLApp = Nothing
                End If
                Throw
            End Try
        End If

        ' Only an invalid file produces a message here; a good read finishes silently.
        If FileOkay Then
        Else
            sTxt = "The Shipping Record file " & ShippingFile & " does not have valid headings." & vbNewLine
            sTxt = sTxt & " " & vbNewLine
            iMsgR = MsgBox(sTxt, 0, "Shipping File not valid")
        End If

        Progress.Hide()
        Progress.Close()
        ProgressShowing = False

        ' This release runs for invalid-heading files as well, since Excel was opened for them
        ' too. It follows the same sheet, workbook, application order as the failure path.
        ReleaseExcelObject(XLWS)
        XLWB.Close()
        ReleaseExcelObject(XLWB)
        XLWB = Nothing
        XLApp.Quit()
        ReleaseExcelObject(XLApp)
        XLApp = Nothing

    End Sub

End Module
