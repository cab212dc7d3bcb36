Imports System.Globalization

Namespace DbUtilsModule

    Public Class DbUtils

        ''' <summary>
        ''' A complete, quoted SQL date literal ('yyyy-MM-dd') of the day, to compare with a DATE
        ''' column.
        ''' </summary>
        Public Shared Function FormatDate(ByVal value As Date) As String
            Return "'" & value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "'"
        End Function

    End Class

End Namespace
