' Declares private delegate signatures and a numbered step enumeration for the main window's
' partial class, with no logic of its own.
Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window

    Private Delegate Sub UpdateViewDelegate()

    ''' <summary>
    ''' Nineteen steps, each valued at its own number, so casts to and from Integer are direct.
    ''' </summary>
    Private Enum ViewStep As Integer
        Step0 = 0
        Step1 = 1
        Step2 = 2
        Step3 = 3
        Step4 = 4
        Step5 = 5
        Step6 = 6
        Step7 = 7
        Step8 = 8
        Step9 = 9
        Step10 = 10
        Step11 = 11
        Step12 = 12
        Step13 = 13
        Step14 = 14
        Step15 = 15
        Step16 = 16
        Step17 = 17
        Step18 = 18
    End Enum

    ''' <summary>
    ''' Types sharing a parameter type remain distinct and cannot be assigned to one another.
    ''' </summary>
    Private Delegate Sub TravelDataDelegate(_Travel As TravelModule.Travel)
    Private Delegate Sub PatientDelegate(_Patient As MelriLioModule.Patient)
    Private Delegate Sub PatientsDelegate(_Patient As MelriLioModule.Patient())
    Private Delegate Sub PatientDataDelegate(_Patient As MelriLioModule.Patient)
    Private Delegate Sub Speak(_NullCount As Integer)
    Private Delegate Sub BoughtDelegate(_Travel As TravelModule.Travel)
    Private Delegate Sub CancelDelegate(_Travel As TravelModule.Travel)

End Class
End Namespace
