Namespace Brirezo
''' <summary>
''' The markers of the zone print template that PrintPecSysavio fills.
''' </summary>
Public Class KeyWord
    ''' <summary>
    ''' Each marker keeps its braces, so a text replace matches only the whole token and not a bare
    ''' word such as Date elsewhere in the template.
    ''' </summary>
    Public Const [Date] As String = "{Date}"
    Public Const Department As String = "{Department}"
    Public Const CardNumber As String = "{CardNumber}"
    Public Const RRN As String = "{RRN}"
    Public Const Tariff As String = "{Tariff}"
    Public Const FreeRate As String = "{FreeRate}"
    Public Const TotalRate As String = "{TotalRate}"
    ''' <summary>
    ''' Of the three image markers, ProjectSetting supplies files for SignImage and CheckImage only.
    ''' </summary>
    Public Const SignImage As String = "{SignImage}"
    Public Const StampImage As String = "{StampImage}"
    Public Const CheckImage As String = "{CheckImage}"
End Class
End Namespace
