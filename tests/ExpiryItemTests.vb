''' <summary>
''' The page's jobs, through the site that ./run.sh test serves, on stock rows of the tests' own: stores
''' TS1 and TS2 of the shipped hospital H1, TS3 of another hospital.
''' </summary>
Public Class ExpiryItemTests
    Implements IDisposable

    Const PageUrl As String = "http://127.0.0.1:8080/PharmacyStore_ExpiryItem.aspx"
    ReadOnly client As New HttpClient
    ''' <summary>
    ''' Captured once, so the seeded expiry dates and the expected Day strings stay in step for the
    ''' whole test.
    ''' </summary>
    ReadOnly today As Date = Date.Today
    ''' <summary>
    ''' Holds the last response body, which Field and Show read, so each test calls Open before
    ''' Show.
    ''' </summary>
    Private answer As String

    Public Sub New()
        ' Dates are offsets from today against a 10-day window: -5 is expired, 0 is on the day, +2
        ' and +10 fall inside, +30 falls beyond, and NULL is undated; TS3 belongs to hospital TH,
        ' so H1's lists leave it out.
        Execute("INSERT INTO HOSPITAL VALUES ('TH', 2);
            INSERT INTO MEDICINECATEGORY VALUES ('TY', 'TABT', 'Y'), ('TN', 'SURT', 'N');
            INSERT INTO MANUFACTURER VALUES ('TM', 'Maker');
            INSERT INTO PHARMACYSTORE VALUES ('TS1', 'Store One', 'H1'), ('TS2', 'Store Two', 'H1'), ('TS3', 'Other Store', 'TH');
            INSERT INTO ITEM VALUES ('Expired item', 'B1', @today - 5, 4, 'STRIP', 2.5, 'TY', 'TM', 'TS1'),
                ('Today item', 'B2', @today, 12.5, 'STRIP', 18.4, 'TY', 'TM', 'TS1'),
                ('Gauze', 'B3', @today + 2, 1, 'NOS', 3, 'TN', 'TM', 'TS2'),
                ('Within item', 'B4', @today + 10, 2, 'BOX', 1.25, 'TY', 'TM', 'TS2'),
                ('Beyond item', 'B5', @today + 30, 1, 'BOX', 1, 'TY', 'TM', 'TS1'),
                ('Other hospital item', 'B6', @today + 1, 1, 'BOX', 1, 'TY', 'TM', 'TS3'),
                ('Undated item', 'B7', NULL, 1, 'BOX', 1, 'TY', 'TM', 'TS2')")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removes items before the stores, maker and categories they join to; 'TS_' matches TS
        ' plus one character, and shipped H1 is kept.
        Execute("DELETE FROM ITEM WHERE ITC_PSCCODE LIKE 'TS_'; DELETE FROM PHARMACYSTORE WHERE PSC_CODE LIKE 'TS_';
            DELETE FROM MANUFACTURER WHERE MFC_CODE = 'TM'; DELETE FROM MEDICINECATEGORY WHERE MCC_CODE IN ('TY', 'TN');
            DELETE FROM HOSPITAL WHERE HOC_CODE = 'TH'")
    End Sub

    Private Sub Execute(ByVal sql As String)
        ' Runs several statements in one command and binds @today every time, even where the SQL
        ' does not use it.
        Using con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString), cmd As New NpgsqlCommand(sql, con)
            cmd.Parameters.AddWithValue("today", NpgsqlTypes.NpgsqlDbType.Date, today)
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Day(ByVal days As Integer) As String
        Return today.AddDays(days).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A field's value in the last answer, a whole page or an UpdatePanel's delta.</summary>
    Private Function Field(ByVal name As String) As String
        ' The first alternative matches a full page's input tag, with id before value; the second
        ' matches a delta's |hiddenField|name|value| entry. Only one group captures, so joining
        ' both gives the value, or an empty string when neither matches.
        Dim m As Match = Regex.Match(answer, "id=""" & name & """[^>]*?value=""([^""]*)""|\|hiddenField\|" & name & "\|([^|]*)\|")
        Return m.Groups(1).Value & m.Groups(2).Value
    End Function

    ''' <summary>Show, as the browser's button does: an asynchronous postback of the last answer's fields.</summary>
    Private Sub Show(ByVal days As String)
        ' The ScriptManager's form key is read from the page's _initialize call; its value names
        ' the panel and the button that posts.
        Dim form As New Dictionary(Of String, String) From {
            {Regex.Match(answer, "_initialize\('(\w+)'").Groups(1).Value, "Updatepanel3|btnShow"}, {"__EVENTTARGET", "btnShow"}, {"__EVENTARGUMENT", ""},
            {"__VIEWSTATE", Field("__VIEWSTATE")}, {"__EVENTVALIDATION", Field("__EVENTVALIDATION")}, {"__ASYNCPOST", "true"},
            {"txtSelectedDate", Field("txtSelectedDate")}, {"txtdays", days}, {"ddltype", "All"}}
        Dim request As New HttpRequestMessage(HttpMethod.Post, PageUrl) With {.Content = New FormUrlEncodedContent(form)}
        ' This header makes the server answer with a delta, so later Field calls match the second
        ' alternative.
        request.Headers.Add("X-MicrosoftAjax", "Delta=true")
        answer = client.SendAsync(request).Result.Content.ReadAsStringAsync().Result
    End Sub

    Private Sub Open()
        answer = client.GetStringAsync(PageUrl).Result
    End Sub

    <Fact>
    Public Sub OpenPutsTodayInTheHiddenDate()
        Open()
        Assert.Equal(Day(0), Field("txtSelectedDate"))
    End Sub

    <Fact>
    Public Sub ShowListsTheStockOfTheHospitalWithItsSummary()
        Open()
        Show("10")
        Dim cells = Regex.Matches(answer, "<td[^>]*>([^<]*)</td>").Cast(Of Match).Select(Function(m) m.Groups(1).Value.Trim).ToList
        ' Groups the cells into rows of 11 grid columns, and integer division drops any leftover
        ' cells.
        Dim rows = Enumerable.Range(0, cells.Count \ 11).Select(Function(i) String.Join("|", cells.Skip(i * 11).Take(11)))
        ' Amount is quantity times rate: 12.5 × 18.4 = 230.00. Gauze's category flag 'N' leaves
        ' its batch and date blank. The undated row sorts last.
        Assert.Equal({"1|TABT|Expired item|Maker|B1|" & Day(-5) & "|4.00|STRIP|2.50|10.00|Store One",
                      "2|TABT|Today item|Maker|B2|" & Day(0) & "|12.50|STRIP|18.40|230.00|Store One",
                      "3|SURT|Gauze|Maker|||1.00|NOS|3.00|3.00|Store Two",
                      "4|TABT|Within item|Maker|B4|" & Day(10) & "|2.00|BOX|1.25|2.50|Store Two",
                      "5|TABT|Undated item|Maker|B7||1.00|BOX|1.00|1.00|Store Two"}, rows)
        ' On the day, already expired, later, total.
        Assert.Equal({"1", "1", "2", "5"}, Regex.Matches(answer, "SummaryCount'>(\d+)<").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
    End Sub

    <Fact>
    Public Sub ShowWithNoDaysWarnsAndKeepsTheList()
        Open()
        ' A first Show fills the list, so the second Show can show that the list survives an empty
        ' day count.
        Show("10")
        Show("")
        Assert.Contains("ShowError('Warning', 'Please enter days');", answer)
        Assert.Contains("Within item", answer)
    End Sub

    <Fact>
    Public Sub GetExpiryItemKeepsToTheTypeWindowTheHospitalAndTheStore()
        Dim items = Function(type As String, hoCode As String, storeCounter As String) String.Join(",",
            New PharmacyStoreBLL().GetExpiryItem("10", type, hoCode, storeCounter, today).Rows.Cast(Of DataRow).Select(Function(row) row("ITC_DESC")))
        ' Only B1 falls before today.
        Assert.Equal("Expired item", items("Expired", "H1", ""))
        ' BETWEEN includes both ends, so +0 and +10 are kept, while undated and +30 rows are
        ' dropped.
        Assert.Equal("Today item,Gauze,Within item", items("Expiry", "H1", ""))
        Assert.Equal("Other hospital item", items("All", "TH", ""))
        ' The store filter keeps TS2's rows, and the NULL expiry sorts after the dated rows.
        Assert.Equal("Gauze,Within item,Undated item", items("All", "H1", "TS2"))
    End Sub
End Class
