' Data types for a seat-booking flow, nested in a partial class. A TravelCondition holds a search:
' route, a date in two calendars and passenger counts. A Travel holds one departure with its seat
' map, the chosen seats, the payment response and the order details. Each Seat holds one seat's
' ticket and passenger data, and Terminal and Company describe endpoints and carriers. All are
' structures, so assigning one copies its fields, but array fields such as Seats still point to
' the same array after the copy.
Namespace Brirezo

    Partial Public Class TravelModule

        ''' <summary>
        ''' A new Seat is zero-initialised, so its Gender defaults to Male, the member with value 0.
        ''' </summary>
        Public Enum Gender
            Male
            Female
        End Enum
        ''' <summary>
        ''' The members have explicit values 1, 4 and 25 with gaps between them. A default Seat's
        ''' Age is 0, which matches no member, and casting an integer such as 2 gives an unnamed
        ''' value.
        ''' </summary>
        Public Enum Age
            Infant = 1
            Child = 4
            Adult = 25
        End Enum
        Public Enum ReserveType
            Non
            SMS
            Internet
        End Enum
        ''' <summary>
        ''' The names match ReserveType's, but the numbers differ. Converting by value turns
        ''' ReserveType.SMS (1) into OrderChanel.Internet (1).
        ''' </summary>
        Public Enum OrderChanel
            Kiosk
            Internet
            SMS
        End Enum

        ''' <summary>
        ''' A default Seat has Status Free (0), null strings and a Cost of 0.
        ''' </summary>
        Public Structure Seat
            Public ImaIndex As Integer
            Public TicketID As Long
            Public TicketNo As String
            Public SeatNo As String
            Public [Class] As Char
            Public Status As SeatStatus
            Public X As UInt16
            Public Y As UInt16

            Public Gender As Gender
            Public Age As Age

            Public Cost As Long

            Public FirstName As String
            Public LastName As String
            Public MelliCode As String
            Public Title As String
            Public ExportGate As String
            Public DownDes As String
            Public QR As String

            Public Number As String
            Public AgeTypeName As String
            Public ShipTypeName As String
            Public PersonTypeName As String
            Public PathName As String
            Public Sex As String

            Public PassengerTypeID As Integer
            ''' <summary>
            ''' Each structure here carries an Error string of its own, so it can hold a failure
            ''' message in place of data.
            ''' </summary>
            Public [Error] As String
        End Structure

        Public Enum SeatStatus
            Free
            Sold
        End Enum

        Public Structure Travel

            Public LineCoCode As String
            Public LineCoName As String
            Public MoveCode As String
            Public MoveTime As Date
            Public CoToken As String
            Public OriginCode As String
            Public OriginName As String
            Public DestinCode As String
            Public DestinName As String
            Public FinalCode As String
            Public FinalName As String
            Public Capacity As UInt16
            Public Count As UInt16
            Public Time_Arrive As Date
            Public [Type] As String
            Public TypeE As String
            Public Price As UInt32
            Public DisAmount As UInt32
            Public DisPer As UInt16
            Public DisDes As String
            Public TravelCondition As TravelCondition
            Public Mobile As String
            Public PNR As String
            Public TPrice As Integer
            Public Email As String
            Public FullName As String
            Public MoveDate As String
            Public TicketNo As String
            Public SaleNo As String
            Public MelliCode As String
            Public IssueDate As String
            Public IssueTime As String
            Public RidingPlace As String
            Public GetoffPlace As String

            Public Description As String
            Public SeatClass As String
            Public Gender As String
            Public DayofWeek As String
            Public CodeName As String
            Public Voucher As String
            ''' <summary>
            ''' Arrays are reference types, so copies of a Travel share these arrays. Changing an
            ''' element through one copy shows through the other.
            ''' </summary>
            Public Seats As Seat()
            Public Floor As UInt16
            Public Col As UInt16
            Public Row As UInt16
            Public Space As UInt16

            ''' <summary>
            ''' This is a separate array from Seats, so a seat held in both is two independent
            ''' copies.
            ''' </summary>
            Public SelectedSeats As Seat()
            Public [Error] As String
            ''' <summary>
            ''' The default status is Cancel, the member with value 0.
            ''' </summary>
            Public Status As TicketStatuse

            ''' <summary>
            ''' The payment result is stored in the POS type itself rather than copied into the
            ''' fields of this structure.
            ''' </summary>
            Public PaymentData As Brirezo.POS.POS.POSResponseData
            Public VerifyID As String

            Public PathID As Integer
            Public ReserveNo As String
            Public ReserveType As ReserveType
            Public PrintNo As Integer
            Public OrderChanel As OrderChanel

        End Structure

        ''' <summary>
        ''' The date is kept twice, as Year/Month/Day and as the _En fields, and nothing in this
        ''' structure keeps the two in step.
        ''' </summary>
        Public Structure TravelCondition

            Public Origin As String
            Public Destin As String
            Public OriginName As String
            Public DestinName As String
            Public Year As Integer
            Public Month As UInt16
            Public Day As UInt16
            Public Year_En As Integer
            Public Month_En As UInt16
            Public Day_En As UInt16
            Public DayofWeek As UInt16
            ''' <summary>
            ''' These are head counts per passenger type, not Age enum values.
            ''' </summary>
            Public Adult As UInt16
            Public Child As UInt16
            Public Infant As UInt16
            Public [Error] As String

            Public PathID As Integer

        End Structure

        Public Enum TicketStatuse
            Cancel
            Buy
        End Enum

        Public Structure Passenger

            Public SeatNo As String
            Public TicketNo As String
            Public MelliCode As String
            Public FirstName As String
            Public LastName As String

        End Structure

        Public Structure Terminal

            Public Abb As String
            Public CityName_Fa As String
            Public CityName_En As String
            Public CityCode As Integer
            Public CountryCode As Integer
            Public PathID As Integer
            Public [Error] As String

            ''' <summary>The id that the terminal page names a terminal's tile by: the abbreviation for Nira, else the city code.</summary>
            Public ReadOnly Property TerminalId As String
                Get
                    ' This reads Setting.Business every time it is called, so the same Terminal
                    ' returns a different id if that setting changes. When the city code is used,
                    ' a default Terminal gives "0".
                    Return If(Setting.Business = eBusiness.Nira, Abb, CStr(CityCode))
                End Get
            End Property
        End Structure

        Public Structure Company

            Public Token As String
            Public Name As String
            Public GroupID As String
            Public OriginCity As String
            Public [Error] As String
        End Structure

    End Class

End Namespace
