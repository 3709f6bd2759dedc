Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test on the one UI thread that all tests share (Mono's Windows Forms marshals background
''' workers' events to the first thread that used it), against the default Form1 instance that the
''' program shows (My.Forms.Form1), in a new folder that is the current directory, where the run's
''' CSV file and the instrument stand-ins' transcripts and replies are.
''' </summary>
Friend Module FormHarness
    Private ReadOnly work As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private ReadOnly ui As Thread = StartUiThread()

    Private Function StartUiThread() As Thread
        Dim thread As New Thread(Sub()
                                     For Each item As Action In work.GetConsumingEnumerable()
                                         item()
                                     Next
                                 End Sub)
        thread.IsBackground = True
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        Return thread
    End Function

    Friend Sub OnForm(test As Action(Of Form1, String))
        Dim folder As String = Path.Combine(Path.GetTempPath(), "gpibtest-" + Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim()
        work.Add(Sub()
                     Dim form As Form1 = GPIB_Test2.My.MyProject.Forms.Form1
                     Try
                         form.Show()
                         Application.DoEvents()
                         test(form, folder)
                     Catch ex As Exception
                         failure = ex
                     Finally
                         form.Close()
                         done.Set()
                     End Try
                 End Sub)
        done.Wait()
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>Pumps the UI thread's messages until the condition holds; False after the timeout.</summary>
    Friend Function PumpUntil(condition As Func(Of Boolean), Optional seconds As Double = 20) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(seconds)
        While Not condition()
            If Date.Now > deadline Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return True
    End Function

    ''' <summary>
    ''' Presses the default button of the next modal windows that open (message boxes, file
    ''' dialogs), as a user would, on whichever thread shows them.
    ''' </summary>
    Friend Sub AcceptDialogs(count As Integer)
        Dim answerer As New Thread(Sub()
                                       Dim answered As New HashSet(Of Form)
                                       Dim deadline As Date = Date.Now.AddSeconds(30)
                                       While answered.Count < count And Date.Now < deadline
                                           Thread.Sleep(100)
                                           Try
                                               For Each dialog As Form In Application.OpenForms.Cast(Of Form).ToList()
                                                   If dialog.Modal And dialog.AcceptButton IsNot Nothing And Not answered.Contains(dialog) Then
                                                       answered.Add(dialog)
                                                       dialog.BeginInvoke(New Action(AddressOf dialog.AcceptButton.PerformClick))
                                                   End If
                                               Next
                                           Catch ex As InvalidOperationException
                                           End Try
                                       End While
                                   End Sub)
        answerer.IsBackground = True
        answerer.Start()
    End Sub

    ''' <summary>Picks a .cpm file with a tab's button and the file dialog that it opens.</summary>
    Private Sub Browse(form As Form1, tab As TabPage, button As Button, file As String)
        form.TabControl1.SelectedTab = tab
        form.OpenFileDialog1.FileName = file
        AcceptDialogs(1)
        button.PerformClick()
    End Sub

    ''' <summary>Opens a .cpm file through the Edit tab's Open button.</summary>
    Friend Sub EditOpen(form As Form1, file As String)
        Browse(form, form.TabPage2, form.btnEditOpen, file)
    End Sub

    ''' <summary>Loads a .cpm file through the Run tab's Browse button and runs it with the RunDialog's OK.</summary>
    Friend Sub RunProcedure(form As Form1, file As String)
        Browse(form, form.TabPage1, form.btnRunBrowseCal, file)
        form.btnRun.PerformClick()
        GPIB_Test2.My.MyProject.Forms.RunDialog.btnOK.PerformClick()
    End Sub

    Friend Function LogLines(form As Form1) As String()
        Return form.lstLog.Items.Cast(Of Object).Select(Function(line) line.ToString()).ToArray()
    End Function

    Friend Function LogHas(form As Form1, text As String) As Boolean
        Return LogLines(form).Any(Function(line) line.Contains(text))
    End Function

    ''' <summary>Writes a procedure file from its lines, in the layout that Save writes.</summary>
    Friend Function WriteCpm(folder As String, name As String, ParamArray lines As String()) As String
        Dim file As String = Path.Combine(folder, name)
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    ''' <summary>The lines that the program sent to one stand-in device, such as "GPIB0-4".</summary>
    Friend Function Sent(folder As String, device As String) As String()
        Dim file As String = Path.Combine(folder, device + ".log")
        Return If(IO.File.Exists(file), IO.File.ReadAllLines(file), New String() {})
    End Function

    ''' <summary>The rows of the run's CSV file, split at the commas.</summary>
    Friend Function CsvRows(folder As String) As String()()
        Return Directory.GetFiles(folder, "*.csv").SelectMany(AddressOf IO.File.ReadAllLines).Select(Function(row) row.Split(","c)).ToArray()
    End Function

    ''' <summary>Raises a control's event as the user's mouse or keyboard would, such as "MouseUp" or "KeyPress".</summary>
    Friend Sub Raise(control As Control, name As String, args As EventArgs)
        GetType(Control).GetMethod("On" + name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {args})
    End Sub

    Friend Function Mouse(button As MouseButtons, Optional clicks As Integer = 1) As MouseEventArgs
        Return New MouseEventArgs(button, clicks, 5, 5, 0)
    End Function

    ''' <summary>Reads one of Form1's private fields.</summary>
    Friend Function Field(target As Form1, name As String) As Object
        Return GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    ''' <summary>Calls one of Form1's private methods, for the rules that the jobs rest on.</summary>
    Friend Function CallPrivate(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function
End Module
