Namespace Lorbeto

    ''' <summary>
    ''' Web addresses: the maker's update site and the user's browser.
    ''' </summary>
    Public Class WWW

        ' Used when the settings name no UpdateSite.
        Private Const DefaultUpdateSite As String = "http://www.lorbeto.com/updates/"

        Private ReadOnly Settings As Settings
        Private ReadOnly Files As Files

        Public Sub New(ByVal Settings As Settings, ByVal Files As Files)
            Me.Settings = Settings
            Me.Files = Files
        End Sub

        ''' <summary>
        ''' The address of the file on the update site that holds the newest version of ProgName.
        ''' </summary>
        Public Function GenVersionLink(ByVal ProgName As String, ByVal Beta As Boolean) As String
            Return GenUpdateLink(ProgName, Beta, "Version.txt")
        End Function

        ''' <summary>
        ''' The address of the file on the update site that tells what the newest version brings.
        ''' </summary>
        Public Function GenDetailsLink(ByVal ProgName As String, ByVal Beta As Boolean) As String
            Return GenUpdateLink(ProgName, Beta, "Details.txt")
        End Function

        Private Function GenUpdateLink(ByVal ProgName As String, ByVal Beta As Boolean, ByVal FileEnd As String) As String
            Return Settings.sGet("UpdateSite", DefaultUpdateSite) & ProgName & If(Beta, "Beta", "") & FileEnd
        End Function

        ''' <summary>
        ''' Opens the address in the default browser.
        ''' </summary>
        Public Sub WebSiteVisit(ByVal URL As String)
            Files.RunFile(URL)
        End Sub

    End Class

End Namespace
