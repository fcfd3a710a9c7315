''' <summary>
''' Shows what the program runs with: version, folders, settings file, interface, the company file
''' and whether it is connected.
''' </summary>
Public Class Diagnostics

    ''' <summary>
    ''' Builds all the text as one string on each showing and writes it to TxtInfo once at the end.
    ''' </summary>
    Private Sub Diagnostics_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Dim Info As String
        Dim SettingsFile As String
        If Not Me.Visible Then Exit Sub
        SettingsFile = FixPath(ProgramDataFolder) & "CargoSettings.Ini"
        Info = "Program version:  " & My.Application.Info.Version.ToString & vbCrLf
        Info &= "Program folder:  " & My.Application.Info.DirectoryPath & vbCrLf
        Info &= "Data folder:  " & ProgramDataFolder & vbCrLf
        Info &= "Settings file:  " & SettingsFile
        ' A missing settings file is noted beside its path instead of raising an error.
        If Not My.Computer.FileSystem.FileExists(SettingsFile) Then Info &= "  (not found)"
        Info &= vbCrLf & vbCrLf
        Info &= "Interface:  " & MYOBInterface & vbCrLf
        ' "L" shows Local and "N" shows Network with the server name; any other value, empty
        ' included, shows Online.
        If APILocation = "L" Then
            ' sX is not declared in this method, so this overwrites whatever value it held before.
            sX = "Local"
        ElseIf APILocation = "N" Then
            sX = "Network, server " & APIServerName
        Else
            sX = "Online"
        End If
        Info &= "File location:  " & APILocation & " (" & sX & ")" & vbCrLf
        ' The company file name appears only when APIDataFile is set, and the address line is
        ' added only when it also has a Uri.
        If APIDataFile IsNot Nothing Then
            Info &= "Company file:  " & APIDataFile.Name & vbCrLf
            If APIDataFile.Uri IsNot Nothing Then Info &= "Address:  " & APIDataFile.Uri.ToString & vbCrLf
        End If
        Info &= "Company file Id:  " & APIFileUID & vbCrLf
        Info &= "User ID:  " & APIUserID & vbCrLf
        Info &= "Connected:  " & If(GotCompanyInfo, "Yes", "No") & vbCrLf
        Info &= "Company:  " & ReportCompany & vbCrLf
        Info &= "Serial number:  " & CompanySerialNumber & vbCrLf & vbCrLf
        Info &= "Run mode:  " & RunMode & vbCrLf
        Info &= "Windows:  " & WindowsVersion & vbCrLf
        TxtInfo.Text = Info
        ' Clearing the selection leaves none of the text highlighted when the form opens.
        TxtInfo.SelectionStart = 0
        TxtInfo.SelectionLength = 0
    End Sub

    Private Sub CmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub
End Class
