Imports System.IO
Imports System.Text.RegularExpressions
Imports MySql.Data.MySqlClient
Imports Xunit

''' <summary>
''' The page's jobs, run against the started page; each test starts from the rows of seed.sql.
''' </summary>
Public Class PageTests
    ''' <summary>
    ''' The tests reset and read the inventory database through this connection.
    ''' </summary>
    Private Const ConnectionString As String = "Server=127.0.0.1;Port=3306;Database=inventory;Uid=inventory;Pwd=inventory;"
    Private ReadOnly page As New PageClient

    ''' <summary>
    ''' xUnit makes a new instance for each test, so the whole of seed.sql runs again before every
    ''' test. The file is read from the test output folder.
    ''' </summary>
    Public Sub New()
        Using cnn As New MySqlConnection(ConnectionString)
            cnn.Open()
            Using cmd As New MySqlCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "seed.sql")), cnn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Each entry is "documentid filename" in documentid order, so a test can compare it with a
    ''' fixed array such as "10 DeliveryOrder_….xls".
    ''' </summary>
    Private Function MappedFileNames() As String()
        Dim names As New List(Of String)
        Using cnn As New MySqlConnection(ConnectionString)
            cnn.Open()
            Using reader = New MySqlCommand("SELECT documentid, filename FROM mapping_exportrequestdocument ORDER BY documentid", cnn).ExecuteReader()
                While reader.Read()
                    names.Add(reader.GetInt32(0) & " " & reader.GetString(1))
                End While
            End Using
        End Using
        Return names.ToArray()
    End Function

    <Fact>
    Public Sub OpeningThePageFillsTheListsAndTheTable()
        page.Open()

        ' The document date lists start on the first day of the current month. The due date lists
        ' start on today.
        Assert.Equal({"1", Today.Month.ToString, Today.Year.ToString}, {page.Selected("RdoDocs_DdlDay"), page.Selected("RdoDocs_DdlMonth"), page.Selected("RdoDocs_DdlYear")})
        Assert.Equal({Today.Day.ToString, Today.Month.ToString, Today.Year.ToString}, {page.Selected("RdoDues_DdlDay"), page.Selected("RdoDues_DdlMonth"), page.Selected("RdoDues_DdlYear")})
        Assert.Equal({"AAA=BRITETIX-AAA", "BBB=BRITETIX-BBB"}, page.Options("ddlCompany"))
        Assert.Equal({"-1=--All--", "1=North Store", "2=South Store"}, page.Options("ddlWhareHouse"))
        ' Option text is read from the raw markup, so it is still HTML-encoded. This checks that
        ' the template name is encoded exactly once.
        Assert.Equal({"-1=--All--", "5-1=Orders &lt;A&amp;B&gt;"}, page.Options("ddlTemplateName"))
        Assert.Equal({"DO0331/000042", "DO1226/000007"}, page.DocumentNumbers)
    End Sub

    <Fact>
    Public Sub ChangingTheCompanyRebuildsTheWarehouseList()
        page.Open()
        ' The company list must post back when it changes. Post then sends __EVENTTARGET the way
        ' the page's script would.
        Assert.Matches("<select name=""ddlCompany"" onchange=""[^""]*__doPostBack", page.Body)
        page.Post("__EVENTTARGET", "ddlCompany", "ddlCompany", "BBB")

        Assert.Equal({"-1=--All--", "3=East Store"}, page.Options("ddlWhareHouse"))
        ' The rebuilt warehouse list falls back to "--All--".
        Assert.Equal("-1", page.Selected("ddlWhareHouse"))
    End Sub

    <Fact>
    Public Sub ShowReportListsTheMatchingDocuments()
        page.Open()
        page.Post("btnShowReport", "Show Report", "ddlWhareHouse", "2")
        Dim firstOfMonth As New Date(Today.Year, Today.Month, 1)
        Assert.Equal({"DO1226/000007"}, page.DocumentNumbers)
        Assert.Contains($"<tr><td>1</td><td>-</td><td>DO1226/000007</td><td>{firstOfMonth:yyyy-MM-dd}</td><td>South Store</td><td>-</td><td>-</td><td></td>", page.Table)

        page.Post("btnShowReport", "Show Report", "ddlWhareHouse", "-1", "ddlTemplateName", "5-1")
        Assert.Equal({"DO0331/000042"}, page.DocumentNumbers)
        Assert.Contains("<td>Orders &lt;A&amp;B&gt;</td>", page.Table)

        Dim before As String = page.Table
        ' There is no 31 November, so the test expects the table to stay as it was before.
        page.Post("btnShowReport", "Show Report", "RdoDocs_DdlDay", "31", "RdoDocs_DdlMonth", "11")
        Assert.Equal(before, page.Table)
    End Sub

    <Fact>
    Public Sub ExportDataSendsTheWorkbookAndRecordsTheDocuments()
        page.Open()
        page.Post("btnExportData", "Export Data")
        ' The header must be an attachment named DeliveryOrder_ with 14 digits. An empty match
        ' means the header was missing or had another shape.
        Dim name As String = Regex.Match(page.Headers("Content-Disposition"), "^attachment;filename=""(DeliveryOrder_\d{14}\.xls)""$").Groups(1).Value
        Assert.NotEqual("", name)
        Assert.Contains("<Worksheet ss:Name=""data"">", page.Body)
        ' Widget {0} must arrive with its braces as literal text. LoadXml throws unless the
        ' workbook is well-formed XML.
        Assert.Equal(4, Regex.Matches(page.Body, "<Row>").Count)
        Assert.Contains("<Data ss:Type=""String"">Widget {0}</Data>", page.Body)
        Call New System.Xml.XmlDocument().LoadXml(page.Body)
        ' Each exported document gets one mapping row with the same file name.
        Assert.Equal({"10 " & name, "11 " & name}, MappedFileNames())

        page.Open()
        ' After the export, status 2 lists both documents with a tick, the file name and today's
        ' date. Status 1 lists none of them.
        page.Post("btnShowReport", "Show Report", "ddlDocumentStatus", "2")
        Assert.Equal({"DO0331/000042", "DO1226/000007"}, page.DocumentNumbers)
        Assert.Contains($"<td><img src=""../Images/checkbl.gif""></td><td>DO0331/000042</td><td>{Today:yyyy-MM-dd}</td><td>North Store</td><td>{name}</td><td>{Today:yyyy-MM-dd}</td>", page.Table)
        page.Post("btnShowReport", "Show Report", "ddlDocumentStatus", "1")
        Assert.Empty(page.DocumentNumbers)

        ' When no document matches, export returns the page instead of a file and adds no mapping
        ' rows.
        page.Post("btnExportData", "Export Data", "ddlDocumentStatus", "1")
        Assert.Null(page.Headers("Content-Disposition"))
        Assert.Contains("<form method=""post""", page.Body)
        Assert.Equal(2, MappedFileNames().Length)
    End Sub
End Class
