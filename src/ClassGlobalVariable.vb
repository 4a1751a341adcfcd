''' <summary>
''' Holds one database helper and one open MySQL connection, both set once by the constructor, for
''' use by other code.
''' </summary>
Friend Class ClassGlobalVariable
    
    Friend POSDBUtil As POSMySQL.POSControl.CDBUtil
    Friend POSConn As MySql.Data.MySqlClient.MySqlConnection

    Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection)
        Me.POSDBUtil = dbUtil
        Me.POSConn = conn
    End Sub

End Class
