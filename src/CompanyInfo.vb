''' <summary>
''' Shows the connected company's details. ContactDetails holds the letters P and F that put the
''' phone and fax numbers into the report headings. The linked account codes are read from the
''' company file.
''' </summary>
Public Class CompanyInfo
    Public ContactDetails As String = ""
    Public LinkedReceivablesAcCode As String = ""
    Public LinkedReceivablesFreightAcCode As String = ""
    Public LinkedPayablesAcCode As String = ""
    Public LinkedPayablesFreightAcCode As String = ""

    Private Sub CompanyInfo_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Dim I As Integer
        If Not Me.Visible Then Exit Sub
        ' Labels would take a single & as a mnemonic marker.
        LblName.Text = Replace(ReportCompany, "&", "&&")
        sX = ""
        For I = 1 To 5
            If Address(I) <> "" Then sX = sX & Address(I) & vbCrLf
        Next
        LblAddress.Text = Replace(sX, "&", "&&")
        LblPhone.Text = DBasePhone
        LblFax.Text = DBaseFax
        LblSerial.Text = CompanySerialNumber
        ChkPhone.Checked = InStr(ContactDetails, "P") > 0
        ChkFax.Checked = InStr(ContactDetails, "F") > 0
        LblLinked.Text = "Receivables: " & LinkedReceivablesAcCode & "    Freight: " & LinkedReceivablesFreightAcCode & vbCrLf & vbCrLf &
            "Payables: " & LinkedPayablesAcCode & "    Freight: " & LinkedPayablesFreightAcCode
    End Sub

    Private Sub Exit_Renamed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Exit_Renamed.Click
        ContactDetails = ""
        If ChkPhone.Checked Then ContactDetails = ContactDetails & "P"
        If ChkFax.Checked Then ContactDetails = ContactDetails & "F"
        Me.Close()
    End Sub

    Private Sub Command1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub
End Class
