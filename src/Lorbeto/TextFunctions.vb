Namespace Lorbeto

    ''' <summary>
    ''' Text functions.
    ''' </summary>
    Public Class TextFunctions

        ''' <summary>
        ''' Wraps Text in one pair of double quotes without escaping any quotes inside it, so a"b
        ''' gives "a"b".
        ''' </summary>
        Public Function AddDoubleQuotes(ByVal Text As String) As String
            Return """" & Text & """"
        End Function

    End Class

End Namespace
