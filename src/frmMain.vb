''' <summary>
''' Gates access to a web browser behind a random code. On load it sets the data paths, reads
''' settings and saved task notes, and builds a three-part numeric code; the configured browser
''' starts only when that code is typed exactly. Cancel, a successful Go and closing the form all
''' end in ExitProg, which saves the browser path, tasks RTF and settings, may run a downloaded
''' update file, and then ends the process after a short timer. Update checks go through the updater
''' object. A one-shot timer starts a silent check, and the updater's events update the status bar
''' and store the installer path in RunOnExit, which ExitProg reads.
''' </summary>
Public Class frmMain

    ' Updater
    Private WithEvents Updater As Lorbeto.frmUpdater

    Private Const ProgName As String = "AntiBrowser"
    ''' <summary>
    ''' Set only by Updater_InstallFile. When non-empty, ExitProg runs this file after saving and
    ''' writing the log, just before the exit timer ends the process.
    ''' </summary>
    Private RunOnExit As String ' For custom updates

    Private Sub QuitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Sends a window close through the same save-and-exit path that Cancel and Go use, so
        ' tasks and settings are written however the form is closed.
        ExitProg()
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These paths must be set first, because the log file, the settings load and the tasks
        ' file all come from the folder holding the settings file.
        SETTINGS_FILE = cSettings.AutoSettingsFile(ProgName & ".ini")
        DATAPATH = cFile.PathOnly(SETTINGS_FILE)
        TASKFILE = System.IO.Path.Combine(DATAPATH, "Tasks.rtf")
        cLog.OverrideLogFilename(System.IO.Path.Combine(DATAPATH, "log.txt"))
        ' First time run, show Setup tips
        If Not cFile.FileExists(SETTINGS_FILE) Then
            ShowSetupTips()
        End If

        cSettings.LoadSettings(SETTINGS_FILE)
        cLog.LogEvent(ProgName & " startup", True)

        cLog.AddAction("Data path: " & DATAPATH)
        cLog.AddAction("Settings file: " & SETTINGS_FILE)

        ' Updater
        Updater = New Lorbeto.frmUpdater(cSettings, cLog)
        ' The first tick of TimerUpdate runs the automatic update check, so the timer is enabled
        ' only after the updater exists.
        TimerUpdate.Enabled = True

        ' A saved "Browser" setting always wins. The folder test only chooses which default path
        ' is offered when nothing has been saved yet.
        If cFile.FolderExists("C:\Program Files (x86)\Mozilla Firefox\") Then
            txtBrowserFile.Text = cSettings.sGet("Browser", "C:\Program Files (x86)\Mozilla Firefox\Firefox.exe")
        Else
            txtBrowserFile.Text = cSettings.sGet("Browser", "C:\Program Files\Mozilla Firefox\Firefox.exe")
        End If
        ' This only warns. Go will still try to run whatever path is in the box.
        If Not cFile.FileExists(txtBrowserFile.Text) Then
            MsgBox("Please click Settings and enter the program exe of your web browser, with full path")
        End If

        tsbStatus.Text = "To continue, enter the exact code and click 'Open Browser'"
        ' Load tasks
        Dim s As String = ""
        cFile.LoadTextFile(TASKFILE, s)
        ' An empty result, whether from no file or an empty file, gets instruction text instead.
        If s = "" Then
            txtTasks.Text = "Enter the reason(s) you wanted to load your browser." & vbNewLine & _
                "That way, if you cancel now, you can deal with them another time." & vbNewLine & _
                "You can also paste URLs and click them to open. You must enter the code first though."
        Else
            ' Saved content is normally RTF written by ExitProg. If the Rtf setter rejects it, the
            ' text is shown as plain text instead.
            Try
                txtTasks.Rtf = s
            Catch ex As Exception
                txtTasks.Text = s
            End Try
        End If

        ' Get the code ready
        Try
            Dim xRnd As New Random(DateAndTime.Timer)
            Dim p, pp, ppp As Integer
            ' The upper bound of Next is exclusive, so each part is a four-digit number from 1000
            ' to 9998.
            p = xRnd.Next(1000, 9999)
            pp = xRnd.Next(1000, 9999)
            ppp = xRnd.Next(1000, 9999)
            ' The parts are joined in the order p, ppp, pp. For example, p=4821, pp=1075 and
            ' ppp=9310 give "4821-9310-1075", which must be typed exactly, dashes included.
            lblCode.Text = p & "-" & ppp & "-" & pp
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try

    End Sub

    ''' <summary>
    ''' The order matters: save everything, hide the form, write the log (including the "Running"
    ''' line), start any update file, and only then schedule the end of the process.
    ''' </summary>
    Private Sub ExitProg()
        ' Save settings
        cSettings.sSet("Browser", txtBrowserFile.Text.Trim)
        ' Save the tasks rtf
        cFile.WriteAsciiForced(TASKFILE, txtTasks.Rtf)
        cSettings.SaveSettings(SETTINGS_FILE)
        If RunOnExit <> "" Then cLog.AddAction("Running " & RunOnExit)
        Hide()
        cLog.WriteActionsToLog()
        If RunOnExit <> "" Then
            cFile.RunFile(RunOnExit)
        End If
        StartExitTimer()
    End Sub

    ' Updates
    Private Sub TimerUpdate_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerUpdate.Tick
        On Error GoTo Err_Handler
        ' The timer is disabled on its first tick, so the automatic check runs at most once per
        ' session.
        TimerUpdate.Enabled = False
        ' NoAutoCheck turns off automatic checks entirely. DoCheckNow decides whether a check is
        ' due this time.
        If Updater.NoAutoCheck Then Exit Sub
        If Updater.DoCheckNow Then
            CheckForUpdate(True) ' True for silent
        End If
Exit_Sub:
        Exit Sub
Err_Handler:
        cLog.AddAction(Err, System.Reflection.MethodBase.GetCurrentMethod())
        ' After logging the error, execution continues at the statement after the one that failed.
        Resume Next
    End Sub

    ''' <summary>
    ''' Picks the beta or regular links and installer name. DATAPATH is the download folder, and the
    ''' running version is passed along so the updater can compare versions.
    ''' </summary>
    Private Sub CheckForUpdate(ByVal SuppressForm As Boolean, Optional ByVal Beta As Boolean = False)
        Dim VersionLink As String = cWWW.GenVersionLink(ProgName, Beta)
        Dim DetailsLink As String = cWWW.GenDetailsLink(ProgName, Beta)
        Dim UpdateFile As String
        If Beta Then
            UpdateFile = "AntiBrowserBetaUpd.exe"
        Else
            UpdateFile = "AntiBrowserUpd.exe"
        End If
        Updater.CheckForUpdate(SuppressForm, VersionLink, DetailsLink, UpdateFile, DATAPATH, My.Application.Info.Version.ToString, My.Application.Info.ProductName)
    End Sub

    Private Sub Updater_NewVersionAvailable(ByVal VersionString As String) Handles Updater.NewVersionAvailable
        tsbStatus.Text = VersionString & " is available. Click here for details."
        ' Clicking this balloon runs a visible (non-silent) check through
        ' NotifyUpdate_BalloonTipClicked.
        NotifyUpdate.ShowBalloonTip(10000, "Update available", VersionString & " is available. Click here for details.", ToolTipIcon.Info)
    End Sub

    Sub Updater_Finished() Handles Updater.Finished
        cLog.LogEvent("Updater has finished.")
    End Sub

    Sub Updater_Status(ByVal Message As String) Handles Updater.Status
        tsbStatus.Text = Message
    End Sub

    Sub Updater_InstallFile(ByVal SaveToFolder As String, ByVal UpdateFilename As String) Handles Updater.InstallFile
        ' This only records the path. The file is run later by ExitProg when the app exits.
        RunOnExit = System.IO.Path.Combine(SaveToFolder, UpdateFilename)
    End Sub

    Private Sub CheckForUpdateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckForUpdateToolStripMenuItem.Click
        CheckForUpdate(False)
    End Sub

    Private Sub CheckForBetaVersionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckForBetaVersionToolStripMenuItem.Click
        CheckForUpdate(False, True)
    End Sub

    Private Sub ViewLogFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewLogFileToolStripMenuItem.Click
        ' Pending actions are written out first, so the log that opens is up to date.
        cLog.WriteActionsToLog()
        cFile.RunFile(cLog.CurrentLogFilename)
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim aboutform As New Lorbeto.frmAbout(cLog)
        aboutform.ShowDialog()
    End Sub

    Private Sub NotifyUpdate_BalloonTipClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyUpdate.BalloonTipClicked
        NotifyUpdate.Visible = False
        CheckForUpdate(False)
    End Sub

    Private Sub TabPage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage2.Click

    End Sub

    Private Sub cmdGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGo.Click
        Try
            ' This is an exact string comparison with no trimming, so extra spaces or missing
            ' dashes fail the check.
            If txtCode.Text = lblCode.Text Then
                cFile.RunFile(txtBrowserFile.Text)
                ' The browser is started before the save-and-exit path, which then ends this
                ' process.
                ExitProg()
            Else
                tsbStatus.Text = "Incorrect code"
            End If
        Catch ex As Exception
            cLog.ShowMinorError(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ExitProg()
    End Sub

    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click

    End Sub

    Private Sub StartExitTimer()
        ' This timer is local and never stopped. Its first tick, 1.5 seconds later, ends the
        ' process.
        Dim stimer As System.Windows.Forms.Timer = New Timer
        AddHandler stimer.Tick, AddressOf ExitTimer_Tick
        stimer.Interval = 1500
        stimer.Start()
    End Sub

    ''' <summary>
    ''' End stops the whole process at once on the first tick.
    ''' </summary>
    Private Sub ExitTimer_Tick()
        End
    End Sub

    Private Sub SetupTipsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetupTipsToolStripMenuItem.Click
        ShowSetupTips()
    End Sub

    Private Sub ShowSetupTips()
        ' Shows the quoted full path of this program's executable to put in the browser shortcut's
        ' Target, so the shortcut opens this gate instead of the browser.
        MsgBox("To use AntiBrowser:" & vbNewLine & _
                "Right-click the desktop or start menu shortcut to your regular web browser" & vbNewLine & _
                "Click Properties" & vbNewLine & _
                "Change the 'Target' field to " & cText.AddDoubleQuotes(System.IO.Path.Combine(Application.StartupPath, Lorbeto.App.ExeName)))
    End Sub

    Private Sub txtTasks_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles txtTasks.LinkClicked
        Try
            ' Uses the same exact-code rule as Go, so links in the task notes open only after the
            ' code is entered. Unlike Go, the app does not exit here.
            If lblCode.Text = txtCode.Text Then
                cWWW.WebSiteVisit(e.LinkText)
            Else
                MsgBox("You have to type the code on the Runner page first.")
            End If
        Catch ex As Exception
            cLog.ShowMinorError(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    Private Sub txtTasks_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTasks.TextChanged

    End Sub
End Class
