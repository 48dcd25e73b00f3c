Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql
Imports Xunit

' Drives the started site over HTTP, each test with a request of its own.
Public Class PageTests
    ''' <summary>
    ''' One shared data source serves every test instance.
    ''' </summary>
    Private Shared ReadOnly Db As NpgsqlDataSource = NpgsqlDataSource.Create("Host=localhost;Database=store;Username=store;Password=store")
    Private Shared ReadOnly Site As New HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:8080/srmarkingchilddata.aspx")}
    Private Const MarkedCodes = "SELECT string_agg(it_code, ',' ORDER BY it_code) FROM store_receipt_child WHERE req_no = @r AND marked = 'Y'"
    Private Const DocumentFlag = "SELECT marked FROM store_receipt WHERE doc_no = @r"
    ''' <summary>
    ''' xUnit builds a new instance per test, so each test gets its own request number and sees only
    ''' its own rows.
    ''' </summary>
    Private ReadOnly ReqNo As String = Guid.NewGuid().ToString()

    ' A1 to A3 to mark, A4 marked, B1 another request's.
    Public Sub New()
        ' The header's doc_no equals the request number, and B1 sits under another document and
        ' request; A1 to A4 take serial numbers 1 to 4.
        Sql("INSERT INTO store_receipt VALUES (@r, 'SR', @r, 'N'); INSERT INTO store_receipt_child VALUES (1, @r || 'B', 'SR', 'B', 'B1', '', 1, 1, 'N');" &
            "INSERT INTO store_receipt_child SELECT n, @r, 'SR', @r, 'A' || n, '', 1, n, CASE n WHEN 4 THEN 'Y' ELSE 'N' END FROM generate_series(1, 4) n")
    End Sub

    Private Function Sql(text As String) As String
        Using cmd = Db.CreateCommand(text)
            cmd.Parameters.AddWithValue("r", ReqNo)
            Return cmd.ExecuteScalar()?.ToString()
        End Using
    End Function

    ''' <summary>
    ''' Passing "?" sends the request number as a bare query with no ReqNo key.
    ''' </summary>
    Private Function Open(Optional query As String = "?ReqNo=") As String
        Return Site.GetStringAsync(query & ReqNo).Result
    End Function

    Private Function Listed() As String
        ' Gives the item codes of the hidden fields in page order, joined by commas.
        Return String.Join(",", Regex.Matches(Open(), "hidItCode_\d+"" type=""hidden"" value=""(\w+)""").Select(Function(m) m.Groups(1).Value))
    End Function

    ' Posts the page back with BtnSave and the given rows (0 is the first) ticked.
    Private Function Save(ParamArray rows As Integer()) As String
        ' Copies the double-underscore state fields from a fresh GET, so the postback carries the
        ' page's current state.
        Dim form = Regex.Matches(Open(), "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""").ToDictionary(Function(m) m.Groups(1).Value, Function(m) m.Groups(2).Value)
        form("BtnSave") = "Save"
        For Each row In rows
            ' ctl0 followed by the index forms the control name only for rows 0 to 9.
            form($"RptChildItemDetails$ctl0{row}$chkmarkchild") = "on"
        Next
        Return Site.PostAsync("?ReqNo=" & ReqNo, New FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result
    End Function

    <Fact>
    Public Sub ListsOnlyTheRequestsItemsStillToMark()
        Assert.Equal("A1,A2,A3", Listed())
    End Sub

    <Fact>
    Public Sub WithoutReqNoListsNothingAndLogsTheError()
        Assert.DoesNotContain("checkbox", Open("?"))
        ' The path climbs from the test output directory to the site's log file.
        Assert.Contains("Exception Path : /srmarkingchilddata.aspx?" & ReqNo, IO.File.ReadAllText("../../../../src/App_Data/ErrorLog.txt"))
    End Sub

    <Fact>
    Public Sub SaveWithNothingTickedAsksForAMedicine()
        Assert.Contains("Please Select Any Medicine", Save())
        ' Only A4, marked by the seed, stays marked.
        Assert.Equal("A4", Sql(MarkedCodes))
    End Sub

    <Fact>
    Public Sub SaveMarksTheTickedRowsOnly()
        Assert.Contains("Store Receipt Marked Successfully", Save(0, 2))
        Assert.Equal("A1,A3,A4", Sql(MarkedCodes))
        ' With A2 still unticked, the header stays N.
        Assert.Equal("N", Sql(DocumentFlag))
        Assert.Equal("A2", Listed())
    End Sub

    <Fact>
    Public Sub SaveWithEveryRowTickedMarksTheDocument()
        Assert.Contains("Store Receipt Marked Successfully", Save(0, 1, 2))
        ' Ticking all three remaining rows sets the header to Y.
        Assert.Equal("Y", Sql(DocumentFlag))
    End Sub
End Class
