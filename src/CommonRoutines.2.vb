Option Explicit On

Imports System.Collections.Generic

Imports System.Math
Imports Microsoft.VisualBasic
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Contact

Partial Module CommonRoutines
    ''' <summary>
    ''' Builds the custom lists once for the company file. ESS files have none to read.
    ''' </summary>
    Public Sub GetCustomLists(ByRef AllEntries As Short, _
                                   ByRef sListType As String, _
                                   ByRef TotListSub As Short, _
                                   ByRef MaxListSub As Short)

        Dim sLast As String = ""
        Dim z As String = ""

        '   Now get the Custom List entries
        If CompanyFileType = "ESS" Then Exit Sub

        ' Built only once. After that, CustomListsLoaded stops any rebuild.
        If Not CustomListsLoaded Then BuildCustomLists()

        '   Supplier custom lists may be excluded if sale on supplier lists incorrectly stored,
        '   for example the discount custom list may have been used and should have been 
        '   a LOCATION used as Discount

        ExcludeSupplierCustomList = False

    End Sub
End Module
