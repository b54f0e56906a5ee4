''' <summary>Page=DTASSESSMENTFULLUPFORM: the diet assessment follow-up print.</summary>
<Collection("site")>
Public Class FollowupTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(site As SiteFixture)
        Me.Site = site
    End Sub

    Private Function Print(ptNo As String, visitNo As String) As String
        ' Every follow-up print uses doctor D1 and an out-patient visit; pt_no and VisitNo choose
        ' which entries are printed.
        Return Site.PrintArea("Page=DTASSESSMENTFULLUPFORM&pt_no=" & ptNo & "&VisitNo=" & visitNo & "&DoCode=D1&VisitDate=01%2F12%2F2026&OPIP=OP")
    End Function

    <Fact>
    Public Sub PrintsLatestMeasuresAndEveryEntry()
        Dim html As String = Print("P1", "V1")
        For Each text As String In {"JOHN SMITH", "Dr. Asha Menon", "Height (cm)</td><td>171</td>", "Weight (kg)</td><td>76.5</td>",
                                    "BMI</td><td>26.2</td>", "Protein (g)</td><td>61</td>", "TEE (kcal)</td><td>1750</td>"}
            Assert.Contains(text, html)
        Next
        ' Collects each three-cell table row as date|prescription|intake, so the next assertion
        ' checks both the entries and their order.
        Dim rows As String() = Regex.Matches(html, "<tr>\s*<td[^>]*>([^<]*)</td>\s*<td[^>]*>([^<]*)</td>\s*<td[^>]*>([^<]*)</td>\s*</tr>").
            Select(Function(m) m.Groups(1).Value & "|" & m.Groups(2).Value & "|" & m.Groups(3).Value).ToArray()
        ' The entries come out oldest first, matching the query's ORDER BY on the serial number.
        Assert.Equal({"01/11/2026|Low fat diet|Poor intake", "15/11/2026|Soft diet|Fair intake", "01/12/2026|Diabetic diet|Good intake"}, rows)
    End Sub

    <Fact>
    Public Sub EmptyMeasureLeavesItsFieldBlank()
        Dim html As String = Print("P3", "V2")
        ' The TEE cell must be empty while the other measures of the same entry still print.
        Assert.Contains("TEE (kcal)</td><td></td>", html)
        Assert.Contains("Weight (kg)</td><td>55</td>", html)
        ' Intake text is HTML-encoded on the page, so < appears as &lt;.
        Assert.Contains(">Ate &lt;50% of tray</td>", html)
    End Sub

    <Fact>
    Public Sub WithoutEntriesPrintsAnEmptyTable()
        Dim html As String = Print("P1", "NONE")
        Assert.Contains("DIET ASSESSMENT FOLLOW-UP", html)
        ' With no entries, neither the column header row nor any data cell is written, though the
        ' title still is.
        Assert.DoesNotContain("Diet Prescribed", html)
        Assert.DoesNotContain("<td class='TableData'", html)
    End Sub
End Class
