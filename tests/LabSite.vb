Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql

''Drives the running site as a browser does, signed in at a lab outlet of its own, and puts rows
''into the site's database for that outlet
Public Class LabSite
    ''' <summary>
    ''' Root is the folder four levels above the test output directory. web.config and the site's
    ''' error log are found under its src folder.
    ''' </summary>
    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))
    ''' <summary>
    ''' The SITE_URL environment variable overrides the address. Without it, the local address on
    ''' port 8080 is used.
    ''' </summary>
    Public Shared ReadOnly Address As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080")
    Public Const PagePath As String = "/LabResult/SampleCancellation.aspx"
    ''' <summary>
    ''' Reads the same LabDB connection string the site uses, so rows inserted here are the rows the
    ''' site queries.
    ''' </summary>
    Private Shared ReadOnly ConnectionString As String = XDocument.Load(Path.Combine(Root, "src/web.config")).Descendants("add").
        First(Function(e) e.@name = "LabDB").@connectionString

    ''' <summary>
    ''' T followed by seven upper-case hex digits of a new GUID. Each instance gets its own outlet,
    ''' so tests do not see one another's rows.
    ''' </summary>
    Public ReadOnly Outlet As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 7).ToUpper()
    Public Html As String
    ''' <summary>
    ''' The cookie container carries the session cookie from request to request, and that cookie
    ''' keeps the instance signed in.
    ''' </summary>
    Private ReadOnly Client As New HttpClient(New HttpClientHandler() With {.CookieContainer = New CookieContainer()})
    Private Shared ReadOnly Random As New Random()

    ''Opens the page; answers the address it ended at
    Public Function Open() As Uri
        ' HttpClient follows redirects, so RequestUri is the address of the final page. Without a
        ' session, that is the sign-in page.
        Dim response = Client.GetAsync(Address & PagePath).Result
        Html = response.Content.ReadAsStringAsync().Result
        Return response.RequestMessage.RequestUri
    End Function

    ''Opens the page, which sends the user to the sign-in stand-in and back
    Public Sub SignIn(Optional ByVal userCode As String = "U1", Optional ByVal hoCode As String = "H1", Optional ByVal lbCode As String = Nothing)
        ' Posts the sign-in fields to wherever Open ended. LbCode falls back to this outlet only
        ' when lbCode is Nothing. An empty string is sent as it is.
        Html = Post(Open().ToString(), New Dictionary(Of String, String) From {
            {"UserCode", userCode}, {"UserName", "Tester"}, {"HoCode", hoCode}, {"LbCode", If(lbCode, Outlet)}})
    End Sub

    ''Posts the page's form back with its own fields, changed by the given ones
    Public Function PostBack(ByVal changes As Dictionary(Of String, String)) As String
        Dim fields As New Dictionary(Of String, String)
        ' Collects only hidden and text inputs. Check boxes are left out, so a row counts as
        ' ticked only when a caller's changes send its ChkMark.
        For Each input As Match In Regex.Matches(Html, "<input [^>]*>")
            Dim attributes = Regex.Matches(input.Value, "(\w+)=""([^""]*)""").Cast(Of Match)().
                ToDictionary(Function(m) m.Groups(1).Value, Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
            If attributes.ContainsKey("name") AndAlso {"hidden", "text"}.Contains(attributes("type")) Then
                fields(attributes("name")) = If(attributes.ContainsKey("value"), attributes("value"), "")
            End If
        Next
        For Each selectList As Match In Regex.Matches(Html, "<select name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            ' The first option of each list supplies the value, and a list with no options gives
            ' an empty string.
            Dim selected = Regex.Match(selectList.Groups(2).Value, "<option (selected=""selected"" )?value=""([^""]*)""")
            fields(selectList.Groups(1).Value) = selected.Groups(2).Value
        Next
        ' The changes are applied last, so they replace or add to the fields read from the page.
        For Each change In changes
            fields(change.Key) = change.Value
        Next
        ' Html is replaced by the response, so the next PostBack reads that page's fields,
        ' including its view state.
        Html = Post(Address & PagePath, fields)
        Return Html
    End Function

    Public Function Search(ByVal searchType As String, ByVal searchId As String, Optional ByVal fromDate As String = Nothing) As String
        ' __EVENTTARGET names the search button as the control posting back. The from date
        ' defaults to today in dd/MM/yyyy, so bills added today fall inside the range.
        Return PostBack(New Dictionary(Of String, String) From {{"__EVENTTARGET", "BtnSearch"}, {"cmbCancelSearchType", searchType},
                                                                 {"txtSeachId", searchId}, {"txtFromDate", If(fromDate, Date.Today.ToString("dd/MM/yyyy"))}})
    End Function

    Private Function Post(ByVal url As String, ByVal fields As Dictionary(Of String, String)) As String
        Return Client.PostAsync(url, New FormUrlEncodedContent(fields)).Result.Content.ReadAsStringAsync().Result
    End Function

    ''A bill of today at this outlet with one test; answers the bill's serial number
    Public Function AddTest(ByVal billNo As String, ByVal testName As String, Optional ByVal sampleNo As String = "",
                            Optional ByVal patientNo As String = Nothing, Optional ByVal serviceNo As String = "",
                            Optional ByVal accepted As String = "N", Optional ByVal outlet As String = Nothing) As String
        ' Unless the caller gives a number, a random nine-digit number is written as ten digits
        ' with a leading zero. ON CONFLICT lets a repeated number reuse the existing patient.
        patientNo = If(patientNo, Random.Next(100000000, 999999999).ToString("0000000000"))
        ' The outlet prefix keeps bill serials apart between instances. For example, outlet
        ' TABC1234 and bill 000501 give TABC1234-000501.
        Dim billSerial As String = If(outlet, Me.Outlet) & "-" & billNo
        ' Each test gets a fresh product code, used as both pd_code and tsc_pdcodesub, so every
        ' test has its own prodmast row.
        Dim testCode As String = Guid.NewGuid().ToString("N").Substring(0, 12)
        Sql("INSERT INTO patient (pt_no, ptc_name, ptc_servno) VALUES (:p0, 'Test Patient', :p1) ON CONFLICT DO NOTHING", patientNo, serviceNo)
        Sql("INSERT INTO prodmast VALUES (:p0, :p1)", testCode, testName)
        Sql("INSERT INTO billmast VALUES (:p0, :p1, now(), :p2)", billSerial, billNo, patientNo)
        ' The test row is placed at the given outlet or this instance's outlet, is not cancelled,
        ' and takes tsc_smpaccepted from the accepted argument.
        Sql("INSERT INTO testresult (bmc_slno, bmc_cnt, pd_code, tsc_pdcodesub, smc_slno, laboutlet, tsc_frlaboutlet, tsc_smpdelivered, tsc_smpaccepted) " &
            "VALUES (:p0, 1, :p1, :p1, :p2, :p3, :p3, 'N', :p4)", billSerial, testCode, sampleNo, If(outlet, Me.Outlet), accepted)
        Return billSerial
    End Function

    ''' <summary>
    ''' Runs one statement on its own connection and returns the first column of the first row, or
    ''' Nothing. A COUNT(*) arrives as a bigint, which the tests compare with 2L and 0L.
    ''' </summary>
    Public Shared Function Sql(ByVal text As String, ByVal ParamArray values() As Object) As Object
        Using connection As New NpgsqlConnection(ConnectionString)
            connection.Open()
            Dim command As New NpgsqlCommand(text, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & i, values(i))
            Next
            Return command.ExecuteScalar()
        End Using
    End Function
End Class
