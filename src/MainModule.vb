Namespace Brirezo
''' <summary>
''' The input screens' rules for amounts and digits, and the passenger tabs' ordinal words.
''' </summary>
Public Module MainModule
    ''' <summary>The amount typed, as a whole positive number of Rials; 0 when it isn't one.</summary>
    Public Function CheckMoney(text As String) As Integer
        Dim amount As Integer
        If Integer.TryParse(text, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, amount) AndAlso amount > 0 Then Return amount
        Return 0
    End Function

    ''' <summary>Whether the text is made of digits only (a national code, a phone number).</summary>
    Public Function IsNumber(text As String) As Boolean
        Return text <> "" AndAlso text.All(Function(c) c >= "0"c AndAlso c <= "9"c)
    End Function

    ''' <summary>The ordinal words that label the passenger tabs: first to ninth.</summary>
    Public ReadOnly Places As String() = {"اول", "دوم", "سوم", "چهارم", "پنجم", "ششم", "هفتم", "هشتم", "نهم"}
End Module
End Namespace
