Imports System.IO

''' <summary>Page=DTASSESSMENTSUMMARY: the diet assessment summary of an admission.</summary>
<Collection("site")>
Public Class SummaryTests
    ''' <summary>
    ''' Fixture shared by every test in the "site" collection; it prints pages and exposes the
    ''' site's root folder.
    ''' </summary>
    Private ReadOnly Site As SiteFixture

    Public Sub New(site As SiteFixture)
        Me.Site = site
    End Sub

    ''' <summary>
    ''' Patient P2, doctor D2 and the IP mode are fixed, so only the admission number changes
    ''' between tests.
    ''' </summary>
    Private Function Print(ipNo As String) As String
        Return Site.PrintArea("Page=DTASSESSMENTSUMMARY&pt_no=P2&VisitIPNo=" & ipNo & "&DoCode=D2&OPIP=IP")
    End Function

    ''' <summary>The diet table's rows, each as its cells' text joined by "|".</summary>
    Private Shared Function DietRows(html As String) As String()
        ' The lazy match stops at the first closing table tag. If tblDiet is absent, Value is
        ' empty and no rows come back.
        Dim table As String = Regex.Match(html, "<table id='tblDiet'[\s\S]*?</table>").Value
        ' Each DataRow becomes its cells' text with inner tags and &nbsp; removed. For example, a
        ' date row with cells "02/12/2026" and an empty cell gives "02/12/2026|".
        Return Regex.Matches(table, "<tr class='DataRow'>([\s\S]*?)</tr>").
            Select(Function(row) String.Join("|", Regex.Matches(row.Groups(1).Value, "<td[^>]*>([\s\S]*?)</td>").
                Select(Function(cell) Regex.Replace(cell.Groups(1).Value, "<[^>]+>|&nbsp;", "").Trim()))).ToArray()
    End Function

    <Fact>
    Public Sub PrintsBookingsByDateGroupAndItemWithDoctor()
        Dim html As String = Print("IP1")
        Dim rows As String() = DietRows(html)
        ' Rows go in order: a date row, then a diet-group row, then that group's item rows.
        Assert.Equal("02/12/2026|", rows(0))
        Assert.Equal("||Soft Diet", rows(1))
        Assert.Equal("|1||Breakfast|Normal|Milk||Yes", rows(2))
        Assert.Equal("|2||Lunch|Normal|||No", rows(3))
        Assert.Equal("||Liquid Diet", rows(4))
        Assert.Equal("|3||Lunch|Diabetic|||Yes", rows(5))
        Assert.Equal("|4||Breakfast|Normal||Cancelled|No", rows(8))
        For Each text As String In {"Baby Anna Rose", "B-12", "<td>Ravi Kumar</td>", "<td>Paediatrics</td>", "<td>MD Paediatrics</td>"}
            Assert.Contains(text, html)
        Next
    End Sub

    <Fact>
    Public Sub NpoNotesOnTheBookingDaysAndTheNpoList()
        Dim html As String = Print("IP1")
        Dim rows As String() = DietRows(html)
        ' Only date rows start with two digits and a slash. Their second cell carries that day's
        ' NPO note.
        Assert.Equal({"02/12/2026|", "03/12/2026|NPO STARTED|", "04/12/2026|STOPPED|", "05/12/2026|NO FOOD STARTED|"},
                     rows.Where(Function(r) Regex.IsMatch(r, "^\d\d/")).ToArray())
        ' Whitespace is collapsed so the markup can be matched regardless of line breaks.
        Dim npo As String = Regex.Replace(html, "\s+", " ")
        Assert.Contains("NPO STARTED ON :</b> 03/12/2026", npo)
        Assert.Contains("NPO STOPPED ON :</b> 04/12/2026", npo)
        ' 05/12/2026 has a note in the diet table but must not appear in the NPO list.
        Assert.DoesNotContain("05/12/2026 </br>", npo)
    End Sub

    <Fact>
    Public Sub StoppedDietIsInTheStopTable()
        Dim page As String = Print("IP1")
        Dim html As String = Regex.Replace(page, "\s+", " ")
        Assert.Contains("|5||Breakfast|Diabetic||Stopped|Yes", String.Join(vbLf, DietRows(page)))
        Assert.Matches("STOP DIET DETAILS .*<td class='TableData'>1</td> <td class='TableData'> 04/12/2026 </td> <td class='TableData'> Regular </td> <td class='TableData'> Diabetic </td> <td class='TableData'> Breakfast </td>", html)
        ' After the STOP DIET DETAILS heading, only one numbered row may exist.
        Assert.DoesNotContain("<td class='TableData'>2</td>", html.Substring(html.IndexOf("STOP DIET DETAILS")))
    End Sub

    <Fact>
    Public Sub MissingAdmissionIsLoggedAndTheRestPrints()
        Dim html As String = Print("IP404")
        Assert.Contains("DIET ASSESSMENT SUMMARY", html)
        Assert.Contains("Printed on", html)
        ' The patient-info placeholder must be replaced even when the admission is missing.
        Assert.DoesNotContain("[tableIPPatientInfo]", html)
        Assert.Contains("Method : GetIPPatientInfo", File.ReadAllText(Path.Combine(Site.Root, "App_Data", "ErrorLog.txt")))
    End Sub
End Class
