Imports System.Collections.Generic
Imports System.Globalization

Namespace ClsWebInventory

    ''' <summary>
    ''' One entry of a date drop-down list.
    ''' </summary>
    Public Class DropDownListDate_Data
        Public Property Text As String
        Public Property Value As String
    End Class

    Namespace Shops

        ''' <summary>
        ''' The entries of the year, month and day drop-down lists. langid 1, the page's language,
        ''' is English.
        ''' </summary>
        Public Class DropDownListDate

            ''' <summary>
            ''' The current year and the given number of years before it, newest first.
            ''' </summary>
            Public Shared Function Year(ByVal langId As Integer, ByVal yearsBack As Integer) As List(Of DropDownListDate_Data)
                Dim dt As New List(Of DropDownListDate_Data)
                For y As Integer = Now.Year To Now.Year - yearsBack Step -1
                    dt.Add(New DropDownListDate_Data With {.Text = y.ToString, .Value = y.ToString})
                Next
                Return dt
            End Function

            Public Shared Function Month(ByVal langId As Integer) As List(Of DropDownListDate_Data)
                Dim dt As New List(Of DropDownListDate_Data)
                For m As Integer = 1 To 12
                    dt.Add(New DropDownListDate_Data With {.Text = CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(m), .Value = m.ToString})
                Next
                Return dt
            End Function

            Public Shared Function Day(ByVal langId As Integer) As List(Of DropDownListDate_Data)
                Dim dt As New List(Of DropDownListDate_Data)
                For d As Integer = 1 To 31
                    dt.Add(New DropDownListDate_Data With {.Text = d.ToString, .Value = d.ToString})
                Next
                Return dt
            End Function

        End Class

    End Namespace

End Namespace
