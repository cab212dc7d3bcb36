Imports System.Data
Imports Xunit

''' <summary>
''' Rules of the page that the jobs rest on, where a fault could slip past the page tests.
''' </summary>
Public Class PageRuleTests
    Private ReadOnly page As New Inventory_DeliveryOrderExportToExcel

    <Fact>
    Public Sub DocumentNumberKeepsTheLastSixDigits()
        Assert.Equal("DO1126/234567", page.genDocNo("DO", 11, 2026, 1234567))
    End Sub

    <Fact>
    Public Sub WorkbookWithoutDetailRowsHoldsOnlyTheStyles()
        Dim xls As String = page.getWorksheets(New DataTable, "data")
        Assert.DoesNotContain("<Worksheet", xls)
        Assert.EndsWith(" </Styles>" & Environment.NewLine & "</Workbook>", xls)
    End Sub
End Class
