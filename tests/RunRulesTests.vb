Imports System.ComponentModel

''' <summary>The rules that the run jobs rest on: section order, settling and the 8508's command.</summary>
Public Class RunRulesTests
    ''' <summary>
    ''' Builds a section with one test point whose single function names the given standard, so each
    ''' section asks for exactly that one standard.
    ''' </summary>
    Private Shared Function SectionUsing(name As String, standard As String) As Form1.Section
        Dim functions As New List(Of Form1.StdFunc) From {New Form1.StdFunc(standard, "V", "", "", 1, 0, 0)}
        Return New Form1.Section(name, New List(Of Form1.TestPoint) From {New Form1.TestPoint("TP", False, True, functions)}, "Bench")
    End Function

    <Fact>
    Public Sub GetNextSectionTakesTheFirstSectionThatCanStart()
        OnForm(Sub(form, folder)
                   Dim calibrator As Form1.Section = SectionUsing("Cal", "Fluke 5520")
                   Dim other As New Form1.ThreadData(New BackgroundWorker, "Other")
                   ' With one section and a fresh thread named "Other", index 0 is handed out.
                   Assert.Equal(0, CallPrivate(form, "GetNextSection", New Form1.bkgData(New List(Of Form1.Section) From {calibrator}), other))

                   Dim run As New Form1.bkgData(New List(Of Form1.Section) From {calibrator, SectionUsing("Wait", "Wait"), SectionUsing("Meter", "Fluke 8508")})
                   Dim mine As New Form1.ThreadData(New BackgroundWorker, "Mine")
                   ' In a new run, thread "Mine" is given index 1 rather than the calibrator at
                   ' index 0, which shares the 5520 standard that "Other" was just handed.
                   Assert.Equal(1, CallPrivate(form, "GetNextSection", run, mine))
                   run.finishedSections(1) = True
                   Assert.Equal(2, CallPrivate(form, "GetNextSection", run, mine))
                   ' After moving on to section 2, "Mine" lists only the 8508, so the "Wait"
                   ' standard from section 1 is no longer registered.
                   Assert.Equal({"Fluke 8508"}, mine.myRegisteredStds)
                   run.finishedSections(2) = True
                   ' -1 means unfinished sections remain but none can start for this thread; -2
                   ' (next check) means every section is finished.
                   Assert.Equal(-1, CallPrivate(form, "GetNextSection", run, mine))
                   run.finishedSections(0) = True
                   Assert.Equal(-2, CallPrivate(form, "GetNextSection", run, mine))
               End Sub)
    End Sub

    <Fact>
    Public Sub HasSettledOnSteadyAndOnDriftingReadings()
        OnForm(Sub(form, folder)
                   ' collectedData is a non-public nested type, so it is created by reflection and
                   ' used late-bound through Object.
                   Dim readings As Object = Activator.CreateInstance(GetType(Form1).GetNestedType("collectedData", Reflection.BindingFlags.NonPublic))
                   ' Fourteen samples 100 ms apart: Meter holds 1.5, while Drift climbs 0.5 per
                   ' sample (0 to 6.5).
                   For i As Integer = 0 To 13
                       readings.valNames.Add("S:TP:Meter*0") : readings.myVals.Add(1.5) : readings.timeInMil.Add(i * 100L)
                       readings.valNames.Add("S:TP:Drift*0") : readings.myVals.Add(i * 0.5) : readings.timeInMil.Add(i * 100L)
                       ' Three steady samples spanning 200 ms are not yet enough to count as
                       ' settled.
                       If i = 2 Then Assert.False(CallPrivate(form, "HasSettled", readings, "S:TP:Meter*0", 0D))
                       If i = 7 Then Assert.False(CallPrivate(form, "HasSettled", readings, "S:TP:Drift*0", 0D))
                   Next
                   ' Fourteen steady samples spanning 1300 ms do count as settled.
                   Assert.True(CallPrivate(form, "HasSettled", readings, "S:TP:Meter*0", 0D))
               End Sub)
    End Sub

    <Fact>
    Public Sub Fluke8508SendsOhmsWithoutTheNormalOhmsMarker()
        OnForm(Sub(form, folder)
                   Dim normal As New Form1.StdFunc("Fluke 8508", "Ohm", "", ",NormalOhms", 100, 0, 0)
                   Dim meter As New Fluke8508(1)
                   meter.ExecuteSFCommand(normal)
                   meter.ExecuteSFCommand(normal)
                   meter.ExecuteSFCommand(New Form1.StdFunc("Fluke 8508", "Ohm", "", "NormalOhms,FAST_OFF", 100, 0, 0))
                   meter.ExecuteSFCommand(New Form1.StdFunc("Fluke 8508", "kOhm", "", ",RESL8", 10, 0, 0))
                   ' ",NormalOhms" is stripped wherever it sits, a repeat send gives the same
                   ' text, and kOhm 10 goes out as TRUE_OHMS 10000.
                   Assert.Equal({"OHMS 100", "OHMS 100", "OHMS 100,FAST_OFF", "TRUE_OHMS 10000,RESL8"}, Sent(folder, "GPIB0-1"))
                   ' Stripping the marker leaves the function's own altCommand unchanged.
                   Assert.Equal(",NormalOhms", normal.altCommand)
               End Sub)
    End Sub
End Class
