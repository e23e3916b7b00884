Namespace Lorbeto

    ''' <summary>
    ''' File and folder functions.
    ''' </summary>
    Public Class Files

        Public Function PathOnly(ByVal FileName As String) As String
            Return System.IO.Path.GetDirectoryName(FileName)
        End Function

        Public Function FileExists(ByVal FileName As String) As Boolean
            Return System.IO.File.Exists(FileName)
        End Function

        Public Function FolderExists(ByVal Folder As String) As Boolean
            Return System.IO.Directory.Exists(Folder)
        End Function

        ''' <summary>
        ''' Reads the whole file into Text; a missing file leaves Text as it is.
        ''' </summary>
        Public Sub LoadTextFile(ByVal FileName As String, ByRef Text As String)
            If FileExists(FileName) Then Text = System.IO.File.ReadAllText(FileName)
        End Sub

        ''' <summary>
        ''' Writes Text as ASCII, creating the file or overwriting it.
        ''' </summary>
        Public Sub WriteAsciiForced(ByVal FileName As String, ByVal Text As String)
            System.IO.File.WriteAllText(FileName, Text, System.Text.Encoding.ASCII)
        End Sub

        ''' <summary>
        ''' Starts a program, or opens a document or web address with the program the system has
        ''' for it. Mono's shell start opens no documents or addresses, so there they go to xdg-open.
        ''' </summary>
        Public Sub RunFile(ByVal FileName As String)
            Try
                Process.Start(FileName)
            Catch ex As System.ComponentModel.Win32Exception When Environment.OSVersion.Platform = PlatformID.Unix
                Process.Start("xdg-open", """" & FileName & """")
            End Try
        End Sub

    End Class

End Namespace
