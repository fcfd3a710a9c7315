' Serves as the application's main window: it runs start-up, connects to a company data file and
' then routes the user to reports, tools and help. Main_Form_Load calls AMod1_Startup, picks the
' data file (from a remembered file ID or through the DataSource dialog) and finishes in
' MainFormPanelUpdate, which fills the status bar. The report and tool grids map each row back to
' an entry in RptNames or ToolNames through RptNameSub and ToolNameSub. Every launch, from a grid
' or a menu, sets the shared RptNo, calls InitialiseReport and starts the matching module only
' when ReportIsValid comes back true. Help topics are opened through HtmlHelp with a context
' number taken from HelpContextID or from the per-report lookup tables.
Partial Public Class Main_Form
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Counts how many company files Main_Form_Load enumerated before it found the remembered file
    ''' ID, or all of them when none matched.
    ''' </summary>
    Private NbrARFiles As Short
    ''' <summary>
    ''' The three delegate types wrap ThreadMessage, ThreadFinished and ShowCompany in ThreadDoLoad,
    ''' so each can be called through a delegate with the matching signature.
    ''' </summary>
    Private Delegate Sub ThreadMessageDelegate(ByVal Message As String)
    Private Delegate Sub ThreadFinishedDelegate()
    Private Delegate Sub ShowCompanyDelegate(ByVal Name As String)
    ''' <summary>
    ''' Binds the ANSI entry point of the Windows HTML Help control. Callers pass HH_HELP_CONTEXT (15), the
    ''' context-ID request, with dwData carrying the topic number. A caller handle of 0 gives the
    ''' help window no owner.
    ''' </summary>
    Private Declare Ansi Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer ' Help file


    ''' <summary>
    ''' Index into RptNames or ToolNames for the grid row the user selected, taken from RptNameSub
    ''' or ToolNameSub.
    ''' </summary>
    Private RNbr As Short


    Private Sub Main_Form_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' AscW gives the Unicode code of the typed character, and 27 is Escape.
        Dim KeyAscii As Integer = AscW(eventArgs.KeyChar)

        ' Escape closes the form here as well as in Main_Form_KeyDown.
        If KeyAscii = 27 Then
            Me.Close()
        End If

        ' The character is written back unchanged, and only a null character is marked handled so
        ' it goes no further.
        eventArgs.KeyChar = ChrW(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Builds delegates bound to ThreadMessage, ThreadFinished and ShowCompany, with the same
    ''' signatures as the delegate types above.
    ''' </summary>
    Private Sub ThreadDoLoad()
        Dim MessageHandler As ThreadMessageDelegate, FinishedHandler As ThreadFinishedDelegate, CompanyHandler As ShowCompanyDelegate

        MessageHandler = New ThreadMessageDelegate(AddressOf ThreadMessage)

        FinishedHandler = New ThreadFinishedDelegate(AddressOf ThreadFinished)

        CompanyHandler = New ShowCompanyDelegate(AddressOf ShowCompany)

    End Sub

    ''' <summary>
    ''' Shows a message passed in through ThreadMessageDelegate.
    ''' </summary>
    Private Sub ThreadMessage(ByVal Message As String)

        MsgBox(Message)

    End Sub

    ''' <summary>
    ''' Shows the form again and refreshes the company label and status panels once loading is done.
    ''' </summary>
    Private Sub ThreadFinished()

        Me.Visible = True
        MainFormPanelUpdate()

    End Sub

    ''' <summary>
    ''' Writes the company name into the top label, centred and in purple. Callers pass the name
    ''' with "&amp;" already doubled.
    ''' </summary>
    Private Sub ShowCompany(ByVal Name As String)

        LblUser.TextAlign = ContentAlignment.TopCenter
        LblUser.ForeColor = System.Drawing.Color.Purple
        LblUser.Text = Name
    End Sub


    Private Sub Main_Form_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Visible = True
        ' Keeps whatever ReportCompany held before start-up, because ReportCompany is replaced
        ' with a placeholder further down.
        sX = ReportCompany
        StartingUp = True
        ' Start-up runs first because later steps read settings such as NoIniFile, APILocation,
        ' ShowFiles and APIFileUID.
        Call AMod1_Startup()
        If DebugMode = "ON" Then
            MsgBox("In Main - finished Start Module")
        End If

        ' SET UP HELP FOR THE PROGRAM

        Try
            ' The help file name is appended directly to the string FixPath returns for the
            ' program directory.
            HelpFileName = FixPath(My.Application.Info.DirectoryPath) & "CargoHelp.CHM"
        Catch Ex As Exception
            MsgBox("No Help file CargoHelp.Chm found")
        End Try
        ' Topic 1100 is the start-up help topic, the same one F1 opens in Main_Form_KeyDown.
        HelpContextID = 1100


        ' With no settings file, help opens at the start-up topic so the user has guidance before
        ' choosing a data file.
        If NoIniFile Then
            Call HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
        End If


        APIDriver = True
        NewDataSource = False
        ' This placeholder stays in the company label unless the data source dialog or the
        ' connection replaces ReportCompany.
        ReportCompany = "Select a data file ..."

        ' For location "C", the cloud API is configured before the company file service is built
        ' or queried.
        If APILocation = "C" Then
            CargoManager.DataSource.DS_SetupCloudAPIConfig()
        End If


        ' The user picks a file when ShowFiles is set or when no file ID is remembered. Otherwise
        ' the remembered ID is looked up among the available files.
        If ShowFiles Or APIFileUID = "" Then
            If DebugMode = "ON" Then
                MsgBox("In Main - About to show DataSource")
            End If

            CargoManager.DataSource.ShowDialog()

        Else
            If DebugMode = "ON" Then
                MsgBox("In Main - About to Read files")
            End If
            NbrARFiles = 0
            ' A fresh CompanyFile object, replaced in the loop by each file that is enumerated.
            APIDataFile = New MYOB.AccountRight.SDK.Contracts.CompanyFile

            ' Sets up the company file service that the loop below queries.
            CargoManager.DataSource.SetUpCompanyFileService()

            sX2 = ""
            Try

                ' Each pass overwrites APIDataFile and counts the file. For example, with three
                ' files where the second has the remembered ID, the loop stops with NbrARFiles =
                ' 2, APIDataFile set to that file and sX2 set to its ID. With no match,
                ' APIDataFile ends on the last file listed and sX2 stays empty.
                For Each APIFile In APICompanyFileService.GetRange()
                    sX = APIFile.Id.ToString
                    sX1 = APIFile.Name
                    APIDataFile = APIFile
                    NbrARFiles += 1
                    If sX = APIFileUID Then
                        sX2 = sX
                        Exit For
                    End If
                Next

            Catch ex As Exception
                ' A failed listing shows the interpreted message and leaves Load early, so the
                ' currency setup, version check and MainFormPanelUpdate below are skipped.
                sX = InterpretMYOBException(ex)
                iMsgR = MsgBox(sX, MsgBoxStyle.OkOnly, "MYOB Connection Error")
                Exit Sub
            End Try


            If sX2 <> "" Then
                ' Credentials are built from the stored user ID and password before the connection
                ' is made.
                APICredentials = New MYOB.AccountRight.SDK.CompanyFileCredentials(APIUserID, APIPassword)
                If APILocation = "N" Then
                    Try
                        ' For a network file, "localhost" in the file's URI is replaced with the
                        ' configured server name, so the file is reached on that machine. If
                        ' building the new Uri throws, the exception is swallowed and the URI as
                        ' listed is kept.
                        APIDataFile.Uri = New Uri(APIDataFile.Uri.AbsoluteUri.Replace("localhost", APIServerName))
                    Catch ex As Exception

                    End Try

                End If

                ' The connection attempt is expected to leave GotCompanyInfo true when company
                ' details were read.
                CargoManager.DataSource.MakeAPIConnection(GotCompanyInfo)



                If Not GotCompanyInfo Then

                    ' Without company details, the user chooses a data file by hand.
                    CargoManager.DataSource.ShowDialog()
                Else

                End If
            Else
                ' Keeps the unmatched remembered ID in sX1 before the user picks another file.
                sX1 = APIFileUID  ' Backup file not listed!

                CargoManager.DataSource.ShowDialog()

            End If

        End If

        If DebugMode = "ON" Then
            MsgBox("In Main - Other stuff")
        End If

        sX = ReportCompany
        ' A WinForms label treats a single "&" as a mnemonic prefix, so doubling it makes the
        ' ampersand show literally.
        sX = Replace(sX, "&", "&&")

        ' ConvertToLocal is set only when foreign currency is in use. In that case it is the
        ' opposite of RetainCurrency. Otherwise it keeps its current value.
        If UsingForeignCurrency Then
            If RetainCurrency Then
                ConvertToLocal = False
            Else
                ' We do NOT retain foreign currency for reports


                ConvertToLocal = True

            End If
        End If

        ' Check Reg Lock Test
        If RegNbr.LockTest Then
            ' Warns that the registration lock test is active.
            iNbr = MsgBox("You have the Lock Test active")
        End If

        ' Initialise Current Version Number
        sX = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & My.Application.Info.Version.Build & My.Application.Info.Version.Revision

        SKVersionNbr = Val(sX)
        If SKVersionNbr < 1 Then

            sX = "This software has been run from an invalid Program File location" & vbNewLine & vbNewLine
            sX += "      App Path = " & My.Application.Info.DirectoryPath & " " & vbNewLine & vbNewLine
            sX += "      App Ver  = " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & My.Application.Info.Version.Build & vbNewLine & vbNewLine
            sX += "      SKVersionNbr = " & SKVersionNbr & vbNewLine & vbNewLine
            sX += "      Please use the correct installed location and try again" & vbNewLine & vbNewLine
            iNbr = MsgBox(sX)
            FileClose()
            CmdExit_Click(CmdExit, New System.EventArgs())
        End If
        MainFormPanelUpdate()
    End Sub

    Public Sub MainFormPanelUpdate()
        ' Refreshes the company label through ShowCompany, with "&" doubled for display.
        ShowCompany(Replace(ReportCompany, "&", "&&"))

        ' Same version string as in Load, with no dots after the minor number.
        sX = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & My.Application.Info.Version.Build & My.Application.Info.Version.Revision
        StatusBar1.Panels(0).Text = "Cargo Manager v" & sX


        sX = "Cargo Manager is not Registered"
        If RunMode = "Reg" Then
            sX = "Cargo Manager is Registered"
        End If

        ' "L" and "N" are matched explicitly. Any other value, including "C" or an empty string,
        ' is shown as an online file.
        If APILocation = "L" Then
            StatusBar1.Panels(1).Text = "Local file"
        ElseIf APILocation = "N" Then
            StatusBar1.Panels(1).Text = "Network file"
        Else
            StatusBar1.Panels(1).Text = "Online file"
        End If

        ' Panel 2 shows today's date. Panel 3 is kept current by Timer1_Tick.
        StatusBar1.Panels(2).Text = Today
    End Sub

    Private Sub Main_Form_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs)

    End Sub

    Private Sub CmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdExit.Click


        ' Closedown runs before the form is closed, on both the button and the menu exit paths.
        Call Closedown()
        Me.Close()

    End Sub

    Public Sub MnuDiag_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuDiag.Click

        Diagnostics.ShowDialog()

    End Sub

    Public Sub MnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuExit.Click



        Call Closedown()
        Me.Close()

    End Sub

    Public Sub MnuCompInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuCompInfo.Click
        ' After the company dialog closes, the label is rebuilt from ReportCompany in case the
        ' dialog changed it.
        CompanyInfo.ShowDialog()

        sX = ReportCompany
        sX = Replace(sX, "&", "&&")
        LblUser.TextAlign = ContentAlignment.TopCenter
        LblUser.ForeColor = System.Drawing.Color.Purple
        LblUser.Text = sX

    End Sub

    Public Sub MnuFileOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFileOpen.Click

        ' The data source dialog may change ReportCompany, so the label is refreshed from it when
        ' the dialog returns.
        CargoManager.DataSource.ShowDialog()
        LblUser.TextAlign = ContentAlignment.TopCenter
        LblUser.ForeColor = System.Drawing.Color.Purple
        LblUser.Text = Replace(ReportCompany, "&", "&&")


    End Sub

    Public Sub MnuMyobFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuMyobFile.Click

        CargoManager.DataSource.ShowDialog()
        LblUser.TextAlign = ContentAlignment.TopCenter
        LblUser.ForeColor = System.Drawing.Color.Purple
        ' This label text is not escaped, but MainFormPanelUpdate then rewrites it with "&"
        ' doubled.
        LblUser.Text = ReportCompany

        Call MainFormPanelUpdate()


    End Sub

    Public Sub MnuPrefs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrefs.Click
        ' Topic 1182 is set before the dialog opens, so help requested from Preferences uses it.
        HelpContextID = 1182
        Preferences.ShowDialog()


    End Sub

    Public Sub MnuPrintSetup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrintSetup.Click


        CdlPrint.ShowDialog()

    End Sub

    Public Sub MnuReg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuReg.Click

        ' Topic 5100 is set before the registration dialog opens. Afterwards the label and status
        ' bar are refreshed, because registration or the data file may have changed.
        HelpContextID = 5100
        RegOpts.ShowDialog()

        sX = ReportCompany
        sX = Replace(sX, "&", "&&")
        LblUser.TextAlign = ContentAlignment.TopCenter
        LblUser.ForeColor = System.Drawing.Color.Purple
        LblUser.Text = sX
        Call MainFormPanelUpdate()


    End Sub

    Public Sub MnuHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuHelp.Click


        ' With no help file path, the user gets a message instead of a help call.
        If Len(HelpFileName) = 0 Then
            MsgBox("Unable to display Help Contents. There is no Help associated with this project.", MsgBoxStyle.Information, Me.Text)
        Else
            ' On Error Resume Next lets a failed help call fall through to the Err check, which
            ' reports the error instead of raising it.
            On Error Resume Next

            ' Topic 1000 is the help contents entry.
            HelpContextID = 1000
            HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
            If Err.Number Then
                MsgBox(Err.Description)
            End If

        End If
    End Sub

    Public Sub MnuAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuAbout.Click
        AboutForm.ShowDialog()


    End Sub

    Private Sub CmdExit_Click_1(sender As Object, e As EventArgs) Handles CmdExit.Click

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Panel 3 shows the current time on each timer tick.
        StatusBar1.Panels(3).Text = Now.ToShortTimeString
    End Sub


    ''' <summary>
    ''' Maps the report or tool code in RptNo to a help topic. An unknown code gives 0, which
    ''' callers treat as "no notes". The Ifs are independent but test one string for equality, so at
    ''' most one applies. Callers pass the shared HelpContextID, which is overwritten. For example,
    ''' "SHIPITEM" and "SHIPRCD" both map to 2500.
    ''' </summary>
    Sub AssignHelpID(ByRef HelpContextID As Short)

        Dim lHelpContextID As Short = 0

        If RptNo = "INVAVL" Then lHelpContextID = 2100
        If RptNo = "INVDTL" Then lHelpContextID = 2140
        If RptNo = "INVLCN" Then lHelpContextID = 2170
        If RptNo = "INVTFR" Then lHelpContextID = 2190

        If RptNo = "ITSCIT" Then lHelpContextID = 2405
        If RptNo = "ITSITM" Then lHelpContextID = 2425
        If RptNo = "ITSVOL" Then lHelpContextID = 2430

        If RptNo = "LNDCOST" Then lHelpContextID = 2160

        If RptNo = "PRCHCRY" Then lHelpContextID = 2300
        If RptNo = "PRCHITM" Then lHelpContextID = 2320
        If RptNo = "PRCHDTL" Then lHelpContextID = 2340
        If RptNo = "PRCHSUM" Then lHelpContextID = 2360
        If RptNo = "REORDER" Then
            If UseStatic Then
                lHelpContextID = 2180
            Else
                lHelpContextID = 2180
            End If
        End If

        If RptNo = "SALECRY" Then lHelpContextID = 2400
        If RptNo = "SALECSP" Then lHelpContextID = 2410
        If RptNo = "SALEITM" Then lHelpContextID = 2420

        If RptNo = "SHIPITEM" Then lHelpContextID = 2500
        If RptNo = "SHIPRCD" Then lHelpContextID = 2500

        If RptNo = "CONVERT" Then lHelpContextID = 3100
        If RptNo = "CRYRATE" Then lHelpContextID = 3200

        If RptNo = "PRCHIMP" Then lHelpContextID = 3240
        If RptNo = "IMPSALE" Then lHelpContextID = 3260

        If RptNo = "ITMLBLS" Then lHelpContextID = 3280

        HelpContextID = lHelpContextID

    End Sub
    ''' <summary>
    ''' Maps RptNo to a sample topic and starts from 0 so that unmatched codes report "no sample".
    ''' The table differs from AssignHelpID: it has no CONVERT, CRYRATE, PRCHIMP or IMPSALE entries,
    ''' and ITMLBLS maps to 2150 instead of 3280.
    ''' </summary>
    Sub AssignSampleID(ByRef SampleContextID As Short)

        SampleContextID = 0


        If RptNo = "INVAVL" Then SampleContextID = 2100
        If RptNo = "INVDTL" Then SampleContextID = 2140
        If RptNo = "INVLCN" Then SampleContextID = 2170
        If RptNo = "INVTFR" Then SampleContextID = 2190

        If RptNo = "ITSCIT" Then SampleContextID = 2405
        If RptNo = "ITSITM" Then SampleContextID = 2425
        If RptNo = "ITSVOL" Then SampleContextID = 2430

        If RptNo = "LNDCOST" Then SampleContextID = 2160

        If RptNo = "PRCHCRY" Then SampleContextID = 2300
        If RptNo = "PRCHITM" Then SampleContextID = 2320
        If RptNo = "PRCHDTL" Then SampleContextID = 2340
        If RptNo = "PRCHSUM" Then SampleContextID = 2360
        If RptNo = "REORDER" Then
            If UseStatic Then
                SampleContextID = 2180
            Else
                SampleContextID = 2180
            End If
        End If

        If RptNo = "SALECSP" Then SampleContextID = 2410
        If RptNo = "SALECRY" Then SampleContextID = 2400
        If RptNo = "SALEITM" Then SampleContextID = 2420

        If RptNo = "SHIPITEM" Then SampleContextID = 2500
        If RptNo = "SHIPRCD" Then SampleContextID = 2500


        If RptNo = "ITMLBLS" Then SampleContextID = 2150


    End Sub
    ''' <summary>
    ''' Rebuilds the report grid from RptNames, showing each entry from RptNamePos onward.
    ''' RptNameSub maps a 1-based grid position back to the RptNames index. With Okay set just
    ''' before the test, every report gets a row: for example, when TotalReports = 3, rows 0 to 2
    ''' give RptNameSub(1..3) = 0, 1, 2. When TotalReports is 0, the loop does not run and the grid
    ''' is left empty.
    ''' </summary>
    Public Sub LoadTheReportsGrid()
        ReDim RptNameSub(TotalReports + 1)
        DGReports.AllowUserToResizeRows = False
        N = 0

        ' Existing rows are cleared so that reopening the panel does not add duplicates.
        DGReports.Rows.Clear()

        For i As Short = 0 To TotalReports - 1
            Okay = True
            If Okay Then
                N += 1


                If N <= TotalReports + 1 Then

                    DGReports.Rows.Add(Mid(RptNames(i), RptNamePos))
                    RptNameSub(N) = i

                End If
            End If
        Next


        ' Header visual styles must be turned off for the AliceBlue header colour to show.
        DGReports.EnableHeadersVisualStyles = False
        DGReports.ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue


    End Sub
    ''' <summary>
    ''' Same build as LoadTheReportsGrid, for ToolNames, with names taken from ToolRptNamePos and
    ''' positions recorded in ToolNameSub.
    ''' </summary>
    Public Sub LoadTheToolsGrid()
        ReDim ToolNameSub(TotalTools + 1)
        DGTools.AllowUserToResizeRows = False
        N = 0

        DGTools.Rows.Clear()

        For i As Short = 0 To TotalTools - 1
            Okay = True
            If Okay Then
                N += 1


                If N <= TotalTools + 1 Then

                    DGTools.Rows.Add(Mid(ToolNames(i), ToolRptNamePos))
                    ToolNameSub(N) = i

                End If
            End If
        Next


        DGTools.EnableHeadersVisualStyles = False
        DGTools.ColumnHeadersDefaultCellStyle.BackColor = Color.AliceBlue


    End Sub
    ''' <summary>
    ''' Reads the selected grid row and decodes its RptNames entry: the code from the first 8
    ''' characters, the number from 3 characters at RptNbrPos and the name from RptNamePos onward.
    ''' An empty code or "XX" marks a row with nothing to run.
    ''' </summary>
    Private Sub CmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSelect.Click
        ' Report Selection
        N = DGReports.CurrentRow.Index + 1
        If N < 1 Then
            Exit Sub
        Else

            RNbr = RptNameSub(N)
            RptNo = RTrim(Mid(RptNames(RNbr), 1, 8))
            RptNbr = Val(Mid(RptNames(RNbr), RptNbrPos, 3))
            RptName = RTrim(Mid(RptNames(RNbr), RptNamePos))


            If (RptNo = "" Or RptNo = "XX") Then
                Exit Sub

            End If

            ' Lets downstream routines know the report was started from the report grid, not the
            ' tools grid.
            sCallingForm = "RPTS"

            ' A report whose initialisation fails stops here before any module runs.
            Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
            If Not ReportIsValid Then Exit Sub


            ' Each branch below initialises its report again and runs the module only when
            ' ReportIsValid is still true.
            If RptNo = "INVAVL" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call INVAVLReportModule(RptNo)
            End If
            If RptNo = "INVDTL" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call INVDTLReportModule(RptNo)
            End If
            If RptNo = "INVLCN" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call INVLCNReportModule(RptNo)
            End If
            If RptNo = "INVTFR" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call CreateTransferSummary(RptNo)
            End If
            If RptNo = "ITSCIT" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call ITPReportModule(RptNo)
            End If
            If RptNo = "ITSITM" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call ITPReportModule(RptNo)
            End If
            If RptNo = "ITSVOL" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call ITSVOLModule(RptNo)
            End If

            If RptNo = "LNDCOST" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call LandedCostReport(RptNo)
            End If
            If RptNo = "PRCHCRY" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call PurchCryReport(RptNo)
            End If

            If RptNo = "PRCHDTL" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                ' PRCHDTL and PRCHSUM share PRCHDS_ReportModule, which receives the code to tell
                ' them apart.
                Call PRCHDS_ReportModule(RptNo)
            End If
            If RptNo = "PRCHITM" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call ITMPURCHReportModule(RptNo)
            End If
            If RptNo = "PRCHIMP" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call CreatePurchaseOrders(RptNo)
            End If

            If RptNo = "PRCHSUM" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call PRCHDS_ReportModule(RptNo)
            End If

            If RptNo = "REORDER" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub

                ' From the grid, UseStatic chooses between the static and interactive re-order
                ' modules.
                If UseStatic Then
                    Call ReOrder_Static_Module(RptNo)
                Else
                    Call ReOrder_Active_Module(RptNo)
                End If
            End If

            If RptNo = "SALECRY" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call SalesByCurrencyReport(RptNo)
            End If

            If RptNo = "SALECSP" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call SaleCustSPReport(RptNo)

            End If

            If RptNo = "SALEITM" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call ITMSALEReportModule(RptNo)
            End If

            If RptNo = "SALEORD" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call SaleOrderStatus(RptNo)
            End If

            If RptNo = "SHIPITEM" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call ShippingItems(RptNo)
            End If
            If RptNo = "SHIPRCD" Then   ' if we have an invalid report number we will not get this far
                Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
                If Not ReportIsValid Then Exit Sub
                Call ShippingRecords(RptNo)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Same decoding as CmdSelect_Click, applied to ToolNames, except that the code is taken from
    ''' the first nine characters.
    ''' </summary>
    Private Sub CmdToolsSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdToolsSelect.Click
        ' Tool Selection
        N = DGTools.CurrentRow.Index + 1
        If N < 1 Then
            Exit Sub
        Else

            RNbr = ToolNameSub(N)
            RptNo = RTrim(Mid(ToolNames(RNbr), 1, 9))
            RptNbr = Val(Mid(ToolNames(RNbr), RptNbrPos, 3))
            RptName = RTrim(Mid(ToolNames(RNbr), RptNamePos))


            If (RptNo = "" Or RptNo = "XX") Then
                Exit Sub

            End If

            ' Marks the launch as coming from the tools grid.
            sCallingForm = "TOOLS"

            Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
            If Not ReportIsValid Then Exit Sub

            ' CONVERT and CRYRATE open dialogs. The other tool codes call their import or label
            ' routines directly.
            If RptNo = "CONVERT" Then
                Conversions.ShowDialog()
            End If

            If RptNo = "CRYRATE" Then
                ToolCurrencyRate.ShowDialog()
            End If

            If RptNo = "PRCHIMP" Then   ' if we have an invalid report number we will not get this far
                Call CreatePurchaseOrders(RptNo)
            End If

            If RptNo = "IMPSALE" Then   ' if we have an invalid report number we will not get this far
                Call ImportSales(RptNo)
            End If

            If RptNo = "ITMLBLS" Then   ' if we have an invalid report number we will not get this far
                Call PrintItemLabels(RptNo)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Menu entry for the conversion tool, which follows the same initialise-then-run order as the
    ''' grid.
    ''' </summary>
    Private Sub MnuConversions_Click(sender As Object, e As EventArgs) Handles MnuConversions.Click

        RptNo = "CONVERT"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub
        '   Select the Convert Routine
        Conversions.ShowDialog()
    End Sub

    Private Sub MnuToolConvertForeign_Click(sender As Object, e As EventArgs) Handles MnuToolConvertForeign.Click
        RptNo = "CRYRATE"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub
        '   Select the Currency Rate update
        ToolCurrencyRate.ShowDialog()
    End Sub

    Private Sub MnuToolPurchImport_Click(sender As Object, e As EventArgs) Handles MnuToolPurchImport.Click
        RptNo = "PRCHIMP"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub
        '   Create the Purchase Orders
        Call CreatePurchaseOrders(RptNo)
    End Sub

    Private Sub MnuTooImportSales_Click(sender As Object, e As EventArgs) Handles MnuTooImportSales.Click
        RptNo = "IMPSALE"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub
        '   Import the prior Sales
        Call ImportSales(RptNo)
    End Sub

    Private Sub CmdReports_Click_1(sender As Object, e As EventArgs) Handles CmdReports.Click
        ' Panels are hidden by moving them off-screen to x = 5300 and shown by moving them to (53,
        ' 106). While the reports panel is open, the close button takes the exit button's place.
        FrameMain.Location = New Point(5300, 106)
        FrameReports.Location = New Point(53, 106)
        CmdExit.Visible = False
        CmdRptClose.Location = New Point(285, 30)
        CmdRptClose.Visible = True

        ' The grid is rebuilt from RptNames each time the panel opens.
        Call LoadTheReportsGrid()
    End Sub

    Private Sub CmdTools_Click_1(sender As Object, e As EventArgs) Handles CmdTools.Click

        FrameMain.Location = New Point(5300, 106)
        FrameTools.Location = New Point(53, 106)
        CmdExit.Visible = False
        CmdRptClose.Location = New Point(285, 30)
        CmdRptClose.Visible = True

        Call LoadTheToolsGrid()
    End Sub

    ''' <summary>
    ''' Looks up the help topic for the selected report. The topic goes into the shared
    ''' HelpContextID, and a topic of 0 shows a message instead of opening help.
    ''' </summary>
    Private Sub Notes_Click(sender As Object, e As EventArgs) Handles Notes.Click
        Dim sHelpFileName As String = ""
        N = DGReports.CurrentRow.Index + 1
        If N < 1 Then
            Exit Sub
        Else

            N = RptNameSub(N)
            RptNo = RTrim(Mid(RptNames(N), 1, 8))

            Call AssignHelpID(HelpContextID)


            If HelpContextID = 0 Then
                iMsgR = MsgBox("Notes are not available for this report")
            Else
                ' The help file path is built again here instead of reading HelpFileName.
                sHelpFileName = FixPath(My.Application.Info.DirectoryPath) & "CargoHelp.CHM"
                Call HtmlHelp(0, sHelpFileName, HH_HELP_CONTEXT, HelpContextID)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the sample for the selected report from the separate reports help file. A sample topic
    ''' of 0 means none exists.
    ''' </summary>
    Private Sub Sample_Click(sender As Object, e As EventArgs) Handles Sample.Click

        N = DGReports.CurrentRow.Index + 1
        If N < 1 Then
            Exit Sub
        Else

            N = RptNameSub(N)
            RptNo = RTrim(Mid(RptNames(N), 1, 8))

            Dim SampleContextID As Short
            Call AssignSampleID(SampleContextID)


            If SampleContextID = 0 Then
                iMsgR = MsgBox("A sample is not available for this report")
            Else
                Dim sSampleFileName As String
                sSampleFileName = FixPath(My.Application.Info.DirectoryPath) & "CargoReports.CHM"
                Call HtmlHelp(0, sSampleFileName, HH_HELP_CONTEXT, SampleContextID)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as Notes_Click, applied to the tools grid and ToolNames.
    ''' </summary>
    Private Sub CmdToolNotes_Click(sender As Object, e As EventArgs) Handles CmdToolNotes.Click
        ' Note for the chosen tool
        Dim sHelpFileName As String = ""
        N = DGTools.CurrentRow.Index + 1
        If N < 1 Then
            Exit Sub
        Else

            N = ToolNameSub(N)
            RptNo = RTrim(Mid(ToolNames(N), 1, 8))

            Call AssignHelpID(HelpContextID)


            If HelpContextID = 0 Then
                iMsgR = MsgBox("Notes are not available for this feature")
            Else
                sHelpFileName = FixPath(My.Application.Info.DirectoryPath) & "CargoHelp.CHM"
                Call HtmlHelp(0, sHelpFileName, HH_HELP_CONTEXT, HelpContextID)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Tool version of Sample_Click, which opens the sample topic in the main help file.
    ''' </summary>
    Private Sub CmdToolSample_Click(sender As Object, e As EventArgs)

        ' The Sample report that is available for each Report/tool
        N = DGTools.CurrentRow.Index + 1
        If N < 1 Then
            Exit Sub
        Else

            N = ToolNameSub(N)
            RptNo = RTrim(Mid(ToolNames(N), 1, 8))

            Dim SampleContextID As Short
            Call AssignSampleID(SampleContextID)


            If SampleContextID = 0 Then
                iMsgR = MsgBox("A sample is not available for this feature")
            Else
                Dim sSampleFileName As String
                sSampleFileName = FixPath(My.Application.Info.DirectoryPath) & "CargoHelp.CHM"
                Call HtmlHelp(0, sSampleFileName, HH_HELP_CONTEXT, SampleContextID)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Brings the main panel back to (53, 106), moves both grid panels off-screen and puts back the
    ''' exit button.
    ''' </summary>
    Private Sub CmdRptClose_Click(sender As Object, e As EventArgs) Handles CmdRptClose.Click

        FrameMain.Location = New Point(53, 106)
        FrameTools.Location = New Point(5300, 106)
        FrameReports.Location = New Point(5300, 106)
        CmdExit.Visible = True
        CmdRptClose.Visible = False
    End Sub

    ''' <summary>
    ''' Each report menu item below sets its code, initialises it and runs the same module as the
    ''' matching grid entry.
    ''' </summary>
    Private Sub MnuRptInvAvail_Click(sender As Object, e As EventArgs) Handles MnuRptInvAvail.Click

        RptNo = "INVAVL"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub
        Call INVAVLReportModule(RptNo)


    End Sub

    Private Sub MnuRptItemDtls_Click(sender As Object, e As EventArgs) Handles MnuRptItemDtls.Click

        RptNo = "INVDTL"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub

        Call INVDTLReportModule(RptNo)


    End Sub


    Private Sub MnuRptItemLbls_Click(sender As Object, e As EventArgs) Handles MnuRptItemLbls.Click
        RptNo = "ITMLBLS"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub

        Call PrintItemLabels(RptNo)


    End Sub

    Private Sub MnuRptLocations_Click(sender As Object, e As EventArgs) Handles MnuRptLocations.Click
        RptNo = "INVLCN"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub

        Call INVLCNReportModule(RptNo)


    End Sub

    Private Sub MnuRptLandedCost_Click(sender As Object, e As EventArgs) Handles MnuRptLandedCost.Click


        RptNo = "LNDCOST"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub
        Call LandedCostReport(RptNo)


    End Sub

    Private Sub MnuRptReOrder_Click(sender As Object, e As EventArgs) Handles MnuRptReOrder.Click

        RptNo = "REORDER"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub

        ' From the menu, UseInteractive chooses between the interactive and static re-order
        ' modules.
        If UseInteractive Then
            Call ReOrder_Active_Module(RptNo)
        Else
            Call ReOrder_Static_Module(RptNo)
        End If
    End Sub

    Private Sub MnuRptPurchCurrency_Click(sender As Object, e As EventArgs) Handles MnuRptPurchCurrency.Click

        RptNo = "PRCHCRY"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub

        Call PurchCryReport(RptNo)


    End Sub


    Private Sub MnuRptPurchItem_Click(sender As Object, e As EventArgs) Handles MnuRptPurchItem.Click

        RptNo = "PRCHITM"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub

        Call ITMPURCHReportModule(RptNo)


    End Sub

    Private Sub MnuRptPurchDetail_Click(sender As Object, e As EventArgs) Handles MnuRptPurchDetail.Click

        RptNo = "PRCHDTL"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub

        ' The same module handles PRCHDTL and PRCHSUM, so the code in RptNo selects detail or
        ' summary.
        Call PRCHDS_ReportModule(RptNo)


    End Sub

    Private Sub MnuRptPurchSummary_Click(sender As Object, e As EventArgs) Handles MnuRptPurchSummary.Click

        RptNo = "PRCHSUM"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub

        Call PRCHDS_ReportModule(RptNo)


    End Sub


    Private Sub MnuRptSalesCustomerItem_Click(sender As Object, e As EventArgs) Handles MnuRptSalesCustomerItem.Click

        RptNo = "ITSCIT"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub

        ' ITSCIT and ITSITM both run ITPReportModule, which receives the code to tell them apart.
        Call ITPReportModule(RptNo)


    End Sub

    Private Sub MnuRptSalesCurrency_Click(sender As Object, e As EventArgs) Handles MnuRptSalesCurrency.Click

        RptNo = "SALECRY"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub

        Call SalesByCurrencyReport(RptNo)


    End Sub

    Private Sub MnuRptSalesCustSP_Click(sender As Object, e As EventArgs) Handles MnuRptSalesCustSP.Click
        RptNo = "SALECSP"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub
        Call SaleCustSPReport(RptNo)


    End Sub

    Private Sub MnuRptSalesItem_Click(sender As Object, e As EventArgs) Handles MnuRptSalesItem.Click

        RptNo = "SALEITM"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub

        Call ITMSALEReportModule(RptNo)


    End Sub

    Private Sub MnuRptSalesOrderStatus_Click(sender As Object, e As EventArgs) Handles MnuRptSalesOrderStatus.Click

        RptNo = "SALEORD"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub

        Call SaleOrderStatus(RptNo)


    End Sub
    Private Sub MnuRptSalesItemCustomer_Click(sender As Object, e As EventArgs) Handles MnuRptSalesItemCustomer.Click

        RptNo = "ITSITM"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub

        Call ITPReportModule(RptNo)


    End Sub
    Private Sub MnuRptInvTransfer_Click(sender As Object, e As EventArgs) Handles MnuRptInvTransfer.Click

        RptNo = "INVTFR"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub
        Call CreateTransferSummary(RptNo)


    End Sub

    Private Sub MnuRptSalesItemVolume_Click(sender As Object, e As EventArgs) Handles MnuRptSalesItemVolume.Click

        RptNo = "ITSVOL"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub
        Call ITSVOLModule(RptNo)

    End Sub

    Private Sub MnuRptItemStatus_Click(sender As Object, e As EventArgs) Handles MnuRptItemStatus.Click

        RptNo = "SHIPITEM"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub
        Call ShippingItems(RptNo)

    End Sub

    Private Sub MnuRptShipStatus_Click(sender As Object, e As EventArgs) Handles MnuRptShipStatus.Click

        RptNo = "SHIPRCD"
        Call InitialiseReport(RptNo, ReportIsValid) ' initialise the report
        If Not ReportIsValid Then Exit Sub
        Call ShippingRecords(RptNo)

    End Sub

    ''' <summary>
    ''' Escape closes the form. F1 resets HelpContextID to the start-up topic and opens it.
    ''' </summary>
    Private Sub Main_Form_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
        If e.KeyCode = Keys.F1 Then

            HelpContextID = 1100
            HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)


        End If
    End Sub
End Class
