Namespace Lorbeto

    ''' <summary>
    ''' Facts about the running program.
    ''' </summary>
    Public Module App

        ''' <summary>
        ''' The file name of the program's exe.
        ''' </summary>
        Public ReadOnly Property ExeName() As String
            Get
                Return System.IO.Path.GetFileName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            End Get
        End Property

    End Module

End Namespace
