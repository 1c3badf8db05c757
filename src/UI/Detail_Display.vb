Namespace Brirezo
''' <summary>
''' The trip list's display state: LastClick is True when the list's only trip (Ixmemex, ChapAli) was picked
''' without a tap, False when the traveller picks one. The page's own LastClick stays for its one approval.
''' </summary>
Public Module Detail_Display
    Public LastClick As Boolean
End Module
End Namespace
