''' <summary>
''' Starts the program the way its user does, by its entry point, with the folder of the runner
''' (the program's output folder) as its folder, and reaches into the running main form.
''' </summary>
Module App
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Ini As String = Path.Combine(Folder, "AiTarget.dll")
    Private Running As Thread
    Private ReadOnly Answered As New HashSet(Of Form)
    '''<summary>The texts of the message boxes and of the ended target searches, as answered.</summary>
    Public ReadOnly Shown As New List(Of String)

    ''' <summary>
    ''' Writes the settings (lines key=value of the section Hlavni; none: no settings file) and
    ''' starts the program.
    ''' </summary>
    Function Start(ByVal ParamArray settings() As String) As Global.ATarget.ATarget
        File.Delete(Ini)
        SyncLock Shown
            Shown.Clear()
        End SyncLock
        If settings.Length > 0 Then File.WriteAllText(Ini, "[Hlavni]" & vbCrLf & String.Join(vbCrLf, settings) & vbCrLf)
        Return Run()
    End Function

    ''' <summary>
    ''' Starts the program and returns its main form once Form1_Load has ended, answering the
    ''' dialogs on the way.
    ''' </summary>
    Function Run() As Global.ATarget.ATarget
        Environment.CurrentDirectory = Folder
        ' Mono may leave the main form of an ended program among the open forms.
        Dim ended = Application.OpenForms.OfType(Of Global.ATarget.ATarget).ToArray()
        Running = New Thread(Sub() GetType(Global.ATarget.ATarget).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}}))
        Running.SetApartmentState(ApartmentState.STA)
        ' A program left running by a failed test does not keep the runner from ending.
        Running.IsBackground = True
        Running.Start()
        Dim main As Global.ATarget.ATarget = Nothing
        ' The page setup is made at the end of Form1_Load.
        WaitFor(Function()
                    CloseDialogs()
                    main = Application.OpenForms.OfType(Of Global.ATarget.ATarget).FirstOrDefault(Function(f) Not ended.Contains(f))
                    Return main IsNot Nothing AndAlso main.MyPageSetupDialog.PageSettings IsNot Nothing
                End Function)
        Return main
    End Function

    ''' <summary>
    ''' Answers the open dialogs as a user would: message boxes with their first button, and the
    ''' target search dialog once the search has ended. The program's other dialogs stay open.
    ''' </summary>
    Sub CloseDialogs()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.IsHandleCreated OrElse Not f.Visible OrElse Answered.Contains(f) Then Continue For
            Dim search = TryCast(f, Global.ATarget.DlgFindTarget)
            If search Is Nothing AndAlso f.GetType().Name = "MessageBoxForm" Then
                Dim first = f.Controls.OfType(Of Button).OrderBy(Function(b) b.Left).First()
                Answered.Add(f)
                Note(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f))
                f.BeginInvoke(New MethodInvoker(AddressOf first.PerformClick))
            ElseIf search IsNot Nothing AndAlso search.OK_Button.Enabled Then
                ' The program may close the dialog itself meanwhile.
                Answered.Add(f)
                Try
                    f.BeginInvoke(New MethodInvoker(Sub()
                                                        If f.IsDisposed OrElse Not f.Visible Then Return
                                                        Note(search.msgText.Text)
                                                        f.Close()
                                                    End Sub))
                Catch ex As InvalidOperationException
                End Try
            End If
        Next
    End Sub

    Private Sub Note(ByVal text As String)
        SyncLock Shown
            Shown.Add(text)
        End SyncLock
    End Sub

    '''<summary>Waits for a dialog of the program to be shown, answering message boxes meanwhile.</summary>
    Function Dialog(Of T As Form)() As T
        Dim d As T = Nothing
        WaitFor(Function()
                    CloseDialogs()
                    d = Application.OpenForms.OfType(Of T).FirstOrDefault()
                    ' Shown comes once Load has ended (Mono's form is visible before).
                    Return d IsNot Nothing AndAlso CBool(GetType(Form).GetField("shown_raised", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(d))
                End Function)
        Return d
    End Function

    '''<summary>Starts the simulated target with these arguments and shots; the caller kills it.</summary>
    Function Device(ByVal shots As String, ByVal args As String) As Process
        Dim file = Path.Combine(Folder, "shots.txt")
        IO.File.WriteAllText(file, shots)
        Dim p = Process.Start(New ProcessStartInfo(Path.Combine(Folder, "simtarget"), args & " " & file) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        p.StandardOutput.ReadLine()
        Return p
    End Function

    Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>
    ''' Closes the main form and waits for the program to end. A program that does not end is
    ''' ended, so that the next test starts alone.
    ''' </summary>
    Sub [Stop](ByVal main As Global.ATarget.ATarget)
        Try
            WaitFor(Function()
                        CloseDialogs()
                        ' The main form is enabled again when a modal dialog has returned. Mono
                        ' leaves a preview's status dialog among the open forms, hidden.
                        Return Application.OpenForms.Cast(Of Form).Count(Function(f) f.Visible) = 1 AndAlso OnForm(main, Function() main.Enabled)
                    End Function)
            main.BeginInvoke(New MethodInvoker(AddressOf main.Close))
            WaitFor(Function() Not Running.IsAlive OrElse main.IsDisposed)
            ' With the programs run one after another in this process, Mono now and then drops the
            ' quit message that the closed main form posted, and the message loop idles on with no
            ' form; the program itself has ended.
            Assert.True(Running.Join(3000) OrElse Not Application.OpenForms.Cast(Of Form).Any(Function(f) f.Visible), "the program did not end")
        Finally
            If Running.IsAlive Then Running.Abort() : Running.Join(5000)
        End Try
    End Sub

    ''' <summary>Runs code on the form's thread and returns its result.</summary>
    Function OnForm(Of T)(ByVal main As Form, ByVal f As Func(Of T)) As T
        Return CType(main.Invoke(f), T)
    End Function

    Sub OnForm(ByVal main As Form, ByVal a As MethodInvoker)
        main.Invoke(a)
    End Sub

    '''<summary>Calls a method of the main form, however private, on the form's thread.</summary>
    Function CallForm(ByVal main As Form, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim m = main.GetType().GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
        Return main.Invoke(Function() m.Invoke(main, args))
    End Function

    '''<summary>
    ''' Raises an event of a control as the user's action does, e.g. OnDoubleClick, on the thread
    ''' of its form: Mono runs Invoke on the caller's thread while the control has no handle.
    '''</summary>
    Sub Raise(ByVal control As Control, ByVal method As String, ByVal e As EventArgs)
        control.FindForm().Invoke(Sub() control.GetType().GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(control, {e}))
    End Sub

    '''<summary>Edits a label as the user does: double-click, type, Enter.</summary>
    Sub Edit(ByVal label As Label, ByVal box As TextBox, ByVal text As String)
        Raise(label, "OnDoubleClick", EventArgs.Empty)
        box.FindForm().Invoke(Sub() box.Text = text)
        Raise(box, "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 20)
        Dim till As Date = Now.AddSeconds(seconds)
        While Not condition()
            Assert.True(Now < till, "timed out")
            Thread.Sleep(100)
        End While
    End Sub
End Module
