Namespace Lorbeto

    ''' <summary>
    ''' The program's settings, kept as key=value lines in a text file.
    ''' </summary>
    Public Class Settings

        Private ReadOnly Values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' The full path of the settings file FileName in a Lorbeto folder of the user's
        ''' application data, which is created when it is missing.
        ''' </summary>
        Public Function AutoSettingsFile(ByVal FileName As String) As String
            Dim Folder As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Lorbeto")
            System.IO.Directory.CreateDirectory(Folder)
            Return System.IO.Path.Combine(Folder, FileName)
        End Function

        ''' <summary>
        ''' Reads the settings from FileName; when it is missing, every setting keeps its default.
        ''' </summary>
        Public Sub LoadSettings(ByVal FileName As String)
            Values.Clear()
            If Not System.IO.File.Exists(FileName) Then Exit Sub
            For Each Line As String In System.IO.File.ReadAllLines(FileName)
                Dim i As Integer = Line.IndexOf("="c)
                If i > 0 Then Values(Line.Substring(0, i)) = Line.Substring(i + 1)
            Next
        End Sub

        Public Sub SaveSettings(ByVal FileName As String)
            Dim Lines As New List(Of String)
            For Each Setting As KeyValuePair(Of String, String) In Values
                Lines.Add(Setting.Key & "=" & Setting.Value)
            Next
            System.IO.File.WriteAllLines(FileName, Lines)
        End Sub

        Public Function sGet(ByVal Key As String, ByVal DefaultValue As String) As String
            Dim Value As String = Nothing
            If Values.TryGetValue(Key, Value) Then Return Value
            Return DefaultValue
        End Function

        Public Sub sSet(ByVal Key As String, ByVal Value As String)
            Values(Key) = Value
        End Sub

    End Class

End Namespace
