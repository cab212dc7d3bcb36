Imports System.Collections.Specialized
Imports System.Linq
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Drives the delivery order page over HTTP as a browser does: it opens the page, then posts the
''' form back with its hidden fields, the value each select shows and the changes a user makes.
''' </summary>
Public Class PageClient
    Public Shared ReadOnly Url As String = If(Environment.GetEnvironmentVariable("PAGE_URL"), "http://127.0.0.1:8080/deliveryorderexporttoexcel.aspx")

    Public Body As String
    Public Headers As WebHeaderCollection

    Public Sub Open()
        Using wc As New WebClient With {.Encoding = Encoding.UTF8}
            Body = wc.DownloadString(Url)
            Headers = wc.ResponseHeaders
        End Using
    End Sub

    ''' <summary>
    ''' Posts the form back; changes are pairs of a field name and the value the user gives it.
    ''' </summary>
    Public Sub Post(ParamArray changes As String())
        Dim form As New NameValueCollection
        For Each m As Match In Regex.Matches(Body, "<input type=""hidden"" name=""([^""]+)""[^>]*value=""([^""]*)""")
            form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For Each m As Match In Regex.Matches(Body, "<select name=""([^""]+)""")
            form(m.Groups(1).Value) = Selected(m.Groups(1).Value)
        Next
        For i As Integer = 0 To changes.Length - 1 Step 2
            form(changes(i)) = changes(i + 1)
        Next
        Using wc As New WebClient With {.Encoding = Encoding.UTF8}
            Body = Encoding.UTF8.GetString(wc.UploadValues(Url, form))
            Headers = wc.ResponseHeaders
        End Using
    End Sub

    Private Function OptionMatches(name As String) As MatchCollection
        Dim list As String = Regex.Match(Body, "<select name=""" & name & """[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        Return Regex.Matches(list, "<option( selected=""selected"")? value=""([^""]*)"">([^<]*)</option>")
    End Function

    ''' <summary>
    ''' A select's options as "value=text", in order.
    ''' </summary>
    Public Function Options(name As String) As String()
        Return OptionMatches(name).Cast(Of Match).Select(Function(m) m.Groups(2).Value & "=" & m.Groups(3).Value).ToArray()
    End Function

    ''' <summary>
    ''' The value a select shows: the selected option, else the first.
    ''' </summary>
    Public Function Selected(name As String) As String
        Dim all = OptionMatches(name).Cast(Of Match)()
        Return If(all.FirstOrDefault(Function(m) m.Groups(1).Success), all.First()).Groups(2).Value
    End Function

    Public ReadOnly Property Table As String
        Get
            Return Regex.Match(Body, "<div id=""resultText"">(.*?)</div>", RegexOptions.Singleline).Groups(1).Value
        End Get
    End Property

    Public ReadOnly Property DocumentNumbers As String()
        Get
            Return Regex.Matches(Table, "<td>(D[OX]\d{4}/\d{6})</td>").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToArray()
        End Get
    End Property
End Class
