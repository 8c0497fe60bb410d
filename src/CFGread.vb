''' <summary>
''' Reads the script's cfg file, written as Key=Value lines.
''' </summary>
Public Module CFGread

    ''' <summary>
    ''' The value of the first line whose key is the given one, or Nothing when no line has it.
    ''' </summary>
    Public Function ReadCfgValue(ByVal key As String, ByVal path As String) As String
        For Each line As String In IO.File.ReadAllLines(path)
            Dim parts As String() = line.Split(New Char() {"="c}, 2)
            If parts.Length = 2 AndAlso parts(0).Trim() = key Then Return parts(1).Trim()
        Next
        Return Nothing
    End Function

End Module
