Namespace My.MyResources
''' <summary>
''' The ticket flow's named texts (seat summary, passenger titles, captions).
''' </summary>
Friend Module Resources
    Friend ReadOnly Property SesxMale As String = "مرد"
    Friend ReadOnly Property SexFemale As String = "زن"
    Friend ReadOnly Property Adult_ As String = "بزرگسال "
    Friend ReadOnly Property Child_ As String = " + کودک "
    Friend ReadOnly Property Infant_ As String = " + نوزاد "
    Friend ReadOnly Property Ticket_____ As String = " بلیط"
    Friend ReadOnly Property _____Ticket As String = " بلیط "
    Friend ReadOnly Property Origin As String = "مبدا: "
    Friend ReadOnly Property Destin As String = "مقصد: "
    Friend ReadOnly Property CCompany As String = "شرکت "
    Friend ReadOnly Property InputMelliCodeTitle As String = "کد ملی خود را وارد نمایید:"
    Friend ReadOnly Property Comma As String = "، "
    Friend ReadOnly Property SaatVorood As String = " ساعت ورود "
    ''' <summary>
    ''' The title before the passenger's name: index 0 for a man, 1 for a woman.
    ''' </summary>
    Friend ReadOnly Property MaleFemale As String() = {"آقای ", "خانم "}
    Friend ReadOnly Property CSeats As String = "شماره صندلی: "
    Friend ReadOnly Property LName_is_Null As String = "نام و نام خانوادگی را وارد نمایید"
    Friend ReadOnly Property MsgCaution As String = "توجه"
End Module
End Namespace
