''' <summary>Page=DTNUTRITIONASSESSMENT: the paediatric nutrition assessment print, for an admission (IP) and a visit (OP).</summary>
<Collection("site")>
Public Class NutritionTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(site As SiteFixture)
        Me.Site = site
    End Sub

    Private Function Print(visitNo As String, opip As String) As String
        ' All these prints use patient P2 and doctor D2. The visit date is URL-encoded here (%2F
        ' for /) and is expected back as 05/12/2026 on the OP header.
        Return Site.PrintArea("Page=DTNUTRITIONASSESSMENT&pt_no=P2&VisitNo=" & visitNo & "&DoCode=D2&VisitDate=05%2F12%2F2026&OPIP=" & opip)
    End Function

    Private Shared Function Answer(html As String, question As String) As String
        ' Reads the text of the first cell after a question's bold header. A question that is
        ' absent gives "", because a failed Match yields empty group values.
        Return Regex.Match(html, Regex.Escape(question) & "</b></th>\s*<td[^>]*>([^<]*)</td>").Groups(1).Value
    End Function

    <Fact>
    Public Sub AdmissionPrintsHeaderMeasurementsGradesAndDoctor()
        Dim html As String = Print("IP1", "IP")
        ' The grades are ratios of the two values shown: 15 kg against 16 kg gives 15/16 = 93.75
        ' %, graded Mild Malnutrition (90% - 94%), and 100 cm against 105 cm gives 100/105 = 95.24
        ' %, graded Normal (95% - 105%).
        For Each text As String In {"NUTRITION ASSESSMENT FORM (PAEDIATRICS)", "Green Valley Hospital", "<strong>P2</strong>",
                                    "F/4Years 9Months 15Days", "Baby Anna Rose", "01/03/2022", "<strong>7 Hill View</strong>",
                                    "<strong>Lake Side</strong>", "Admit Date</td><td class='PatientDetails'><strong>01/12/2026 09:30:00 AM",
                                    "Bed</td> <td class='PatientDetails'><strong>B-12", "48</td>", "15 kg.", "16 kg.", "93.75 %",
                                    "Mild Malnutrition (90% - 94%)", "100 cm.", "105 cm.", "95.24 %", "Normal (95% - 105%)",
                                    "<td>Ravi Kumar</td>", "<td>MD Paediatrics</td>", "<td>Paediatrics</td>", "by Tester", "imgbottomClose"}
            Assert.Contains(text, html)
        Next
    End Sub

    <Fact>
    Public Sub VisitPrintsHeaderFromThePatientRecord()
        ' The OP print takes name and address from the patient record, with no admission behind
        ' it.
        Dim html As String = Print("V5", "OP")
        For Each text As String In {"Baby Anna Rose", "<strong>7 Hill View</strong>", "<strong>Lake Side</strong>",
                                    "Visit Date</td><td class='PatientDetails'><strong>05/12/2026", "14 kg.", "98 cm.", "<td>Ravi Kumar</td>"}
            Assert.Contains(text, html)
        Next
        ' The bed and the weight-for-height grade belong only to the admission print.
        Assert.DoesNotContain("B-12", html)
        Assert.DoesNotContain("% Weight for height", html)
    End Sub

    <Fact>
    Public Sub SectionsShowOnlyWhenTheirFlagsAreSet()
        Dim html As String = Print("IP1", "IP")
        ' The '>...<' forms match a whole cell's text. This matters for Malnutrition below: a
        ' plain search would also find it inside 'Mild Malnutrition (90% - 94%)' on this same
        ' page.
        For Each text As String In {"FEEDING", "Chewing or swallowing difficulty", "TPN/PPN/Tube feeding", "GI SYMPTOMS", "'>Nausea<",
                                    "Chronic Diarrhoea", "PRESENTING PROBLEM / DIAGNOSIS", "'>Sepsis<", "'>Obesity<", "Others: Anaemia, Hb &lt;10"}
            Assert.Contains(text, html)
        Next
        ' These items are absent even though their sections print, because each item is shown only
        ' when its own flag is set.
        For Each text As String In {"poor oral intake", "Loss of appetite", "Vomiting", "'>Malnutrition<", "Dysphagia", "Juvenile Diabetes"}
            Assert.DoesNotContain(text, html)
        Next
        Dim visit As String = Print("V5", "OP")
        ' The OP assessment prints none of the three section headings.
        For Each text As String In {"FEEDING", "GI SYMPTOMS", "PRESENTING PROBLEM"}
            Assert.DoesNotContain(text, visit)
        Next
    End Sub

    <Fact>
    Public Sub YesNoQuestionsFoodPreferenceAndDiet()
        Dim html As String = Print("IP1", "IP")
        ' Yes/no answers print as YES or NO in upper case.
        Assert.Equal("YES", Answer(html, "Is there any surgical intervention?"))
        Assert.Equal("NO", Answer(html, "Does the patient have drooling of saliva?"))
        Assert.Equal("YES", Answer(html, "LACTOSE INTOLERANCE"))
        ' An 'Others' preference prints its free text after the label.
        Assert.Equal("Others: Eggs only", Answer(html, "FOOD PREFERENCES"))
        Assert.Contains("High protein diet", html)
        Dim visit As String = Print("V5", "OP")
        ' None of these questions or the diet label appear on the OP print.
        For Each question As String In {"surgical intervention", "drooling", "LACTOSE", "FOOD PREFERENCES", "Prescribed Diet"}
            Assert.DoesNotContain(question, visit)
        Next
    End Sub
End Class
