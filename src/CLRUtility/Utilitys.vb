Imports System.Globalization

Namespace CLRUtility

    Public Class Utilitys

        ''' <summary>
        ''' A complete, quoted SQL datetime literal ('yyyy-MM-dd HH:mm:ss') of the moment.
        ''' </summary>
        Public Shared Function FormatDate(ByVal value As Date) As String
            Return "'" & value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
        End Function

    End Class

End Namespace
