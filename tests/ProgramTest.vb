''' <summary>
''' Starts the program as a new user would, each test in a fresh data folder: XDG_CONFIG_HOME
''' points Mono's application data at it, and BROWSER points xdg-open at stubs/browser, which
''' logs what it was given.
''' </summary>
Public MustInherit Class ProgramTest

    Protected Shared ReadOnly StubBrowser As String = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "..", "stubs", "browser"))
    Protected Home As String
    Protected DataPath As String
    Protected BrowserLog As String

    <SetUp> Public Sub NewUser()
        Home = Path.Combine(Path.GetTempPath(), "AntiBrowserTest-" & Guid.NewGuid.ToString("N"))
        DataPath = Path.Combine(Home, "Lorbeto")
        Directory.CreateDirectory(DataPath)
        BrowserLog = Path.Combine(Home, "browser.log")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Home)
        Environment.SetEnvironmentVariable("BROWSER", StubBrowser)
        Environment.SetEnvironmentVariable("BROWSER_STUB_LOG", BrowserLog)
        ' No desktop files or MIME data, so that xdg-open hands documents to BROWSER too.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Home)
        Environment.SetEnvironmentVariable("XDG_DATA_DIRS", Home)
        ' A settings file and an existing Browser keep the start clear of message boxes.
        WriteSettings("")
    End Sub

    ''' <summary>
    ''' Runs a user's Steps on a thread of their own, as the program's UI thread, and closes their
    ''' forms. Forms timers fire only on the thread that started them, so the End that ExitProg
    ''' sets off 1.5 s later can't end the test run from another test; a message box, which
    ''' waits for a person, fails the test after 20 s. ExitProg is the last step of a thread.
    ''' </summary>
    Protected Sub AsUser(ByVal Steps As Action)
        Dim Failure As Exception = Nothing
        Dim UserThread As New Threading.Thread(
            Sub()
                Try
                    Steps()
                    For Each OpenForm As Form In Application.OpenForms.Cast(Of Form).ToList
                        OpenForm.Dispose()
                    Next
                Catch ex As Exception
                    Failure = ex
                End Try
            End Sub)
        UserThread.IsBackground = True
        UserThread.SetApartmentState(Threading.ApartmentState.STA)
        UserThread.Start()
        If Not UserThread.Join(20000) Then Assert.Fail("The program waits for a person.")
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    Protected Sub WriteSettings(ByVal MoreLines As String)
        File.WriteAllText(DataFile("AntiBrowser.ini"), "Browser=" & StubBrowser & vbLf & MoreLines)
    End Sub

    Protected Function DataFile(ByVal Name As String) As String
        Return Path.Combine(DataPath, Name)
    End Function

    Protected Function StartProgram() As frmMain
        Dim Main As New frmMain
        Main.Show()
        Return Main
    End Function

    ''' <summary>
    ''' Raises a framework event the way a user's click would, through its private or protected On... method.
    ''' </summary>
    Protected Sub Raise(ByVal Target As Object, ByVal OnMethod As String, ByVal e As EventArgs)
        Target.GetType.GetMethod(OnMethod, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Target, {e})
    End Sub

    ''' <summary>
    ''' Waits up to 10 s for the browser stub to log a line that holds Text.
    ''' </summary>
    Protected Function BrowserWasGiven(ByVal Text As String) As Boolean
        For i As Integer = 1 To 100
            If File.Exists(BrowserLog) AndAlso File.ReadAllText(BrowserLog).Contains(Text) Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

End Class
