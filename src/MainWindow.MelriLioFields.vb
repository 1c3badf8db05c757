Namespace Brirezo
Partial Public Class MainWindow
#Region "MelriLioi"
    ''' <summary>
    ''' Private fields, visible to every partial declaration of MainWindow, not outside the class.
    ''' </summary>
    Private _TPTravel As TravelModule.Travel
    Private TPPatient As MelriLioModule.Patient
    Private TPTravelCondition As TravelModule.TravelCondition


#End Region


End Class
End Namespace
