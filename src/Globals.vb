''' <summary>
''' The program's files and the maker's helper objects that the forms share.
''' </summary>
Module Globals

    Public SETTINGS_FILE As String
    Public DATAPATH As String
    Public TASKFILE As String

    Public cSettings As New Lorbeto.Settings
    Public cLog As New Lorbeto.Log
    Public cFile As New Lorbeto.Files
    Public cText As New Lorbeto.TextFunctions
    Public cWWW As New Lorbeto.WWW(cSettings, cFile)

End Module
