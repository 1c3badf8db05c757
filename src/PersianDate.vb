' Declares a public class in the Brirezo namespace that has no members.
Namespace Brirezo
Public Class PersianDate
End Class
End Namespace
