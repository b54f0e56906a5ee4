''' <summary>Page=DTGLOBALASSESSMENT: the subjective global assessment print.</summary>
<Collection("site")>
Public Class GlobalAssessmentTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(site As SiteFixture)
        Me.Site = site
    End Sub

    Private Function Print(visitNo As String, Optional opip As String = "OP") As String
        ' OPIP defaults to OP. VisitNo alone selects which assessment of patient P1 by doctor D1
        ' is printed.
        Return Site.PrintArea("Page=DTGLOBALASSESSMENT&pt_no=P1&VisitNo=" & visitNo & "&DoCode=D1&VisitDate=01%2F12%2F2026&OPIP=" & opip)
    End Function

    Private Shared Function Marked(html As String) As String
        ' Lists the ids of the status markers drawn with class 'circle', space-separated and in
        ' page order; a print with nothing marked gives "".
        Return String.Join(" ", Regex.Matches(html, "id='(stat\d)' class='circle'").Select(Function(m) m.Groups(1).Value))
    End Function

    <Fact>
    Public Sub PrintsPatientDoctorAnswersScoreAndStatus()
        Dim html As String = Print("V1")
        For Each text As String In {"Green Valley Hospital", "12 Park Road, Springfield", "<td>P1</td>", "JOHN SMITH", "46Y / Male",
                                    "12/05/1980", "Dr. Asha Menon", "Dietetics", "MSc Nutrition", "asha@hospital.test", "9876543210",
                                    "0441234567", "12 Main Street Springfield", "Visit Date</td><td>01/12/2026", "by Tester",
                                    "Weight loss 5-15%", "Intake poor/suboptimal intake", "None or Intermittent symptoms", "No Dysfunction",
                                    "Moderate Stress / Age >75 years", "None /Little Loss", "None /Little</td>", "TOTAL SCORE</b></td><td>10</td>",
                                    "id='imgbottomClose'".Replace("'", """")}
            Assert.Contains(text, html)
        Next
        ' A total of 10 marks only stat2, and the other two status markers stay circlewhite.
        Assert.Equal("stat2", Marked(html))
        Assert.Equal(2, Regex.Matches(html, "class='circlewhite'").Count)
    End Sub

    <Fact>
    Public Sub StatusFollowsTheScoreBands()
        ' Each entry gives the visit number, the expected total and the expected marked status: 0
        ' marks none, 7 marks stat1, 8 and 14 mark stat2, 15 marks stat3. Testing the values on
        ' each side of 7/8 and 14/15 pins the band boundaries.
        For Each band As String() In {({"B0", "0", ""}), ({"B7", "7", "stat1"}), ({"B8", "8", "stat2"}), ({"B14", "14", "stat2"}), ({"B15", "15", "stat3"})}
            Dim html As String = Print(band(0))
            Assert.Contains("TOTAL SCORE</b></td><td>" & band(1) & "</td>", html)
            Assert.Equal(band(2), Marked(html))
        Next
    End Sub

    <Fact>
    Public Sub AdmissionPrintsAdmissionDate()
        ' Only the IP print shows an admission date; the OP print of V1 has no such label at all.
        Assert.Contains("Admission Date</td><td>01/12/2026", Print("IP2", "IP"))
        Assert.DoesNotContain("Admission Date", Print("V1"))
    End Sub

    <Fact>
    Public Sub WithoutAssessmentPrintsTheTemplateWithoutDetailsOrStatus()
        Dim html As String = Print("NONE")
        Assert.Contains("SUBJECTIVE GLOBAL ASSESSMENT", html)
        Assert.DoesNotContain("MEDICAL HISTORY", html)
        Assert.Equal("", Marked(html))
        ' With no assessment the total still prints, as 0, but no status marker is drawn.
        Assert.Contains("TOTAL SCORE</b></td><td>0</td>", html)
    End Sub
End Class
