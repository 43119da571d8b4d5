Imports System.IO
Imports System.Reflection

''' <summary>
''' Reaches the designer fields and handlers of a form, and answers the modal windows that a handler
''' opens, as a user would.
''' </summary>
Public Module Ui
    Private Const Members As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    Public Function Field(Of T)(owner As Object, name As String) As T
        Return CType(owner.GetType().GetField(name, Members).GetValue(owner), T)
    End Function

    Public Sub Invoke(owner As Object, method As String, ParamArray args() As Object)
        owner.GetType().GetMethod(method, Members).Invoke(owner, args)
    End Sub

    ''' <summary>
    ''' Runs act. Each modal window that opens meanwhile is recorded (a message box by its text, any
    ''' other window by its class name), handed to answer, and closed if answer left it open.
    ''' </summary>
    Public Function Dialogs(act As Action, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal AndAlso f.Visible AndAlso Not handled.Contains(f)).ToList()
                    handled.Add(form)
                    Dim text = form.GetType().GetField("msgbox_text", Members)
                    seen.Add(If(text Is Nothing, form.GetType().Name, CStr(text.GetValue(form))))
                    ' Answered after this tick returns, so that the timer also ticks in a window
                    ' the answer opens.
                    form.BeginInvoke(Sub()
                                         If answer IsNot Nothing Then answer(form)
                                         If Not form.IsDisposed AndAlso form.Visible Then form.Close()
                                     End Sub)
                Next
            End Sub
        timer.Start()
        Try
            act()
        Finally
            timer.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>
    ''' Opens Main, signing in at Login and closing the other windows of the start. The test host is the
    ''' process here, so the label template goes beside it as the build puts it beside App.exe.
    ''' </summary>
    Public Function OpenMain(Optional signIn As Boolean = True) As BarCodePrinter.Main
        Dim templates = Path.Combine(Application.StartupPath, "Report")
        Directory.CreateDirectory(templates)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Report", "Mau00.rpt"), Path.Combine(templates, "Mau00.rpt"), True)
        Dim main As New BarCodePrinter.Main()
        Dialogs(Sub() main.Show(),
                Sub(form)
                    If signIn AndAlso TypeOf form Is BarCodePrinter.Login Then
                        Field(Of TextBox)(form, "txt_Taikhoan").Text = "shop"
                        Field(Of TextBox)(form, "txt_Matkhau").Text = "secret"
                        Field(Of Button)(form, "btn_Dangnhap").PerformClick()
                    End If
                End Sub)
        Return main
    End Function

    Public Const PrintOut As String = "/var/tmp/printout"

    ''' <summary>
    ''' Runs act and returns the text of the job it leaves in the stand-in printer, or "" when none
    ''' arrives within ten seconds.
    ''' </summary>
    Public Function PrintedText(act As Action) As String
        Directory.CreateDirectory(PrintOut)
        Dim before = Directory.GetFiles(PrintOut, "job-*.prn")
        act()
        For i = 1 To 100
            Dim job = Directory.GetFiles(PrintOut, "job-*.prn").Except(before).FirstOrDefault()
            If job IsNot Nothing AndAlso New FileInfo(job).Length > 0 Then
                Threading.Thread.Sleep(200)
                Using gs = Process.Start(New ProcessStartInfo("gs", "-q -dNOPAUSE -dBATCH -sDEVICE=txtwrite -sOutputFile=- """ & job & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                    Return gs.StandardOutput.ReadToEnd()
                End Using
            End If
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function
End Module
