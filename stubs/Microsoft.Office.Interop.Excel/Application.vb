' Stands in for Excel (Microsoft.Office.Interop.Excel): the Excel program itself. The workbooks it holds are
' EPPlus packages in memory, saved and opened as real .xlsx files; nothing is shown, Visible is only kept.

Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        Public Visible As Boolean
        Public ScreenUpdating As Boolean = True
        Public EnableEvents As Boolean = True
        Friend ActiveWorkbook As Workbook
        Private ReadOnly Books As New Workbooks(Me)

        Public ReadOnly Property Version As String
            Get
                Return "16.0"
            End Get
        End Property

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return Books
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return New Window(ActiveWorkbook)
            End Get
        End Property

        Public Sub Quit()
            For Each WB In Books.Held.ToList()
                WB.Close()
            Next
        End Sub
    End Class

    Public Class Workbooks
        Private ReadOnly App As Application
        Friend ReadOnly Held As New List(Of Workbook)

        Friend Sub New(App As Application)
            Me.App = App
        End Sub

        Public Function Add() As Workbook
            Dim Package As New ExcelPackage()
            Package.Workbook.Worksheets.Add("Sheet1")
            Return Opened(New Workbook(App, Package))
        End Function

        Public Function Open(Filename As String) As Workbook
            If Not File.Exists(Filename) Then Throw New FileNotFoundException("'" & Filename & "' could not be found.", Filename)
            Return Opened(New Workbook(App, New ExcelPackage(New FileInfo(Filename))))
        End Function

        Private Function Opened(WB As Workbook) As Workbook
            Held.Add(WB)
            App.ActiveWorkbook = WB
            Return WB
        End Function
    End Class

    ' The window of the active workbook: freezing panes freezes them at the selected cell of its active sheet.
    Public Class Window
        Private ReadOnly WB As Workbook

        Friend Sub New(WB As Workbook)
            Me.WB = WB
        End Sub

        Public WriteOnly Property FreezePanes As Boolean
            Set(value As Boolean)
                Dim WS = WB.ActiveSheet
                If value Then WS.WS.View.FreezePanes(WS.SelRow, WS.SelCol) Else WS.WS.View.UnFreezePanes()
            End Set
        End Property
    End Class

    Public Class [Global]
    End Class

End Namespace
