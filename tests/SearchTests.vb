Imports Xunit

''' <summary>
''' Each test signs in at an outlet of its own and checks what the sample-cancellation page lists or
''' offers.
''' </summary>
Public Class SearchTests
    <Fact>
    Public Sub SearchByEachTypeListsOnlyTheMatchingTests()
        Dim site As New LabSite()
        ' The patient number is stored as 00 followed by these eight digits. The search below
        ' sends only the digits, with spaces around them.
        Dim patientDigits As String = New Random().Next(10000000, 99999999).ToString()
        site.AddTest("000201", "BILL-" & site.Outlet)
        site.AddTest("000202", "PATIENT-" & site.Outlet, patientNo:="00" & patientDigits)
        site.AddTest("000203", "SAMPLE-" & site.Outlet, sampleNo:="S-" & site.Outlet)
        site.AddTest("000204", "SERVICE-" & site.Outlet, serviceNo:="SRV-" & site.Outlet & "-9")
        site.SignIn()
        ' Service # is offered only once the outlet's labparameter row enables it. Open reloads
        ' the page so that it reads the new setting.
        Assert.DoesNotContain("Service #", site.Html)
        LabSite.Sql("INSERT INTO labparameter (mh_code, lb_code, lpc_enablesrvcenosearch) VALUES ('H1', :p0, 'Y')", site.Outlet)
        site.Open()
        Assert.Contains("<option value=""SR"">Service #</option>", site.Html)

        ' Each entry pairs a search type and id with the prefix of the one test it should find.
        ' For example, BW with 201 should show BILL- but not PATIENT-, SAMPLE- or SERVICE-.
        Dim searches = {({"BW", "201"}, "BILL-"), ({"PW", " " & patientDigits & " "}, "PATIENT-"),
                        ({"SW", "S-" & site.Outlet}, "SAMPLE-"), ({"SR", site.Outlet.ToLower() & "-"}, "SERVICE-")}
        For Each search In searches
            site.Search(search.Item1(0), search.Item1(1))
            For Each other In searches
                ' A search must show its own test and none of the other three.
                Assert.Equal(other.Item2 = search.Item2, site.Html.Contains(other.Item2 & site.Outlet))
            Next
        Next
    End Sub

    <Fact>
    Public Sub WithoutALabOutletTheTypeListFollowsTheHospitalsOutlet()
        Dim site As New LabSite()
        ' The hospital code is derived from the outlet, so this outlet and its settings belong to
        ' this test alone.
        Dim hospital As String = "H" & site.Outlet.Substring(1)
        LabSite.Sql("INSERT INTO laboutlet VALUES (:p0, :p1, 'Main lab')", site.Outlet, hospital)
        LabSite.Sql("INSERT INTO labparameter (mh_code, lb_code, lpc_enablesrvcenosearch) VALUES (:p1, :p0, 'Y')", site.Outlet, hospital)
        ' An empty LbCode signs in without an outlet. The page must then take the hospital's
        ' outlet and show that outlet's settings.
        site.SignIn(hoCode:=hospital, lbCode:="")
        Assert.Contains("Service #", site.Html)
    End Sub

    <Fact>
    Public Sub BlankOrWrongDatesShowTheWarning()
        Dim site As New LabSite()
        site.SignIn()
        Assert.Contains("ShowError('Warning','From date cannot be blank", site.Search("PW", "", fromDate:=""))
        ' 31/02/2026 has the right format but is not a real date, so the to date fails to parse.
        Assert.Contains("ShowError('Warning','Invalid to date", site.PostBack(New Dictionary(Of String, String) From {
            {"__EVENTTARGET", "BtnSearch"}, {"txtFromDate", "01/12/2026"}, {"txtToDate", "31/02/2026"}}))
    End Sub

    <Fact>
    Public Sub CancelReasonIsAListOfTheMasterWhereTheLabAsksForIt()
        Dim site As New LabSite()
        site.AddTest("000301", "REASON-" & site.Outlet)
        site.SignIn()
        Assert.Contains("CancelReason", site.Html)
        ' With no labparameter row, the reason is entered in a text box rather than chosen from a
        ' list.
        Assert.DoesNotContain("<select name=""rptCancelGrid$ctl01$ddlCancelreason""", site.Html)

        LabSite.Sql("INSERT INTO labparameter (mh_code, lb_code, lpc_showcancelreason) VALUES ('H1', :p0, 'Y')", site.Outlet)
        LabSite.Sql("INSERT INTO cancelreason VALUES (:p0, :p1)", "R" & site.Outlet.Substring(1), "Wrong test " & site.Outlet)
        site.Open()
        Assert.DoesNotContain("txtCancelReason", site.Html)
        ' The list opens with --Select-- at value 0, followed by the reasons from the master.
        Assert.Matches("<option value=""0"">--Select--</option>(.|\n)*" &
                       "<option value=""R" & site.Outlet.Substring(1) & """>Wrong test " & site.Outlet & "</option>", site.Html)
    End Sub

    <Fact>
    Public Sub OnlyAUserWithTheRightCanTickAnAcceptedSample()
        Dim site As New LabSite()
        site.AddTest("000401", "ACCEPTED-" & site.Outlet, accepted:="Y")
        Dim userCode As String = "U" & site.Outlet
        site.SignIn(userCode)
        ' For a user without the right, the tick box of an accepted sample is rendered disabled.
        Assert.Matches("<input name=""rptCancelGrid\$ctl01\$ChkMark""[^>]*disabled=""disabled""", site.Html)

        ' Granting ALLOW_CANCEL_ACCEPTED_SAMPLE to this user and reloading the page must enable
        ' the box.
        LabSite.Sql("INSERT INTO usermenurights VALUES ('H1', :p0, 'LR', 'S', 'ALLOW_CANCEL_ACCEPTED_SAMPLE')", userCode)
        site.Open()
        Assert.Matches("<input name=""rptCancelGrid\$ctl01\$ChkMark""[^>]*class=""chkAllContent""", site.Html)
        Assert.DoesNotContain("disabled=""disabled"" class=""chkAllContent""", site.Html)
    End Sub
End Class
