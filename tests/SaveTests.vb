Imports System.IO
Imports Xunit

''' <summary>
''' Presses the page's Save button, then checks both the message script in the response and the
''' testresult rows left in the database.
''' </summary>
Public Class SaveTests
    ''Ticks the first rows and types these reasons where the page has text boxes, then presses Save
    Private Shared Function Save(ByVal site As LabSite, ByVal ParamArray reasons() As String) As String
        ' A button press is sent as the button's name with its caption as the value, as a browser
        ' does.
        Dim fields As New Dictionary(Of String, String) From {{"btnUpdate", "Save [Alt+S]"}}
        For i As Integer = 0 To reasons.Length - 1
            ' Row controls carry the repeater's item number, counting from ctl01. For example, the
            ' second reason goes to rptCancelGrid$ctl02$txtCancelReason.
            Dim row As String = "rptCancelGrid$ctl" & (i + 1).ToString("00") & "$"
            fields(row & "ChkMark") = "on"
            ' The reason is filled in only when the page renders a text box. Where a reason list
            ' is shown instead, the row is ticked with no reason chosen.
            If site.Html.Contains(row & "txtCancelReason") Then fields(row & "txtCancelReason") = reasons(i)
        Next
        Return site.PostBack(fields)
    End Function

    Private Shared Function CancelledCount(ByVal site As LabSite) As Long
        ' Counts only rows at this test's own outlet, so other tests' cancellations do not affect
        ' the count.
        Return LabSite.Sql("SELECT COUNT(*) FROM testresult WHERE laboutlet = :p0 AND tsc_cancel = 'Y'", site.Outlet)
    End Function

    <Fact>
    Public Sub SaveCancelsTheTickedTestsWithTheirReasons()
        Dim site As New LabSite()
        Dim first As String = site.AddTest("000501", "FIRST-" & site.Outlet)
        Dim second As String = site.AddTest("000502", "SECOND-" & site.Outlet)
        site.SignIn()

        ' Each reason must land on its own bill. The cancelled tests must also drop out of the
        ' list shown after saving.
        Assert.Contains("ShowError('Info','Cancelled successfully", Save(site, "Patient's request", "Wrong test"))
        Assert.Equal(2L, LabSite.Sql("SELECT COUNT(*) FROM testresult WHERE bmc_slno IN (:p0, :p1) AND tsc_cancel = 'Y' AND tsc_canceluser = 'U1' " &
                                     "AND tsd_canceldate IS NOT NULL AND tsc_cancelreason = CASE bmc_slno WHEN :p0 THEN :p2 ELSE :p3 END", first, second, "Patient's request", "Wrong test"))
        Assert.DoesNotContain("FIRST-" & site.Outlet, site.Html)
        Assert.DoesNotContain("SECOND-" & site.Outlet, site.Html)
    End Sub

    <Fact>
    Public Sub SaveWithoutAReasonOrWithNothingTickedWarnsAndCancelsNothing()
        Dim site As New LabSite()
        site.AddTest("000601", "NOREASON-" & site.Outlet)
        site.SignIn()
        ' A reason of a single space is refused. With no arguments, no row is ticked at all.
        Assert.Contains("ShowError('Warning','Please enter cancel reason", Save(site, " "))
        Assert.Contains("ShowError('Warning','No data found for save", Save(site))

        ' Once the outlet asks for a reason list, Open reloads the page with drop-downs. The typed
        ' reason is then not sent, and no reason is selected.
        LabSite.Sql("INSERT INTO labparameter (mh_code, lb_code, lpc_showcancelreason) VALUES ('H1', :p0, 'Y')", site.Outlet)
        site.Open()
        Assert.Contains("ShowError('Warning','Please select cancel reason", Save(site, "Reason"))
        Assert.Equal(0L, CancelledCount(site))
    End Sub

    <Fact>
    Public Sub SaveWhoseSecondRowFailsCancelsNone()
        Dim site As New LabSite()
        site.AddTest("000701", "FIRST-" & site.Outlet)
        site.AddTest("000702", "SECOND-" & site.Outlet)
        site.SignIn()

        ' The over-long reason makes the database reject the second row's update. The first row,
        ' updated in the same transaction, must then be rolled back as well.
        Assert.Contains("ShowError('Error','Error on save", Save(site, "Reason one", New String("x"c, 101)))
        Assert.Equal(0L, CancelledCount(site))
        ' The database's error text is expected to have been appended to the site's log file.
        Assert.Contains("value too long", File.ReadAllText(Path.Combine(LabSite.Root, "src/Log/ErrorLog.txt")))
    End Sub
End Class
