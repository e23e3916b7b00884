Namespace Lorbeto

    ''' <summary>
    ''' Asks the maker's update site for the newest version of the program and, when it is newer,
    ''' shows what it brings and downloads its update file.
    ''' </summary>
    Public Class frmUpdater

        Public Event NewVersionAvailable(ByVal VersionString As String)
        Public Event Status(ByVal Message As String)
        Public Event InstallFile(ByVal SaveToFolder As String, ByVal UpdateFilename As String)
        Public Event Finished()

        Private Const DaysBetweenChecks As Integer = 7
        Private Const DateFormat As String = "yyyy-MM-dd"

        Private ReadOnly Settings As Settings
        Private ReadOnly Log As Log

        ' The update that the last check found, for the download button.
        Private UpdateLink As String
        Private UpdateFile As String
        Private SaveToFolder As String

        Public Sub New(ByVal Settings As Settings, ByVal Log As Log)
            InitializeComponent()
            Me.Settings = Settings
            Me.Log = Log
        End Sub

        ''' <summary>
        ''' True when the setting NoAutoCheck switches automatic checks off.
        ''' </summary>
        Public ReadOnly Property NoAutoCheck() As Boolean
            Get
                Return CBool(Settings.sGet("NoAutoCheck", "False"))
            End Get
        End Property

        ''' <summary>
        ''' True when no check was made in the last 7 days (the setting LastUpdateCheck).
        ''' </summary>
        Public ReadOnly Property DoCheckNow() As Boolean
            Get
                Dim LastCheck As String = Settings.sGet("LastUpdateCheck", "")
                Return LastCheck = "" OrElse _
                    Today.Subtract(Date.ParseExact(LastCheck, DateFormat, Globalization.CultureInfo.InvariantCulture)).TotalDays >= DaysBetweenChecks
            End Get
        End Property

        ''' <summary>
        ''' Reads the newest version from VersionLink. When it is newer than CurrentVersion,
        ''' raises NewVersionAvailable and, unless SuppressForm, shows the text of DetailsLink
        ''' with a button that downloads UpdateFile from the same site folder into SaveToFolder.
        ''' </summary>
        Public Sub CheckForUpdate(ByVal SuppressForm As Boolean, ByVal VersionLink As String, ByVal DetailsLink As String, ByVal UpdateFile As String, ByVal SaveToFolder As String, ByVal CurrentVersion As String, ByVal ProductName As String)
            RaiseEvent Status("Checking for updates...")
            Try
                Using Client As New System.Net.WebClient
                    Dim NewVersion As New Version(Client.DownloadString(VersionLink).Trim)
                    Settings.sSet("LastUpdateCheck", Today.ToString(DateFormat, Globalization.CultureInfo.InvariantCulture))
                    If NewVersion > New Version(CurrentVersion) Then
                        RaiseEvent NewVersionAvailable(ProductName & " " & NewVersion.ToString)
                        If Not SuppressForm Then
                            lblVersion.Text = ProductName & " " & NewVersion.ToString & " is available. This is version " & CurrentVersion & "."
                            txtDetails.Text = Client.DownloadString(DetailsLink)
                            UpdateLink = VersionLink.Substring(0, VersionLink.LastIndexOf("/"c) + 1) & UpdateFile
                            Me.UpdateFile = UpdateFile
                            Me.SaveToFolder = SaveToFolder
                            Show()
                            Activate()
                        End If
                    Else
                        RaiseEvent Status(ProductName & " " & CurrentVersion & " is up to date.")
                    End If
                End Using
            Catch ex As Exception
                Log.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())
                Log.WriteActionsToLog()
                RaiseEvent Status("The update check failed: " & ex.Message)
            End Try
            RaiseEvent Finished()
        End Sub

        Private Sub cmdDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDownload.Click
            RaiseEvent Status("Downloading " & UpdateFile & "...")
            Try
                Using Client As New System.Net.WebClient
                    Client.DownloadFile(UpdateLink, System.IO.Path.Combine(SaveToFolder, UpdateFile))
                End Using
                RaiseEvent Status(UpdateFile & " is downloaded and starts when you quit.")
                RaiseEvent InstallFile(SaveToFolder, UpdateFile)
                Hide()
            Catch ex As Exception
                Log.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())
                Log.WriteActionsToLog()
                RaiseEvent Status("The download failed: " & ex.Message)
            End Try
        End Sub

        Private Sub frmUpdater_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
            ' Only hidden, so that the next check can show it again.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Hide()
            End If
        End Sub

    End Class

End Namespace
