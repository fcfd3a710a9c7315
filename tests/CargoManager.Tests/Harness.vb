Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program as a user does: runs a job on a UI thread from the main window and answers
''' each modal dialog in turn, the way the user would fill it and click OK.
''' </summary>
Public Module Harness
    Public ReadOnly Folder As String = Path.GetDirectoryName(GetType(Harness).Assembly.Location)
    ''' <summary>The texts of the message boxes shown during the last run.</summary>
    Public ReadOnly Messages As New List(Of String)

    Public Class Answer
        Public FormName As String
        Public Act As Action(Of Form)
    End Class

    ''' <summary>Answers the next dialog, which must be a form of that class.</summary>
    Public Function Dialog(ByVal formName As String, ByVal act As Action(Of Form)) As Answer
        Return New Answer With {.FormName = formName, .Act = act}
    End Function

    ''' <summary>Answers the next message box with that button (other message boxes get OK).</summary>
    Public Function Reply(ByVal result As DialogResult) As Answer
        Return New Answer With {.FormName = "MessageBoxForm", .Act = Sub(f) f.DialogResult = result}
    End Function

    ''' <summary>Puts back the sample company file and the settings file as they ship.</summary>
    Public Sub ResetData()
        Directory.CreateDirectory(Path.Combine(Folder, "CompanyFiles"))
        File.Copy(Path.Combine(Folder, "Pristine", "CargoSample.json"), Path.Combine(Folder, "CompanyFiles", "CargoSample.json"), True)
        File.Copy(Path.Combine(Folder, "Pristine", "CargoSettings.Ini"), Path.Combine(Folder, "CargoSettings.Ini"), True)
    End Sub

    ''' <summary>Changes the copied company file's records before a run.</summary>
    Public Sub EditData(ByVal edit As Action(Of Newtonsoft.Json.Linq.JToken))
        Dim data = Path.Combine(Folder, "CompanyFiles", "CargoSample.json")
        Dim doc = Newtonsoft.Json.Linq.JObject.Parse(File.ReadAllText(data))
        edit(doc("Records"))
        File.WriteAllText(data, doc.ToString())
    End Sub

    ''' <summary>
    ''' Starts the program's main window, runs the job on it, answers the dialogs, and closes it.
    ''' </summary>
    Public Sub RunJob(ByVal job As Action(Of Main_Form), ByVal ParamArray answers() As Answer)
        RunUI(Sub()
                  Dim main = Global.CargoManager.My.MyProject.Forms.Main_Form
                  main.Show()
                  job(main)
                  If Not main.IsDisposed Then main.Close()
              End Sub, answers)
    End Sub

    Public Sub RunUI(ByVal job As Action, ByVal ParamArray answers() As Answer)
        Messages.Clear()
        Dim pending As New Queue(Of Answer)(answers)
        Dim failure As Exception = Nothing
        Dim t As New Thread(Sub()
                                Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
                                Dim waiting As Form = Nothing, since As Date
                                AddHandler timer.Tick, Sub()
                                                           timer.Stop()
                                                           Try
                                                               Dim f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
                                                               If f Is Nothing Then Return
                                                               Dim isMsg = f.GetType().Name = "MessageBoxForm"
                                                               If isMsg AndAlso f IsNot waiting Then Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                                               If pending.Count > 0 AndAlso pending.Peek().FormName = f.GetType().Name Then
                                                                   waiting = Nothing
                                                                   pending.Dequeue().Act(f)
                                                               ElseIf isMsg Then
                                                                   f.DialogResult = DialogResult.OK
                                                               ElseIf f IsNot waiting Then
                                                                   waiting = f : since = Now
                                                               ElseIf (Now - since).TotalSeconds > 20 Then
                                                                   Messages.Add("Unexpected dialog " & f.GetType().Name)
                                                                   f.DialogResult = DialogResult.Cancel
                                                               End If
                                                           Catch ex As Exception
                                                               failure = ex
                                                           Finally
                                                               timer.Start()
                                                           End Try
                                                       End Sub
                                ' The program reads dates day first (WinDateFormat "DMY"), as its users write them.
                                Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
                                timer.Start()
                                Try
                                    job()
                                Catch ex As Exception
                                    failure = ex
                                End Try
                                ' Whatever the job left open (status windows, a dialog after a failure) goes with it.
                                For Each f In Application.OpenForms.Cast(Of Form).ToList()
                                    f.Dispose()
                                Next
                                timer.Dispose()
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        If Not t.Join(TimeSpan.FromMinutes(1)) Then Throw New TimeoutException("The job did not finish; messages: " & String.Join(" | ", Messages))
        If failure IsNot Nothing Then Throw New Exception("The job failed; messages: " & String.Join(" | ", Messages), failure)
        If pending.Count > 0 Then Throw New Exception("Dialog " & pending.Peek().FormName & " was not shown; messages: " & String.Join(" | ", Messages))
    End Sub

    ''' <summary>Clicks the button of that name on the dialog (for a control not reachable by type).</summary>
    Public Sub Click(ByVal f As Form, ByVal buttonName As String)
        CType(f.Controls.Find(buttonName, True)(0), Button).PerformClick()
    End Sub
End Module
