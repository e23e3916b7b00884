''' <summary>
''' Tests the update check against a local file site in the test's home folder, which the setting
''' UpdateSite points at. Menu items, the update timer's tick and the tray balloon drive frmUpdater
''' through frmMain. The visible updater is looked up among the open forms, and downloads land in
''' the data folder. The downloaded update file must reach the browser stub only after the program
''' ends.
''' </summary>
Public Class UpdateTests
    Inherits ProgramTest

    ''' <summary>
    ''' Makes an update site folder that offers Version, and points the setting UpdateSite at it.
    ''' </summary>
    Private Sub MakeSite(ByVal FilePrefix As String, ByVal Version As String, Optional ByVal MoreSettings As String = "")
        Dim Site As String = Path.Combine(Home, "site")
        Directory.CreateDirectory(Site)
        ' The trailing line feed does no harm because CheckForUpdate trims the version text before
        ' it parses it.
        File.WriteAllText(Path.Combine(Site, FilePrefix & "Version.txt"), Version & vbLf)
        File.WriteAllText(Path.Combine(Site, FilePrefix & "Details.txt"), "What " & Version & " brings")
        File.WriteAllText(Path.Combine(Site, FilePrefix & "Upd.exe"), "update " & Version)
        WriteSettings("UpdateSite=" & New Uri(Site).AbsoluteUri & "/" & vbLf & MoreSettings)
    End Sub

    Private Function ShownUpdater() As Lorbeto.frmUpdater
        ' Nothing when no updater is visible, so silent checks and failures read as null; two
        ' visible updaters would throw.
        Return Application.OpenForms.OfType(Of Lorbeto.frmUpdater).SingleOrDefault(Function(Updater) Updater.Visible)
    End Function

    <Test> Public Sub CheckForUpdate_NewerVersion_DownloadsAndStartsItAtExit()
        MakeSite("AntiBrowser", "99.0.0.0")
        AsUser(Sub()
                   Dim Main As frmMain = StartProgram()
                   Main.CheckForUpdateToolStripMenuItem.PerformClick()
                   StringAssert.Contains("99.0.0.0 is available", Main.tsbStatus.Text)
                   Assert.AreEqual("What 99.0.0.0 brings", ShownUpdater().txtDetails.Text)
                   ShownUpdater().cmdDownload.PerformClick()
                   Assert.AreEqual("update 99.0.0.0", File.ReadAllText(DataFile("AntiBrowserUpd.exe")))
                   ' Downloading alone must start nothing.
                   Assert.IsFalse(File.Exists(BrowserLog))
                   ' Cancel ends the program, which is when the downloaded update must be handed
                   ' over.
                   Main.cmdCancel.PerformClick()
               End Sub)
        ' The stub runs as a separate process, so its log is polled after the user thread has
        ' ended.
        Assert.IsTrue(BrowserWasGiven(DataFile("AntiBrowserUpd.exe")))
    End Sub

    <Test> Public Sub CheckForBetaVersion_ReadsAndDownloadsBetaFiles()
        ' With Beta, GenUpdateLink puts Beta after the program name, so only the AntiBrowserBeta
        ' files exist here and the plain names would fail.
        MakeSite("AntiBrowserBeta", "99.1.0.0")
        AsUser(Sub()
                   Dim Main As frmMain = StartProgram()
                   Main.CheckForBetaVersionToolStripMenuItem.PerformClick()
                   StringAssert.Contains("99.1.0.0 is available", Main.tsbStatus.Text)
                   ShownUpdater().cmdDownload.PerformClick()
               End Sub)
        ' The beta download keeps the name AntiBrowser + Beta + Upd.exe.
        Assert.AreEqual("update 99.1.0.0", File.ReadAllText(DataFile("AntiBrowserBetaUpd.exe")))
    End Sub

    <Test> Public Sub CheckForUpdate_NoNewerVersion_SaysUpToDateAndRecordsCheck()
        MakeSite("AntiBrowser", "0.0.0.1")
        AsUser(Sub()
                   Dim Main As frmMain = StartProgram()
                   Main.CheckForUpdateToolStripMenuItem.PerformClick()
                   StringAssert.EndsWith("is up to date.", Main.tsbStatus.Text)
                   Assert.IsNull(ShownUpdater())
                   ' The check date is recorded as soon as the version file has been read, and it
                   ' is kept in the shared cSettings.
                   Assert.AreEqual(Today.ToString("yyyy-MM-dd"), cSettings.sGet("LastUpdateCheck", ""))
               End Sub)
    End Sub

    <Test> Public Sub CheckForUpdate_SiteUnreadable_SaysFailedAndLogsWhy()
        ' This folder is never created, so reading the version file throws and the catch branch
        ' logs the error and reports it.
        WriteSettings("UpdateSite=" & New Uri(Path.Combine(Home, "nosite")).AbsoluteUri & "/")
        AsUser(Sub()
                   Dim Main As frmMain = StartProgram()
                   Main.CheckForUpdateToolStripMenuItem.PerformClick()
                   StringAssert.StartsWith("The update check failed", Main.tsbStatus.Text)
               End Sub)
        ' Log.AddAction names the method as DeclaringType.Name, a dot, then Method.Name, so no
        ' namespace appears.
        StringAssert.Contains("Error in frmUpdater.CheckForUpdate", File.ReadAllText(DataFile("log.txt")))
    End Sub

    <Test> Public Sub AutomaticCheck_RunsSilentlyWhenDueAndNotSwitchedOff()
        MakeSite("AntiBrowser", "99.0.0.0")
        AsUser(Sub()
                   Dim Main As frmMain = StartProgram()
                   ' The tick is raised by hand, and the check is due because the fresh settings
                   ' hold no LastUpdateCheck.
                   Raise(Main.TimerUpdate, "OnTick", EventArgs.Empty)
                   StringAssert.Contains("99.0.0.0 is available", Main.tsbStatus.Text)
                   ' An automatic check must report the new version without showing the updater.
                   Assert.IsNull(ShownUpdater())
               End Sub)
        ' Same site again, but the settings written for this second start switch automatic checks
        ' off.
        MakeSite("AntiBrowser", "99.0.0.0", "NoAutoCheck=True")
        AsUser(Sub()
                   Dim Main As frmMain = StartProgram()
                   Raise(Main.TimerUpdate, "OnTick", EventArgs.Empty)
                   StringAssert.DoesNotContain("available", Main.tsbStatus.Text)
               End Sub)
    End Sub

    <Test> Public Sub DoCheckNowAndNoAutoCheck_FollowTheirSettings()
        Dim Settings As New Lorbeto.Settings
        Dim Updater As New Lorbeto.frmUpdater(Settings, New Lorbeto.Log)
        ' An empty LastUpdateCheck means no check was ever made, so a check is due.
        Assert.IsTrue(Updater.DoCheckNow)
        Assert.IsFalse(Updater.NoAutoCheck)
        ' Six days ago isn't due yet, but seven is, since DoCheckNow compares TotalDays with >= 7.
        Settings.sSet("LastUpdateCheck", Today.AddDays(-6).ToString("yyyy-MM-dd"))
        Assert.IsFalse(Updater.DoCheckNow)
        Settings.sSet("LastUpdateCheck", Today.AddDays(-7).ToString("yyyy-MM-dd"))
        Assert.IsTrue(Updater.DoCheckNow)
        Settings.sSet("NoAutoCheck", "True")
        Assert.IsTrue(Updater.NoAutoCheck)
    End Sub

    <Test> Public Sub BalloonTipClicked_HidesTrayIconAndShowsUpdater()
        MakeSite("AntiBrowser", "99.0.0.0")
        AsUser(Sub()
                   Dim Main As frmMain = StartProgram()
                   ' Clicking the balloon must hide the tray icon and show the updater with the
                   ' new version's details.
                   Raise(Main.NotifyUpdate, "OnBalloonTipClicked", EventArgs.Empty)
                   Assert.IsFalse(Main.NotifyUpdate.Visible)
                   Assert.AreEqual("What 99.0.0.0 brings", ShownUpdater().txtDetails.Text)
               End Sub)
    End Sub

End Class
