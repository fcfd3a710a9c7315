' Orders Customer records by the string form of their UID, so sorting follows text order of the
' identifiers.
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact

Public Class CustomerSorter
    Implements IComparer(Of Customer)
    Public Function Compare(ByVal x As Customer, ByVal y As Customer) As Integer Implements IComparer(Of Customer).Compare
        ' Equal UID strings give 0.
        If x.UID.ToString() < y.UID.ToString() Then
            Return -1
        ElseIf x.UID.ToString() = y.UID.ToString() Then
            Return 0
        Else
            Return 1
        End If
    End Function
End Class
