Public Module HelperFunc

    ''' <summary>
    ''' Shows ten digits as 801-555-1234 and leaves any other text as it is.
    ''' </summary>
    Public Function FormatPhone(ByVal szPhone As String) As String
        Return Text.RegularExpressions.Regex.Replace(szPhone, "^([0-9]{3})([0-9]{3})([0-9]{4})$", "$1-$2-$3")
    End Function

    ''' <summary>
    ''' Keeps only the digits.
    ''' </summary>
    Public Function UnformatPhone(ByVal szPhone As String) As String
        Return Text.RegularExpressions.Regex.Replace(szPhone, "[^0-9]", "")
    End Function

End Module
