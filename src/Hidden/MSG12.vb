Namespace Brirezo
''' <summary>
''' The hidden texts of the bill lookup (MSG1215: error caption, MSG1216: teller marker, MSG1217_n: the
''' test-mode sample bill's fields).
''' </summary>
Public Module MSG12
    ''' <summary>
    ''' Returns HiddenText.Token(1215), which is "T1215". Token runs the Integer id through CStr
    ''' before prefixing "T".
    ''' </summary>
    Public Function MSG1215() As String
        Return HiddenText.Token(1215)
    End Function
    Public Function MSG1216() As String
        Return HiddenText.Token(1216)
    End Function
    ''' <summary>
    ''' The suffixed ids go in as strings because "1217_2" is not an Integer. Token takes Object, so
    ''' MSG1217_2 yields "T1217_2", shaped like the numeric ids' results.
    ''' </summary>
    Public Function MSG1217_2() As String
        Return HiddenText.Token("1217_2")
    End Function
    Public Function MSG1217_3() As String
        Return HiddenText.Token("1217_3")
    End Function
    Public Function MSG1217_4() As String
        Return HiddenText.Token("1217_4")
    End Function
    Public Function MSG1217_11() As String
        Return HiddenText.Token("1217_11")
    End Function
    Public Function MSG1217_18() As String
        Return HiddenText.Token("1217_18")
    End Function
    ''' <summary>
    ''' Each id string repeats its function's suffix. The returned text is built from that string,
    ''' so a typo here changes the result.
    ''' </summary>
    Public Function MSG1217_23() As String
        Return HiddenText.Token("1217_23")
    End Function
    Public Function MSG1217_25() As String
        Return HiddenText.Token("1217_25")
    End Function
    Public Function MSG1217_27() As String
        Return HiddenText.Token("1217_27")
    End Function
    Public Function MSG1217_36() As String
        Return HiddenText.Token("1217_36")
    End Function
    Public Function MSG1217_39() As String
        Return HiddenText.Token("1217_39")
    End Function
    ''' <summary>
    ''' Returns "T1217_40".
    ''' </summary>
    Public Function MSG1217_40() As String
        Return HiddenText.Token("1217_40")
    End Function
End Module
End Namespace
