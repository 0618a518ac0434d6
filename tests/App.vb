''' <summary>
''' Starts the program the way its user does, by its entry point, with the folder of the runner
''' (the program's output folder) as its folder, and reaches into the running main form.
''' </summary>
Module App
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Ini As String = Path.Combine(Folder, "AiTarget.dll")
    Private Running As Thread

    ''' <summary>
    ''' Writes the settings (lines key=value of the section Hlavni; none: no settings file) and
    ''' starts the program.
    ''' </summary>
    Function Start(ByVal ParamArray settings() As String) As Global.ATarget.ATarget
        File.Delete(Ini)
        If settings.Length > 0 Then File.WriteAllText(Ini, "[Hlavni]" & vbCrLf & String.Join(vbCrLf, settings) & vbCrLf)
        Return Run()
    End Function

    ''' <summary>
    ''' Starts the program and returns its main form once Form1_Load has ended, answering the
    ''' dialogs on the way.
    ''' </summary>
    Function Run() As Global.ATarget.ATarget
        Environment.CurrentDirectory = Folder
        Running = New Thread(Sub() GetType(Global.ATarget.ATarget).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}}))
        Running.SetApartmentState(ApartmentState.STA)
        Running.Start()
        Dim main As Global.ATarget.ATarget = Nothing
        ' The page setup is made at the end of Form1_Load.
        WaitFor(Function()
                    CloseDialogs()
                    main = Application.OpenForms.OfType(Of Global.ATarget.ATarget).FirstOrDefault()
                    Return main IsNot Nothing AndAlso main.MyPageSetupDialog.PageSettings IsNot Nothing
                End Function)
        Return main
    End Function

    ''' <summary>
    ''' Answers the open dialogs as a user would: message boxes with OK, and the target search
    ''' dialog once the search has ended.
    ''' </summary>
    Sub CloseDialogs()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If TypeOf f Is Global.ATarget.ATarget OrElse Not f.IsHandleCreated OrElse Not f.Visible Then Continue For
            If TypeOf f Is Global.ATarget.DlgFindTarget AndAlso Not CType(f, Global.ATarget.DlgFindTarget).OK_Button.Enabled Then Continue For
            f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
        Next
    End Sub

    ''' <summary>Closes the main form and waits for the program to end.</summary>
    Sub [Stop](ByVal main As Global.ATarget.ATarget)
        CloseDialogs()
        main.BeginInvoke(New MethodInvoker(AddressOf main.Close))
        Assert.True(Running.Join(20000), "the program did not end")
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

    Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 20)
        Dim till As Date = Now.AddSeconds(seconds)
        While Not condition()
            Assert.True(Now < till, "timed out")
            Thread.Sleep(100)
        End While
    End Sub
End Module
