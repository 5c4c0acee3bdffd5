Module modGeneral

    ''' <summary>
    ''' The text of a database or grid value, or sDefault for Nothing and DBNull.
    ''' </summary>
    Public Function NullToString(ByVal oValue As Object, Optional ByVal sDefault As String = "") As String
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return sDefault
        Return oValue.ToString()
    End Function

    ''' <summary>
    ''' A database or grid value as an Integer, or iDefault for Nothing and DBNull.
    ''' </summary>
    Public Function NullToInteger(ByVal oValue As Object, Optional ByVal iDefault As Integer = 0) As Integer
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return iDefault
        Return CInt(oValue)
    End Function

End Module
