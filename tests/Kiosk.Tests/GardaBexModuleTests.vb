Imports System.IO

''' <summary>GardaBexModule's jobs against the GardaBex stand-in, with the access code that Authentication reads.</summary>
<Collection("server")>
Public Class GardaBexModuleTests
    ''' <summary>
    ''' xUnit creates a new instance of the test class for each test. So every test gets a fresh
    ''' module, and the constructor runs again before it.
    ''' </summary>
    Private ReadOnly MS As New GardaBexModule

    ''' <summary>
    ''' Writes the access code into the base directory before Authentication runs. The file stays on
    ''' disk, and one test deletes it, so writing it again here gives each following test a valid
    ''' code.
    ''' </summary>
    Public Sub New()
        File.WriteAllText(AppDomain.CurrentDomain.BaseDirectory & "AccessCode", "GB-ACCESS-7731")
        MS.Authentication()
    End Sub

    <Fact>
    Public Sub SpecialitiesAreListedForTheAccessCodeOfAuthentication()
        Dim list = MS.GetSpecialities()
        Assert.Equal({"Cardiology", "Radiology"}, list.Select(Function(p) p.Topic))
        Assert.Equal(5, list(1).ScheduleCount)
    End Sub

    <Fact>
    Public Sub WithoutTheAccessCodeFileTheServerRefuses()
        ' After the file is deleted, Authentication runs again with no code, and the listing must
        ' come back as a single error entry. The constructor of the next test restores the file.
        File.Delete(AppDomain.CurrentDomain.BaseDirectory & "AccessCode")
        MS.Authentication()
        Assert.Equal("شما مجاز نیستید", MS.GetSpecialities().Single().Error)
    End Sub

    <Fact>
    Public Sub ClinicsComeFromParaCodes()
        Dim path = AppDomain.CurrentDomain.BaseDirectory & "ParaCodes.dat"
        ' The file holds one clinic per line as a code, a tab and a name. The blank line between
        ' the two entries produces no clinic, so only IDs 1 and 2 are expected.
        File.WriteAllText(path, "1" & vbTab & "Cardiology" & vbCrLf & vbCrLf & "2" & vbTab & "Radiology")
        Assert.Equal({1, 2}, MS.CashLessListFullParaclini().Select(Function(p) p.ID))
        ' "3 Lab" uses a space instead of the tab, so the line is not read as a clinic and the
        ' result is a single entry carrying an error.
        File.WriteAllText(path, "3 Lab")
        Assert.NotNull(MS.CashLessListFullParaclini().Single().Error)
        ' With the file gone, a different error text is expected. Deleting the file also keeps it
        ' from reaching other tests.
        File.Delete(path)
        Assert.Equal("Invalid Por-Hazine Data!", MS.CashLessListFullParaclini().Single().Error)
    End Sub

    <Fact>
    Public Sub DoctorsOfAParaclinic()
        Dim doctors = MS.GetDoctorList(1)
        Assert.Equal({"101", "102"}, doctors.Select(Function(d) d.Code))
        Assert.Equal("Karimi", doctors(0).LastName)
        Assert.Equal(2, doctors(0).ScheduleCount)
    End Sub

    <Fact>
    Public Sub DayListOfTheClinicArrivesThroughItsEvent()
        ' The search condition is left empty. The clinic is given only through this shared
        ' setting, which stays set for later code reading it.
        GlobalParameters.DefaultClinicCode = {"1"}
        Dim got As MelriLioModule.Patient() = Nothing
        AddHandler MS.PatientsDataRecieved, Sub(p) got = p
        MS.GetStreamForDoctor(New MelriLioModule.SearchCondition)
        Assert.Equal({"Ali", "Sara"}, got.Select(Function(p) p.FirstName))
        Assert.Equal({"1001", "1002"}, got.Select(Function(p) p.ReceptionCode))
    End Sub

    <Fact>
    Public Sub ReadPatientPricesTheVisitByScheduleAndInsurance()
        Dim got As MelriLioModule.Patient = Nothing
        AddHandler MS.PatientDataRecieved, Sub(p) got = p
        MS.ReadPatient(New MelriLioModule.Patient With {.MelliCode = "0012345678", .DoctorCode = "101"})
        Assert.Null(got.Error)
        Assert.Equal({"555", "7", "Ali"}, {got.ScheduleCode, got.InsuranceCode, got.FirstName})
        ' Worked prices: a free rate of 100000 minus an insurance share of 70000 leaves 30000 for
        ' the patient, and Amount equals that same 30000.
        Assert.Equal({100000L, 70000L, 30000L, 30000L}, {got.FreeRate, got.InsuranceRate, got.ENDRate, got.Amount})

        ' Doctor 102 has no schedule for this patient, and national code 0099999999 has no main
        ' insurance. Each case is reported through Error on the same event.
        MS.ReadPatient(New MelriLioModule.Patient With {.MelliCode = "0012345678", .DoctorCode = "102"})
        Assert.Equal("کد زمانبندی برای دکتر انتخابی موجود نیست", got.Error)
        MS.ReadPatient(New MelriLioModule.Patient With {.MelliCode = "0099999999", .DoctorCode = "101"})
        Assert.Equal("بیمه اصلی برای کد ملی مورد نظر یافت نشد", got.Error)
    End Sub

    <Fact>
    Public Sub ReceptionRegistersTheVisitAndTellsMainWindow()
        Dim got As New List(Of MelriLioModule.Patient)
        AddHandler MS.PatientReceptionSend, Sub(p) got.Add(p)
        ' The same reception is sent twice. Two distinct codes of 5001 or more show that each call
        ' registers a new visit rather than reusing the first.
        For i = 1 To 2
            MS.PatientReception(New MelriLioModule.Patient With {.MelliCode = "0012345678", .InsuranceCode = "7", .ScheduleCode = "555", .Raise = True})
        Next
        Assert.Equal(2, got.Select(Function(p) p.ReceptionCode).Where(Function(c) CInt(c) >= 5001).Distinct().Count())
    End Sub
End Class
