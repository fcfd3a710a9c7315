Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory

''' <summary>
''' Orders locations by their Identifier, the code that the reports show.
''' </summary>
Public Class LocationSorter
    Implements IComparer(Of Location)
    Public Function Compare(ByVal x As Location, ByVal y As Location) As Integer Implements IComparer(Of Location).Compare
        Return String.Compare(x.Identifier, y.Identifier, StringComparison.Ordinal)
    End Function
End Class
