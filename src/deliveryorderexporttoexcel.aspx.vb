' Lets a user filter documents of type 17 with status 2 by company, warehouse, template, export
' status and document-date range, shows them as an HTML table, and downloads their detail lines as
' a SpreadsheetML workbook named with an .xls extension. Page_Load fills the date lists first,
' then the company, warehouse and template lists, then builds the table; later postbacks reach
' showReport or exportData through the buttons. Both read the same dropdowns and call getDocument,
' and exportData also calls getDocumentDetail and getWorksheets. Exporting replaces each listed
' document's row in mapping_exportrequestdocument, so the Status column and the export-status
' filter change afterwards. Every query shares objCnn, which is opened at load and closed at
' unload.
Imports System.Data
Imports System.Text
Imports System.Web.UI.WebControls
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports DbUtils = DbUtilsModule.DbUtils
Imports CLRUtility.Utilitys
Imports System.IO
Imports System.Globalization

Partial Class Inventory_DeliveryOrderExportToExcel
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Database helper for every query on the page: it opens objCnn in Page_Load, returns
    ''' DataTables through List and runs write batches through sqlExecute.
    ''' </summary>
    Private objDB As New CDBUtil
    ''' <summary>
    ''' Shared connection, replaced by the one EstablishConnection returns on every request,
    ''' postbacks included, and closed in Page_Unload. All query methods assume it is open, so they
    ''' work only between Load and Unload.
    ''' </summary>
    Private objCnn As New MySqlConnection
    ''' <summary>
    ''' Language id passed to every DropDownListDate call; nothing on the page changes it from 1.
    ''' </summary>
    Dim langid As Integer = 1
    ''' <summary>
    ''' Culture used for the displayed and exported document dates and the export file-name
    ''' timestamp, so these strings do not depend on the server's culture.
    ''' </summary>
    Private InvC As New System.Globalization.CultureInfo("en-US")

    ''' <summary>
    ''' Opens the connection before the IsPostBack test, so the button and dropdown handlers that
    ''' run later on a postback find objCnn open.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load



        Try

            ' A failure here goes to the Catch and shows in lbMsg; objCnn then keeps its unopened
            ' instance, which Page_Unload still closes.
            objCnn = objDB.EstablishConnection

            ' The start date defaults to day 1 of the current month and the end date to today. If
            ' the year lists lack the current year, setting SelectedValue throws, and the Catch
            ' skips every later step, leaving the company, warehouse and template lists and the
            ' table empty, and shows the error in lbMsg.
            If Not Me.Page.IsPostBack Then


                ShowYear(0)
                RdoDocs_DdlYear.SelectedValue = Now.Year
                ShowDueYear()
                RdoDues_DdlYear.SelectedValue = Now.Year
                ShowMonth(0)
                RdoDocs_DdlMonth.SelectedValue = Now.Month
                ShowDueMonth()
                RdoDues_DdlMonth.SelectedValue = Now.Month
                ShowDay(0)
                RdoDocs_DdlDay.SelectedValue = 1
                ShowDueDay()
                RdoDues_DdlDay.SelectedValue = Now.Day

                ' Order matters: getWHShop reads the company just bound, and showReport reads the
                ' company, warehouse, template and date lists, so the report is built last.
                getCompanyName()
                getWHShop(ddlCompany.SelectedValue)
                getTemplate()
                showReport()
            End If
        Catch ex As Exception
            ' Any failure in the first-load setup ends here, so the page still renders, but with
            ' only the lists filled before the error.
            lbMsg.Text = ex.Message
        End Try


    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload

        ' Runs at the end of every request, so no connection is kept across postbacks.
        objCnn.Close()

    End Sub

    ''' <summary>
    ''' Binds distinct company codes from shopextdata, showing each as the code with a fixed prefix.
    ''' With no rows the list is not bound and keeps any items it already has.
    ''' </summary>
    Sub getCompanyName()

        Dim t_Data As New DataTable
        Dim sql As String = "SELECT DISTINCT companycode, CONCAT('BRITETIX-',companycode) AS companyname FROM shopextdata"

        t_Data = objDB.List(sql, objCnn)

        If t_Data.Rows.Count > 0 Then

            With ddlCompany

                .DataTextField = "companyname"
                .DataValueField = "companycode"
                .DataSource = t_Data
                .DataBind()

            End With

        End If

    End Sub

    ''' <summary>
    ''' Rebinds the warehouse list for a company. The Deleted=0 filter is added only together with
    ''' the company filter, so an empty code lists every joined product level.
    ''' </summary>
    Sub getWHShop(ByVal companyCode As String)

        Dim t_Data As New DataTable
        Dim sql As String = "SELECT pl.ProductLevelID, pl.ProductLevelName FROM productlevel pl INNER JOIN shopextdata st ON pl.ProductLevelID=st.ShopID "

        If companyCode <> "" Then
            sql += " WHERE pl.Deleted=0 AND st.CompanyCode='" + MySqlHelper.EscapeString(companyCode) + "'"
        End If

        sql += " ORDER BY productlevelname"

        t_Data = objDB.List(sql, objCnn)
        ' Cleared first so switching companies does not append to the previous company's
        ' warehouses.
        ddlWhareHouse.Items.Clear()

        If t_Data.Rows.Count > 0 Then

            With ddlWhareHouse
                .DataTextField = "ProductLevelName"
                .DataValueField = "ProductLevelID"
                .DataSource = t_Data
                .DataBind()
            End With

        End If
        ' The "--All--" entry gets value -1, which getDocument and getDocumentDetail treat as no
        ' shop filter because they filter only on values greater than -1.
        ddlWhareHouse.Items.Insert(0, "--All--")
        ddlWhareHouse.Items(0).Value = -1

    End Sub

    ''' <summary>
    ''' Lists active templates for document type 17. Each item's value joins two ids as
    ''' "templateid-templateshopid", which showReport and exportData split back apart.
    ''' </summary>
    Sub getTemplate()
        Dim t_Data As New DataTable
        Dim sql As String = ""
        sql = "SELECT templateid ,templateshopid ,templatename FROM documenttemplate WHERE TemplateStatus=1 AND documenttypeid=17"

        t_Data = objDB.List(sql, objCnn)
        ddlTemplateName.Items.Clear()

        If t_Data.Rows.Count > 0 Then

            For i As Integer = 0 To t_Data.Rows.Count - 1
                ddlTemplateName.Items.Insert(i, t_Data.Rows(i).Item("templatename").ToString)
                ddlTemplateName.Items(i).Value = t_Data.Rows(i).Item("templateid") & "-" & t_Data.Rows(i).Item("templateshopid")
            Next
        End If
        ' Inserting at index 0 moves every template down one place; "-1" is the value the callers
        ' test for to skip the template filter.
        ddlTemplateName.Items.Insert(0, "--All--")
        ddlTemplateName.Items(0).Value = "-1"
    End Sub

    ''' <summary>
    ''' Rebuilds the results table in resultText from the current filters: the template pair, the
    ''' two dates and the company, warehouse and export-status selections go to getDocument, and
    ''' each returned row becomes one table row.
    ''' </summary>
    Sub showReport()
        Dim t_Data As New DataTable
        Dim dateEnd As Date
        Dim dateStart As Date
        Dim str As New System.Text.StringBuilder
        str.Append("<table class=""adminlist""><thead><tr style=""height:30px;"">")
        str.Append("<th style=""width:3%;"">#</th>")
        str.Append("<th style=""width:2%;"">Status</th>")
        str.Append("<th nowrap=""nowrap"" style=""width:15%;"">Document Number</th>")
        str.Append("<th nowrap=""nowrap"" style=""width:15%;"">Document Date</th>")
        str.Append("<th nowrap=""nowrap"" style=""width:15%;"">Inventory</th>")
        str.Append("<th nowrap=""nowrap"" style=""width:15%;"">File Name</th>")
        str.Append("<th nowrap=""nowrap"" style=""width:15%;"">Export Date</th>")
        str.Append("<th nowrap=""nowrap"" style=""width:15%;"">TemplateName</th>")
        str.Append("</tr></thead>")

        Dim templateid As Integer
        Dim templateshopid As Integer
        Dim templateParts As String()


        ' *** get value from dropdown templatename ***
        If ddlTemplateName.SelectedValue <> "-1" Then
            ' A value such as "12-3" gives templateid 12 and templateshopid 3; the string parts
            ' convert implicitly to Integer.
            templateParts = ddlTemplateName.SelectedValue.Split("-")
            templateid = templateParts(0)
            templateshopid = templateParts(1)
        Else
            templateid = -1
            templateshopid = -1
        End If


        '--- get request from ddlDocument and date1,2 ---
        Try
            ' An impossible date, such as day 31 in a 30-day month, throws here, and the sub shows
            ' the error in lbMsg and exits leaving resultText unchanged.
            dateStart = New Date(CInt(RdoDocs_DdlYear.SelectedValue), CInt(RdoDocs_DdlMonth.SelectedValue), CInt(RdoDocs_DdlDay.SelectedValue))
        Catch ex As Exception
            lbMsg.Text = ex.Message
            Exit Sub
        End Try
        Try
            ' The end date is inclusive, because getDocument compares DocumentDate with <=.
            dateEnd = New Date(CInt(RdoDues_DdlYear.SelectedValue), CInt(RdoDues_DdlMonth.SelectedValue), CInt(RdoDues_DdlDay.SelectedValue))
        Catch ex As Exception
            lbMsg.Text = ex.Message
            Exit Sub
        End Try

        ' The warehouse and status selections are strings passed to Integer parameters and convert
        ' implicitly; the dates go through DbUtils.FormatDate because getDocument pastes them
        ' straight into the SQL.
        t_Data = getDocument(templateid, templateshopid, ddlCompany.SelectedValue, ddlWhareHouse.SelectedValue, DbUtils.FormatDate(dateStart), DbUtils.FormatDate(dateEnd), ddlDocumentStatus.SelectedValue)

        Dim runDocNum As String = ""
        Dim n As Integer
        ' With no rows the table keeps only its header and no tbody is written.
        If t_Data.Rows.Count > 0 Then
            str.Append("<tbody>")
            For n = 0 To t_Data.Rows.Count - 1

                str.Append("<tr>")
                ' The first column is a 1-based running count, not a database id.
                str.Append("<td>" & n + 1 & "")
                str.Append("</td>")


                ' A non-null filename means the document already has an export mapping row, so the
                ' status column shows a check image.
                If Not IsDBNull(t_Data.Rows(n).Item("filename")) Then
                    str.Append("<td><img src=""../Images/checkbl.gif"">")
                    str.Append("</td>")
                Else
                    str.Append("<td>-")
                    str.Append("</td>")
                End If

                ' Builds the displayed number from the type header, month, year and sequence
                ' number; see genDocNo for the layout.
                runDocNum = genDocNo(t_Data.Rows(n).Item("DocumentTypeHeader"), CInt(t_Data.Rows(n).Item("DocumentMonth")), CInt(t_Data.Rows(n).Item("DocumentYear")), CInt(t_Data.Rows(n).Item("DocumentNumber")))

                ' Text taken from the database is HTML-encoded before it goes into InnerHtml.
                str.Append("<td>" & Server.HtmlEncode(runDocNum) & "")
                str.Append("</td>")

                If Not IsDBNull(t_Data.Rows(n).Item("DocumentDate")) Then
                    Dim docDate As Date = CDate(t_Data.Rows(n).Item("DocumentDate"))
                    str.Append("<td>" & docDate.ToString("yyyy-MM-dd", InvC) & "")
                    str.Append("</td>")
                Else
                    str.Append("<td>")
                    str.Append("</td>")
                End If

                If Not IsDBNull(t_Data.Rows(n).Item("ProductLevelName")) Then
                    str.Append("<td>" & Server.HtmlEncode(t_Data.Rows(n).Item("ProductLevelName").ToString) & "")
                    str.Append("</td>")
                Else
                    str.Append("<td>")
                    str.Append("</td>")
                End If


                If Not IsDBNull(t_Data.Rows(n).Item("filename")) Then
                    str.Append("<td>" & Server.HtmlEncode(t_Data.Rows(n).Item("filename").ToString) & "")
                    str.Append("</td>")
                Else
                    str.Append("<td>-")
                    str.Append("</td>")
                End If

                If Not IsDBNull(t_Data.Rows(n).Item("insertdate")) Then
                    ' Format with "yyyy-MM-dd" uses the current culture, unlike the document date
                    ' above, which uses InvC.
                    str.Append("<td>" & Format(t_Data.Rows(n).Item("insertdate"), "yyyy-MM-dd") & "")
                    str.Append("</td>")
                Else
                    str.Append("<td>-")
                    str.Append("</td>")
                End If

                If Not IsDBNull(t_Data.Rows(n).Item("TemplateName")) Then
                    str.Append("<td>" & Server.HtmlEncode(t_Data.Rows(n).Item("TemplateName").ToString) & "")
                    str.Append("</td>")
                Else
                    str.Append("<td>")
                    str.Append("</td>")
                End If


            Next

            str.Append("</tbody>")
        End If
        str.Append("</table>")

        ' Replaces the whole table, so every call shows only the latest result.
        resultText.InnerHtml = str.ToString

    End Sub
    ''' <summary>
    ''' Builds the workbook from the detail query and records each matching document in
    ''' mapping_exportrequestdocument under the new file name, then sends the workbook as a
    ''' download. Both queries receive the same filters, so the recorded documents and the exported
    ''' lines come from the same selection.
    ''' </summary>
    Sub exportData()
        Dim dateEnd As Date
        Dim dateStart As Date

        Dim sbSql As New System.Text.StringBuilder
        Dim sbSqlDelete As New System.Text.StringBuilder
        Dim t_Dat As New DataTable
        Dim docdetail As New DataTable

        Dim templateid As Integer
        Dim templateshopid As Integer
        Dim templateParts As String()

        ' *** get value from dropdown templatename ***
        If ddlTemplateName.SelectedValue <> "-1" Then
            ' Parsed the same way as in showReport, so both build the same template filter.
            templateParts = ddlTemplateName.SelectedValue.Split("-")
            templateid = templateParts(0)
            templateshopid = templateParts(1)
        Else
            templateid = -1
            templateshopid = -1
        End If

        '--- get request from ddlDocument and date1,2 ---
        Try
            ' An impossible date makes the export show the error in lbMsg and exit with no file.
            dateStart = New Date(CInt(RdoDocs_DdlYear.SelectedValue), CInt(RdoDocs_DdlMonth.SelectedValue), CInt(RdoDocs_DdlDay.SelectedValue))
        Catch ex As Exception
            lbMsg.Text = ex.Message
            Exit Sub
        End Try
        Try
            dateEnd = New Date(CInt(RdoDues_DdlYear.SelectedValue), CInt(RdoDues_DdlMonth.SelectedValue), CInt(RdoDues_DdlDay.SelectedValue))
        Catch ex As Exception
            lbMsg.Text = ex.Message
            Exit Sub
        End Try

        t_Dat = getDocument(templateid, templateshopid, ddlCompany.SelectedValue, ddlWhareHouse.SelectedValue, DbUtils.FormatDate(dateStart), DbUtils.FormatDate(dateEnd), ddlDocumentStatus.SelectedValue)
        ' getDocumentDetail inner-joins detail lines, so a document with no lines is recorded as
        ' exported but adds no row to the sheet.
        docdetail = getDocumentDetail(templateid, templateshopid, ddlCompany.SelectedValue, ddlWhareHouse.SelectedValue, DbUtils.FormatDate(dateStart), DbUtils.FormatDate(dateEnd), ddlDocumentStatus.SelectedValue)
        Dim xlsContent As String = ""
        Dim dtNow As DateTime = Now
        ' The name is "DeliveryOrder_", a 14-digit year-to-second timestamp and ".xls". The same
        ' string goes into every mapping row and the download header.
        Dim fileNameofReport As String = "DeliveryOrder_" + dtNow.ToString("yyyyMMddHHmmss", InvC) + ".xls"

        Try

            ' Built before the document count is checked; if no detail lines match, the workbook
            ' has no Worksheet element.
            xlsContent = getWorksheets(docdetail, "data")
            ' With no matching documents nothing is written to the database or sent, and the page
            ' simply renders again with no message.
            If t_Dat.Rows.Count > 0 Then


                For i As Integer = 0 To t_Dat.Rows.Count - 1
                    ' Each document gets a delete and an insert keyed on documentid and shopid,
                    ' and the two lists are later sent as two batches.
                    sbSqlDelete.Append("DELETE FROM mapping_exportrequestdocument WHERE documentid=" & t_Dat.Rows(i).Item("documentid") & " AND shopid=" & t_Dat.Rows(i).Item("shopid") & ";" & vbNewLine)
                    sbSql.Append("INSERT INTO mapping_exportrequestdocument(documentid,shopid,filename,insertdate)VALUES(" & t_Dat.Rows(i).Item("documentid") & "," & t_Dat.Rows(i).Item("shopid") & ",'" & fileNameofReport & "'," & CLRUtility.Utilitys.FormatDate(dtNow) & ");" & vbNewLine)
                Next

                ' Every document row adds a delete, so this holds whenever rows exist. The deletes
                ' run first, so the following inserts replace any earlier mapping for these
                ' documents instead of adding to it.
                If sbSqlDelete.ToString <> "" Then
                    objDB.sqlExecute(sbSqlDelete.ToString, objCnn)
                    objDB.sqlExecute(sbSql.ToString, objCnn)
                End If


                ' Clearing output and headers keeps the page's own markup out of the downloaded
                ' file.
                Response.Clear()
                Response.ClearHeaders()
                ' The length is counted in the response's own encoding, so it matches the bytes
                ' Response.Write produces from the same string.
                Response.AddHeader("Content-Length", Response.ContentEncoding.GetByteCount(xlsContent).ToString())
                Response.ContentType = "text/plain"
                Response.AppendHeader("content-disposition", "attachment;filename=""" & fileNameofReport & """")
                Response.Write(xlsContent)
                ' Stops page processing so nothing more is appended after the workbook.
                Response.End()

            End If


        Catch ex As Exception
            lbMsg.Text = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Builds "header + MM + YY + / + six-digit number". Adding 100 and 1000000 before taking Right
    ''' pads with zeros: month 3 gives 103, so "03"; number 45 gives 1000045, so "000045". The year
    ''' keeps only its last two digits, and a number above 999999 keeps only its last six.
    ''' </summary>
    Function genDocNo(ByVal docHeader As String, ByVal docMonth As Integer, ByVal docYear As Integer, ByVal docNumber As Integer) As String
        Dim runMonth As String = ""
        Dim runYear As String = ""
        Dim runNumber As String = ""

        runMonth = 100 + docMonth
        runYear = docYear
        runNumber = 1000000 + docNumber
        Return docHeader & Right(runMonth, 2) & Right(runYear, 2) & "/" & Right(runNumber, 6)

    End Function

    ''' <summary>
    ''' Returns one row per document matching the filters, left-joined to its template and export
    ''' mapping, ordered by warehouse name and date. Status 1 keeps only unexported documents (null
    ''' filename), 2 only exported ones, and any other value applies no export filter.
    ''' </summary>
    Function getDocument(ByVal templateId As Integer, ByVal templateShopId As Integer, ByVal companyCode As String, ByVal WHShopId As Integer, ByVal startDate As String, ByVal endDate As String, ByVal statusExport As Integer) As DataTable

        Dim strSql As String = ""
        Dim shopIdSql As String = ""
        If WHShopId > -1 Then
            ' The unqualified shopid is resolved inside the shopextdata subquery, narrowing the
            ' company's shops to the one selected warehouse.
            shopIdSql = " and shopid=" & WHShopId
        End If
        ' The company filter runs through shopextdata; an empty company code matches only shops
        ' whose code is empty.
        strSql = "SELECT d.documentid,d.ShopID,d.DocumentDate,pl.ProductLevelName, dt.DocumentTypeHeader, d.DocumentMonth,d.DocumentYear,d.DocumentNumber,mpd.filename,mpd.insertdate,dtp.TemplateName FROM document d INNER JOIN productlevel pl ON d.ShopID=pl.ProductLevelID  INNER JOIN documenttype dt ON d.documenttypeid=dt.documenttypeid AND dt.langid=1 AND d.shopid=dt.shopid LEFT JOIN documenttemplate dtp ON d.fromtemplateid=dtp.Templateid AND d.fromtemplateshopid=dtp.Templateshopid LEFT JOIN mapping_exportrequestdocument mpd ON d.documentid=mpd.documentid AND d.ShopID=mpd.shopid WHERE d.documenttypeid = 17 And d.DocumentStatus = 2 And d.DocumentDate>=" & startDate & " And d.DocumentDate<=" & endDate & " AND d.ShopID IN(SELECT shopid FROM shopextdata WHERE companycode='" & MySqlHelper.EscapeString(companyCode) & "'" & shopIdSql & ")"


        Select Case statusExport
            Case 1
                strSql &= " AND mpd.filename IS NULL"
            Case 2
                strSql &= " AND mpd.filename IS NOT NULL"
        End Select


        ' Both ids must differ from -1. The condition is on the left-joined template, so documents
        ' without a template drop out whenever a template is chosen.
        If templateId <> -1 And templateShopId <> -1 Then
            strSql = strSql & " AND dtp.Templateid=" & templateId & " and Templateshopid=" & templateShopId
        End If
        strSql = strSql & " ORDER BY pl.ProductLevelName,d.DocumentDate"

        Return objDB.List(strSql, objCnn)

    End Function

    ''' <summary>
    ''' Same filters as getDocument, but one row per detail line, with material, unit, quantity and
    ''' the Storerkey and customercode columns built in SQL for getWorksheets. The filters must stay
    ''' the same in both methods, or the workbook and the mapping rows would cover different
    ''' documents.
    ''' </summary>
    Function getDocumentDetail(ByVal templateId As Integer, ByVal templateShopId As Integer, ByVal companyCode As String, ByVal WHShopId As Integer, ByVal startDate As String, ByVal endDate As String, ByVal statusExport As Integer) As DataTable

        Dim strSql As String = ""
        Dim shopIdSql As String = ""
        If WHShopId > -1 Then
            shopIdSql = " and shopid=" & WHShopId
        End If
        strSql = "SELECT d.documentid,d.ShopID,d.DocumentDate,pl.ProductLevelName, dt.DocumentTypeHeader, d.DocumentMonth,d.DocumentYear,d.DocumentNumber,mpd.filename,mpd.insertdate,dtp.TemplateName,m.MaterialCode,m.MaterialName,dd.UnitName,dd.ProductAmount, CONCAT(st.WHShopCode,'-',st.CompanyCode)AS customercode,CONCAT('BRITETIX','-',st.CompanyCode)AS Storerkey FROM document d INNER JOIN docdetail dd ON d.documentid=dd.DocumentID AND d.ShopID=dd.ShopID  INNER JOIN materials m ON dd.ProductID=m.MaterialID INNER JOIN productlevel pl ON d.ShopID=pl.ProductLevelID  INNER JOIN shopextdata st  ON pl.ProductLevelID=st.ShopID INNER JOIN documenttype dt ON d.documenttypeid=dt.documenttypeid AND dt.langid=1 AND d.shopid=dt.shopid LEFT JOIN documenttemplate dtp ON d.fromtemplateid=dtp.Templateid AND d.fromtemplateshopid=dtp.Templateshopid LEFT JOIN mapping_exportrequestdocument mpd ON d.documentid=mpd.documentid AND d.ShopID=mpd.shopid WHERE d.documenttypeid = 17 And d.DocumentStatus = 2 And d.DocumentDate>=" & startDate & " And d.DocumentDate<=" & endDate & " AND d.ShopID IN(SELECT shopid FROM shopextdata WHERE companycode='" & MySqlHelper.EscapeString(companyCode) & "'" & shopIdSql & ")"

        Select Case statusExport
            Case 1
                strSql &= " AND mpd.filename IS NULL"
            Case 2
                strSql &= " AND mpd.filename IS NOT NULL"
        End Select


        If templateId <> -1 And templateShopId <> -1 Then
            strSql = strSql & " AND dtp.Templateid=" & templateId & " and Templateshopid=" & templateShopId
        End If
        ' Adding MaterialCode to the order keeps each document's lines sorted within it in the
        ' sheet.
        strSql = strSql & " ORDER BY pl.ProductLevelName,d.DocumentDate,m.MaterialCode"

        Return objDB.List(strSql, objCnn)

    End Function

#Region "*** function for dropdownlist date ***"
    '========= Date ===========
    Sub ShowYear(ByVal selYear As Integer)
        ' With selYear 0 every year from the helper is added; any other value adds only the
        ' matching year, or leaves the list empty when none matches.
        RdoDocs_DdlYear.Items.Clear()
        Dim dt As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Year(langid, 3)
        If dt.Count > 0 Then
            If selYear = 0 Then
                For i As Integer = 0 To dt.Count - 1
                    Dim lst As New ListItem
                    lst.Text = dt(i).Text
                    lst.Value = dt(i).Value
                    RdoDocs_DdlYear.Items.Add(lst)
                Next
            Else
                For i As Integer = 0 To dt.Count - 1
                    If selYear = dt(i).Value Then
                        Dim lst As New ListItem
                        lst.Text = dt(i).Text
                        lst.Value = dt(i).Value
                        RdoDocs_DdlYear.Items.Add(lst)
                        Exit For
                    End If
                Next
            End If

        End If
    End Sub
    Sub ShowDueYear()
        ' The end-date lists always get every item; unlike the start-date subs, these take no
        ' selection argument.
        RdoDues_DdlYear.Items.Clear()
        Dim dt As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Year(langid, 3)
        If dt.Count > 0 Then
            For i As Integer = 0 To dt.Count - 1
                Dim lst As New ListItem
                lst.Text = dt(i).Text
                lst.Value = dt(i).Value
                RdoDues_DdlYear.Items.Add(lst)
            Next

        End If
    End Sub
    Sub ShowMonth(ByVal selMonth As Integer)
        RdoDocs_DdlMonth.Items.Clear()
        Dim dt As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Month(langid)
        If dt.Count > 0 Then
            If selMonth = 0 Then
                For i As Integer = 0 To dt.Count - 1
                    Dim lst As New ListItem
                    lst.Text = dt(i).Text
                    lst.Value = dt(i).Value
                    RdoDocs_DdlMonth.Items.Add(lst)
                Next
            Else
                For i As Integer = 0 To dt.Count - 1
                    If selMonth = dt(i).Value Then
                        Dim lst As New ListItem
                        lst.Text = dt(i).Text
                        lst.Value = dt(i).Value
                        RdoDocs_DdlMonth.Items.Add(lst)
                        Exit For
                    End If
                Next
            End If

        End If
    End Sub
    Sub ShowDueMonth()
        RdoDues_DdlMonth.Items.Clear()
        Dim dt As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Month(langid)
        If dt.Count > 0 Then
            For i As Integer = 0 To dt.Count - 1
                Dim lst As New ListItem
                lst.Text = dt(i).Text
                lst.Value = dt(i).Value
                RdoDues_DdlMonth.Items.Add(lst)
            Next

        End If
    End Sub
    Sub ShowDay(ByVal selDay As Integer)
        RdoDocs_DdlDay.Items.Clear()
        ' Days come without regard to month or year, so the lists allow dates that New Date
        ' rejects.
        Dim dt As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Day(langid)
        If dt.Count > 0 Then
            If selDay = 0 Then
                For i As Integer = 0 To dt.Count - 1
                    Dim lst As New ListItem
                    lst.Text = dt(i).Text
                    lst.Value = dt(i).Value
                    RdoDocs_DdlDay.Items.Add(lst)
                Next
            Else
                For i As Integer = 0 To dt.Count - 1
                    If selDay = dt(i).Value Then
                        Dim lst As New ListItem
                        lst.Text = dt(i).Text
                        lst.Value = dt(i).Value
                        RdoDocs_DdlDay.Items.Add(lst)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
    Sub ShowDueDay()
        RdoDues_DdlDay.Items.Clear()
        Dim dt As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Day(langid)
        If dt.Count > 0 Then

            For i As Integer = 0 To dt.Count - 1
                Dim lst As New ListItem
                lst.Text = dt(i).Text
                lst.Value = dt(i).Value
                RdoDues_DdlDay.Items.Add(lst)
            Next
        End If
    End Sub
#End Region

#Region "Create Worksheet"
    ''' <summary>
    ''' Returns a full SpreadsheetML workbook: a header row and then one row per detail line, each
    ''' cell typed String, quantity and date included. The SO# column is always empty. Text fields
    ''' pass through SecurityElement.Escape so markup characters stay valid XML; with no rows the
    ''' result is the styled workbook with no worksheet.
    ''' </summary>
    Function getWorksheets(ByVal dtData As DataTable, ByVal sheetName As String) As String

        Dim worksheetsXML As New StringBuilder

        ' Add rows containing data values.
        If dtData.Rows.Count > 0 Then
            worksheetsXML.Append("<Worksheet ss:Name=""" & sheetName & """>")
            worksheetsXML.Append(Environment.NewLine & "<Table>")
            ' Header row.
            worksheetsXML.Append(Environment.NewLine & "<Row>")

            worksheetsXML.Append("<Cell><Data ss:Type=""String"">Storerkey</Data></Cell>")
            worksheetsXML.Append("<Cell><Data ss:Type=""String"">SO#</Data></Cell>")
            worksheetsXML.Append("<Cell><Data ss:Type=""String"">Customer_code</Data></Cell>")
            worksheetsXML.Append("<Cell><Data ss:Type=""String"">Sku/Code</Data></Cell>")
            worksheetsXML.Append("<Cell><Data ss:Type=""String"">Article</Data></Cell>")
            worksheetsXML.Append("<Cell><Data ss:Type=""String"">UOM</Data></Cell>")
            worksheetsXML.Append("<Cell><Data ss:Type=""String"">QTY ORDER</Data></Cell>")
            worksheetsXML.Append("<Cell><Data ss:Type=""String"">OrderDate</Data></Cell>")
            worksheetsXML.Append("<Cell><Data ss:Type=""String"">Costumer Name</Data></Cell>")

            worksheetsXML.Append("</Row>")

            For rowDetail As Integer = 0 To dtData.Rows.Count - 1
                worksheetsXML.Append(Environment.NewLine & "<Row>")
                'Add cell content.
                worksheetsXML.Append("<Cell><Data ss:Type=""String"">" + System.Security.SecurityElement.Escape(dtData.Rows(rowDetail).Item("Storerkey").ToString) + "</Data></Cell>")
                worksheetsXML.Append("<Cell><Data ss:Type=""String""></Data></Cell>")
                worksheetsXML.Append("<Cell><Data ss:Type=""String"">" + System.Security.SecurityElement.Escape(dtData.Rows(rowDetail).Item("Customercode").ToString) + "</Data></Cell>")
                worksheetsXML.Append("<Cell><Data ss:Type=""String"">" + System.Security.SecurityElement.Escape(dtData.Rows(rowDetail).Item("MaterialCode").ToString) + "</Data></Cell>")
                worksheetsXML.Append("<Cell><Data ss:Type=""String"">" + System.Security.SecurityElement.Escape(dtData.Rows(rowDetail).Item("MaterialName").ToString) + "</Data></Cell>")
                worksheetsXML.Append("<Cell><Data ss:Type=""String"">" + System.Security.SecurityElement.Escape(dtData.Rows(rowDetail).Item("UnitName").ToString) + "</Data></Cell>")
                ' Written without escaping, as the quantity's ToString output.
                worksheetsXML.Append("<Cell><Data ss:Type=""String"">" + dtData.Rows(rowDetail).Item("ProductAmount").ToString + "</Data></Cell>")
                ' CDate here throws on a null document date; the exception reaches exportData's
                ' Catch and ends up in lbMsg.
                Dim docDate As Date = CDate(dtData.Rows(rowDetail).Item("documentdate"))
                worksheetsXML.Append("<Cell><Data ss:Type=""String"">" + docDate.ToString("yyyy-MM-dd", InvC) + "</Data></Cell>")
                worksheetsXML.Append("<Cell><Data ss:Type=""String"">" + System.Security.SecurityElement.Escape(dtData.Rows(rowDetail).Item("productlevelname").ToString) + "</Data></Cell>")

                worksheetsXML.Append("</Row>")
            Next

            worksheetsXML.Append(Environment.NewLine & "</Table>")
            worksheetsXML.Append(Environment.NewLine & "</Worksheet>")
        End If


        ' Get the template workbook and add the
        ' worksheet data.
        Dim workbookTemplateXML As String = getWorkbookTemplate()
        ' The worksheet text is the format argument, not part of the format string, so braces in
        ' the data cannot break String.Format.
        Return String.Format(workbookTemplateXML, worksheetsXML.ToString())

    End Function

    ''' <summary>
    ''' Returns the workbook header and styles, ending in a literal {0} placeholder for the
    ''' worksheet XML.
    ''' </summary>
    Private Function getWorkbookTemplate() As String
        Dim sbSS As New System.Text.StringBuilder(818)
        ' AppendFormat is used only to add line breaks; any other brace in these literals would
        ' make it throw.
        sbSS.AppendFormat("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>{0}", Environment.NewLine)
        sbSS.AppendFormat("<?mso-application progid=""Excel.Sheet""?>{0}", Environment.NewLine)
        sbSS.AppendFormat("<Workbook xmlns=""urn:schemas-microsoft-com:office:spreadsheet""{0}", Environment.NewLine)
        sbSS.AppendFormat(" xmlns:o=""urn:schemas-microsoft-com:office:office""{0}", Environment.NewLine)
        sbSS.AppendFormat(" xmlns:x=""urn:schemas-microsoft-com:office:excel""{0}", Environment.NewLine)
        sbSS.AppendFormat(" xmlns:ss=""urn:schemas-microsoft-com:office:spreadsheet""{0}", Environment.NewLine)
        sbSS.AppendFormat(" xmlns:html=""http://www.w3.org/TR/REC-html40"">{0}", Environment.NewLine)
        sbSS.AppendFormat(" <Styles>{0}", Environment.NewLine)
        sbSS.AppendFormat("  <Style ss:ID=""Default"" ss:Name=""Normal"">{0}", Environment.NewLine)
        sbSS.AppendFormat("   <Alignment ss:Vertical=""Bottom""/>{0}", Environment.NewLine)
        sbSS.AppendFormat("   <Borders/>{0}", Environment.NewLine)
        sbSS.AppendFormat("   <Font ss:FontName=""Calibri"" x:Family=""Swiss"" ss:Size=""11"" ss:Color=""#000000""/>{0}", Environment.NewLine)
        sbSS.AppendFormat("   <Interior/>{0}", Environment.NewLine)
        sbSS.AppendFormat("   <NumberFormat/>{0}", Environment.NewLine)
        sbSS.AppendFormat("   <Protection/>{0}", Environment.NewLine)
        sbSS.AppendFormat("  </Style>{0}", Environment.NewLine)
        sbSS.AppendFormat("  <Style ss:ID=""s62"">{0}", Environment.NewLine)
        sbSS.AppendFormat("   <Font ss:FontName=""Calibri"" x:Family=""Swiss"" ss:Size=""11"" ss:Color=""#000000""{0}", Environment.NewLine)
        sbSS.AppendFormat("    ss:Bold=""1""/>{0}", Environment.NewLine)
        sbSS.AppendFormat("  </Style>{0}", Environment.NewLine)
        sbSS.AppendFormat("  <Style ss:ID=""s63"">{0}", Environment.NewLine)
        sbSS.AppendFormat("   <NumberFormat ss:Format=""Short Date""/>{0}", Environment.NewLine)
        sbSS.AppendFormat("  </Style>{0}", Environment.NewLine)
        sbSS.AppendFormat("  <Style ss:ID=""s64""><Font ss:FontName=""Calibri"" x:Family=""Swiss"" ss:Size=""11"" ss:Color=""#FF0000""/></Style>{0}", Environment.NewLine)
        sbSS.AppendFormat(" </Styles>{0}", Environment.NewLine)
        ' Plain Append keeps {0} intact for the later String.Format in getWorksheets.
        sbSS.Append("{0}</Workbook>")

        Return sbSS.ToString()
    End Function
#End Region

    ''' <summary>
    ''' Reloads only the warehouse list for the new company; the table keeps its old rows until Show
    ''' is clicked.
    ''' </summary>
    Protected Sub ddlCompany_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlCompany.SelectedIndexChanged
        getWHShop(ddlCompany.SelectedValue)
    End Sub

    Protected Sub btnShowReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowReport.Click
        showReport()
    End Sub

    ''' <summary>
    ''' On success the response ends inside exportData; on failure the page renders again with the
    ''' error in lbMsg.
    ''' </summary>
    Protected Sub btnExportData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExportData.Click
        exportData()
    End Sub

End Class
