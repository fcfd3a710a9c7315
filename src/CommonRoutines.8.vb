' Adds up to three values to a shared store of customer custom lists, one value per list number 1
' to 3, unless that value is already held under the same list. Each non-empty value is looked up
' in the parallel CustomList arrays. When it is absent, the list's own ID counter is advanced, the
' CustList record is filled in, and the record is appended at TotListSub. The counters, arrays and
' XList IDs are module state kept across calls.
Partial Module CommonRoutines

    Public Sub UpdateCustomerCustomlists(ByRef sX1 As String, ByVal sX2 As String, ByVal sX3 As String, ByVal sXA1 As String, ByVal sXA2 As String, ByVal sXA3 As String)

        ' Each XList ID stays 0 unless its value is newly added in this call; a value that is
        ' already present also leaves it at 0.
        XList1ID = 0
        XList2ID = 0
        XList3ID = 0

        sX = ""

        For I = 1 To 3
            If I = 1 Then sX = sX1
            If I = 2 Then sX = sX2
            If I = 3 Then sX = sX3

            ' An empty value skips that list completely, with no lookup and no add.
            If sX = "" Then GoTo NextI

            N = 0
            For J = 1 To TotListSub
                ' Matching checks type "C", the text and the list number, so a value counts as
                ' found only when it is already held under this same list.
                If CustomListType(J) = "C" And CustomListText(J) = sX And CustomListNbr(J) = I Then
                    N = J
                    Exit For
                End If
            Next

            ' N stays 0 only when nothing matched; with TotListSub at 0 the search loop runs no
            ' passes, so every non-empty value is added.
            If N = 0 Then
                If I = 1 Then
                    ' Each list number has its own counter, so IDs are unique only within a list;
                    ' if MaxCustListSub1 is 7, the new entry gets 8.
                    MaxCustListSub1 = MaxCustListSub1 + 1
                    CustList.ID = MaxCustListSub1
                End If
                If I = 2 Then
                    MaxCustListSub2 = MaxCustListSub2 + 1
                    CustList.ID = MaxCustListSub2
                End If
                If I = 3 Then
                    MaxCustListSub3 = MaxCustListSub3 + 1
                    CustList.ID = MaxCustListSub3
                End If

                CustList.Text = sX
                CustList.Nbr = I

                If I = 1 Then
                    CustList.Name = sXA1
                    XList1ID = MaxCustListSub1
                End If
                If I = 2 Then
                    CustList.Name = sXA2
                    XList2ID = MaxCustListSub2
                End If
                If I = 3 Then
                    CustList.Name = sXA3
                    XList3ID = MaxCustListSub3
                End If

                CustList.Type = "Customer"

                TotListSub = TotListSub + 1

                ' Growth is in steps of 50, so MaxListSub 50 with TotListSub 51 becomes 100, and
                ' all five arrays are resized together to stay parallel.
                If TotListSub > MaxListSub Then
                    MaxListSub = MaxListSub + 50
                    ReDim Preserve CustomListID(MaxListSub)
                    ReDim Preserve CustomListText(MaxListSub)
                    ReDim Preserve CustomListNbr(MaxListSub)
                    ReDim Preserve CustomListName(MaxListSub)
                    ReDim Preserve CustomListType(MaxListSub)
                End If

                CustomListID(TotListSub) = CustList.ID
                CustomListText(TotListSub) = CustList.Text
                CustomListNbr(TotListSub) = CustList.Nbr
                CustomListName(TotListSub) = CustList.Name
                ' The arrays store "C" rather than CustList.Type, and "C" is what the search loop
                ' matches on.
                CustomListType(TotListSub) = "C"

            End If
NextI:
        Next

    End Sub

End Module
