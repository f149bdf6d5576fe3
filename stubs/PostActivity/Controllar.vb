' Stand-in for the maker's Controllar data library (not to be had): runs SQL on the program's own database,
' reached the way 002's mdlData.ConnectionString does with no path given: MySQL (server from
' <exe>\Config\config.xml, port from <exe>\Settings\MySqlPort.ini or 3306) for a database name such as
' "TDSMain", Jet for a name ending in ".mdb" (a file beside the exe). The year argument is not used.
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Xml
Imports MySql.Data.MySqlClient

Namespace Controllar
    Public Class CTRL_General
        Public Function ExecuteNonQuery(sql As String, fYear As Integer, database As String) As Integer
            Using connection As DbConnection = ProgramDatabase.Connect(database)
                Using command As DbCommand = connection.CreateCommand()
                    command.CommandText = sql
                    Return command.ExecuteNonQuery()
                End Using
            End Using
        End Function
    End Class

    Public Class CTRL_GetDataSet
        Public Function GetDataSet(sql As String, fYear As Integer, tableName As String, database As String) As DataSet
            Dim data As New DataSet()
            Using connection As DbConnection = ProgramDatabase.Connect(database)
                Dim adapter As DbDataAdapter
                If TypeOf connection Is MySqlConnection Then
                    adapter = New MySqlDataAdapter()
                Else
                    adapter = New OleDbDataAdapter()
                End If
                adapter.SelectCommand = connection.CreateCommand()
                adapter.SelectCommand.CommandText = sql
                adapter.Fill(data, tableName)
            End Using
            Return data
        End Function
    End Class

    Friend Module ProgramDatabase
        ' An open connection to the database named.
        Friend Function Connect(database As String) As DbConnection
            Dim folder As String = Application.StartupPath
            Dim connection As DbConnection
            If (database & "").EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) Then
                connection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;user id=admin;Jet OLEDB:Database Password=<db-password>;Data Source=" & Path.Combine(folder, database))
            Else
                Dim config As New XmlDocument()
                config.Load(Path.Combine(folder, "Config", "config.xml"))
                Dim server As String = config.GetElementsByTagName("ServerName")(0).InnerText
                Dim port As String = "3306"
                Dim portFile As String = Path.Combine(folder, "Settings", "MySqlPort.ini")
                If File.Exists(portFile) Then port = File.ReadAllLines(portFile)(0).Trim()
                connection = New MySqlConnection("Server=" & server & ";Port=" & port & ";Database=" & database & ";UID=root;Password=<mysql-password>;max pool size = 100;")
            End If
            connection.Open()
            Return connection
        End Function
    End Module
End Namespace
