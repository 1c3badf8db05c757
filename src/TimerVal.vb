' Shared numeric timer values, some defined as copies of others so related timers start with the
' same number.
Imports System.Windows.Threading

Namespace Brirezo
Public Class TimerVal

    Public Shared ResetButtImage = 1
    Public Shared FirstHint = 4
    Public Shared SecondHint = 8

    Public Shared NumberComplete = 2
    Public Shared PhoneRemove = 12
    Public Shared PayBillRemove = 20
    Public Shared RecipeRemove = 7
    ''' <summary>
    ''' AcceptPrice takes PayBillRemove's value once, when the type initializes, so later changes to
    ''' PayBillRemove leave it unchanged.
    ''' </summary>
    Public Shared AcceptPrice = PayBillRemove
    Public Shared SelectItem = 10

    ''' <summary>
    ''' These also copy RecipeRemove or SelectItem once at initialization, which runs in declaration
    ''' order, so the source fields must stay declared above.
    ''' </summary>
    Public Shared SelectDateRemove = TimerVal.RecipeRemove
    Public Shared SelectTravelRemove = TimerVal.SelectItem
    Public Shared SelectTerminalRemove = TimerVal.RecipeRemove
    Public Shared PassengerNumberRemove = TimerVal.RecipeRemove
    Public Shared ReadBarcode = TimerVal.SelectItem

 
End Class
End Namespace
