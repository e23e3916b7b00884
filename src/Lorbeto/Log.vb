Namespace Lorbeto

    ''' <summary>
    ''' The program's log: lines are collected as actions and appended to the log file when
    ''' WriteActionsToLog is called.
    ''' </summary>
    Public Class Log

        Private LogFilename As String
        Private ReadOnly Actions As New List(Of String)

        Public Sub OverrideLogFilename(ByVal FileName As String)
            LogFilename = FileName
        End Sub

        Public ReadOnly Property CurrentLogFilename() As String
            Get
                Return LogFilename
            End Get
        End Property

        ''' <summary>
        ''' Adds a time-stamped line; WriteNow writes it and all pending lines to the log file at once.
        ''' </summary>
        Public Sub LogEvent(ByVal Text As String, Optional ByVal WriteNow As Boolean = False)
            AddAction(Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Text)
            If WriteNow Then WriteActionsToLog()
        End Sub

        Public Sub AddAction(ByVal Text As String)
            Actions.Add(Text)
        End Sub

        Public Sub AddAction(ByVal ex As Exception, ByVal Method As System.Reflection.MethodBase)
            AddAction("Error in " & Method.DeclaringType.Name & "." & Method.Name & ": " & ex.Message)
        End Sub

        Public Sub AddAction(ByVal Err As ErrObject, ByVal Method As System.Reflection.MethodBase)
            AddAction("Error " & Err.Number & " in " & Method.DeclaringType.Name & "." & Method.Name & ": " & Err.Description)
        End Sub

        Public Sub WriteActionsToLog()
            System.IO.File.AppendAllLines(LogFilename, Actions)
            Actions.Clear()
        End Sub

        ''' <summary>
        ''' Logs the error at once and tells the user.
        ''' </summary>
        Public Sub ShowMinorError(ByVal ex As Exception, ByVal Method As System.Reflection.MethodBase)
            AddAction(ex, Method)
            WriteActionsToLog()
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Sub

    End Class

End Namespace
