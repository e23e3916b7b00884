''' <summary>
''' Drives frmMain as a user would, each test on a user thread of its own. Starting fills in the
''' code label and the tasks. The right code with Go starts the browser, while cancel and quit only
''' save. Checks made after AsUser returns read what the program left in the data folder and in the
''' browser stub's log.
''' </summary>
Public Class MainFormTests
    Inherits ProgramTest

    <Test> Public Sub Start_ShowsCodeLoadsTasksAndLogsStartup()
        ' A tiny RTF document written before the start, so the tasks box must show its plain text,
        ' not the RTF markup.
        File.WriteAllText(DataFile("Tasks.rtf"), "{\rtf1\ansi Pay the gas bill\par}")
        AsUser(Sub()
                   Dim Main As frmMain = StartProgram()
                   ' The code shown is three groups of four digits joined by hyphens, such as
                   ' 1234-5678-9012.
                   StringAssert.IsMatch("^\d{4}-\d{4}-\d{4}$", Main.lblCode.Text)
                   StringAssert.Contains("Pay the gas bill", Main.txtTasks.Text)
                   Assert.AreEqual(StubBrowser, Main.txtBrowserFile.Text)
               End Sub)
        ' This is read after AsUser returns and the forms are disposed, so the startup line must
        ' be in the log file by then.
        StringAssert.Contains("AntiBrowser startup", File.ReadAllText(DataFile("log.txt")))
    End Sub

    <Test> Public Sub Start_ShowsPlaceholderWithoutTasksAndPlainTextOfNonRtfTasks()
        AsUser(Sub()
                   StringAssert.StartsWith("Enter the reason(s)", StartProgram().txtTasks.Text)
                   ' Without Tasks.rtf the box shows a prompt; a Tasks.rtf that isn't RTF must be
                   ' shown exactly as written.
                   File.WriteAllText(DataFile("Tasks.rtf"), "Pay the gas bill")
                   Assert.AreEqual("Pay the gas bill", StartProgram().txtTasks.Text)
               End Sub)
    End Sub

    <Test> Public Sub OpenBrowser_RightCode_StartsBrowserSavesAndEnds()
        AsUser(Sub()
                   Dim Main As frmMain = StartProgram()
                   ' The code must be typed exactly as the label shows it.
                   Main.txtCode.Text = Main.lblCode.Text
                   Main.txtTasks.Text = "Read the news"
                   Main.cmdGo.PerformClick()
                   Assert.IsFalse(Main.Visible)
               End Sub)
        ' Every text contains the empty string, so this only waits for the stub to have run at
        ' all.
        Assert.IsTrue(BrowserWasGiven(""), "browser started")
        StringAssert.Contains("Browser=" & StubBrowser, File.ReadAllText(DataFile("AntiBrowser.ini")))
        StringAssert.Contains("Read the news", File.ReadAllText(DataFile("Tasks.rtf")))
        StringAssert.Contains("Data path: " & DataPath, File.ReadAllText(DataFile("log.txt")))
    End Sub

    <Test> Public Sub OpenBrowser_WrongCode_SaysIncorrectAndStartsNothing()
        AsUser(Sub()
                   Dim Main As frmMain = StartProgram()
                   ' The typed code differs from the label by one trailing space and must still be
                   ' refused.
                   Main.txtCode.Text = Main.lblCode.Text & " "
                   Main.cmdGo.PerformClick()
                   Assert.AreEqual("Incorrect code", Main.tsbStatus.Text)
                   Assert.IsTrue(Main.Visible)
               End Sub)
        ' This gives a wrongly started browser half a second to reach the stub's log before the
        ' test asserts that it never ran.
        Threading.Thread.Sleep(500)
        Assert.IsFalse(File.Exists(BrowserLog))
    End Sub

    <Test> Public Sub Cancel_SavesBrowserSettingAndTasksForNextStart()
        Dim OtherBrowser As String = DataFile("otherbrowser")
        File.WriteAllText(OtherBrowser, "")
        AsUser(Sub()
                   Dim Main As frmMain = StartProgram()
                   Main.txtBrowserFile.Text = OtherBrowser
                   Main.txtTasks.Text = "Read the news"
                   Main.cmdCancel.PerformClick()
                   Assert.IsFalse(Main.Visible)
               End Sub)
        ' A second start in the same data folder must bring back the browser path and tasks that
        ' cancel saved.
        AsUser(Sub()
                   Dim Main As frmMain = StartProgram()
                   Assert.AreEqual(OtherBrowser, Main.txtBrowserFile.Text)
                   StringAssert.Contains("Read the news", Main.txtTasks.Text)
               End Sub)
        ' Cancel saves like Go but must not start the browser.
        Assert.IsFalse(File.Exists(BrowserLog))
    End Sub

    <Test> Public Sub Quit_SavesSettingsAndTasks()
        AsUser(Sub()
                   Dim Main As frmMain = StartProgram()
                   Main.txtTasks.Text = "Read the news"
                   ' The quit menu item must save the settings and the tasks in the same way as
                   ' Go.
                   Main.QuitToolStripMenuItem.PerformClick()
               End Sub)
        StringAssert.Contains("Browser=" & StubBrowser, File.ReadAllText(DataFile("AntiBrowser.ini")))
        StringAssert.Contains("Read the news", File.ReadAllText(DataFile("Tasks.rtf")))
        Assert.IsFalse(File.Exists(BrowserLog))
    End Sub

    <Test> Public Sub TaskLink_AfterCode_OpensInBrowser()
        AsUser(Sub()
                   Dim Main As frmMain = StartProgram()
                   Main.txtCode.Text = Main.lblCode.Text
                   ' With the right code typed, a clicked task link must reach the browser stub
                   ' with its address.
                   Raise(Main.txtTasks, "OnLinkClicked", New LinkClickedEventArgs("http://example.com/task"))
               End Sub)
        Assert.IsTrue(BrowserWasGiven("http://example.com/task"))
    End Sub

    <Test> Public Sub ViewLogFile_WritesPendingLinesAndOpensLog()
        ' The log file is read only after this click, so the pending data path and settings lines
        ' must have been written before log.txt was opened.
        AsUser(Sub() StartProgram().ViewLogFileToolStripMenuItem.PerformClick())
        Dim LogText As String = File.ReadAllText(DataFile("log.txt"))
        StringAssert.Contains("Data path: " & DataPath, LogText)
        StringAssert.Contains("Settings file: " & DataFile("AntiBrowser.ini"), LogText)
        Assert.IsTrue(BrowserWasGiven(DataFile("log.txt")))
    End Sub

End Class
