Imports System.Configuration
Imports System.Data
Imports MySql.Data.MySqlClient

Namespace POSMySQL.POSControl

    ''' <summary>
    ''' Database access for the page: opens the connection that web.config names, lists a query's
    ''' rows and runs statements.
    ''' </summary>
    Public Class CDBUtil

        ''' <summary>
        ''' Opens the connection before returning it, so List and sqlExecute can use it straight
        ''' away; the caller owns it and must close it. If web.config has no "InventoryDB" entry,
        ''' reading ConnectionString throws.
        ''' </summary>
        Public Function EstablishConnection() As MySqlConnection
            Dim cnn As New MySqlConnection(ConfigurationManager.ConnectionStrings("InventoryDB").ConnectionString)
            cnn.Open()
            Return cnn
        End Function

        ''' <summary>
        ''' Fill adds one table row per result row, so a query with no rows gives an empty table.
        ''' </summary>
        Public Function List(ByVal sql As String, ByVal cnn As MySqlConnection) As DataTable
            Dim t_Data As New DataTable
            Using adapter As New MySqlDataAdapter(sql, cnn)
                adapter.Fill(t_Data)
            End Using
            Return t_Data
        End Function

        ''' <summary>
        ''' Returns the number of rows the statement changed; the connection must already be open.
        ''' </summary>
        Public Function sqlExecute(ByVal sql As String, ByVal cnn As MySqlConnection) As Integer
            Using cmd As New MySqlCommand(sql, cnn)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

    End Class

End Namespace
