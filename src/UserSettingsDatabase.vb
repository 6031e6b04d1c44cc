' Keeps string settings as key/value rows in a SQLite file beside the executable. The constructor
' builds the connection string, then creates the file and table if missing. SaveSetting and
' GetSetting each open their own short-lived connection, so no connection is shared between calls.
Imports System.Data.SQLite
Imports System.IO

Public Class UserSettingsDatabase
    Private connectionString As String

    Public Sub New()
        ' Get the directory path of the executable
        Dim executableDirectory As String = Path.GetDirectoryName(Application.ExecutablePath)
        Dim databaseFileName As String = "user_data.db"
        Dim databaseFilePath As String = Path.Combine(executableDirectory, databaseFileName)

        ' This must be assigned before InitializeDatabase runs, because GetDatabaseFilePath reads
        ' the path back out of it.
        connectionString = $"Data Source={databaseFilePath};Version=3;"
        InitializeDatabase()
    End Sub

    Private Sub InitializeDatabase()
        If Not File.Exists(GetDatabaseFilePath()) Then
            SQLiteConnection.CreateFile(GetDatabaseFilePath())
        End If

        Using connection As New SQLiteConnection(connectionString)
            connection.Open()

            ' IF NOT EXISTS lets this run on every construction, and the primary key allows one
            ' row per Key.
            Dim createTableQuery As String = "CREATE TABLE IF NOT EXISTS UserSettings (Key TEXT PRIMARY KEY, Value TEXT)"
            Using command As New SQLiteCommand(createTableQuery, connection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub SaveSetting(key As String, value As String)
        Using connection As New SQLiteConnection(connectionString)
            connection.Open()

            ' REPLACE removes any row with the same Key before inserting, so saving an existing
            ' key overwrites it.
            Dim insertQuery As String = "REPLACE INTO UserSettings (Key, Value) VALUES (@key, @value)"
            Using command As New SQLiteCommand(insertQuery, connection)
                command.Parameters.AddWithValue("@key", key)
                command.Parameters.AddWithValue("@value", value)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function GetSetting(key As String) As String
        Using connection As New SQLiteConnection(connectionString)
            connection.Open()

            Dim selectQuery As String = "SELECT Value FROM UserSettings WHERE Key = @key"
            Using command As New SQLiteCommand(selectQuery, connection)
                command.Parameters.AddWithValue("@key", key)
                Dim result As Object = command.ExecuteScalar()
                ' ExecuteScalar gives Nothing when no row matches, so an unknown key returns
                ' Nothing.
                Return If(result IsNot Nothing, result.ToString(), Nothing)
            End Using
        End Using
    End Function

    Private Function GetDatabaseFilePath() As String
        ' This takes the text between the first '=' and the first ';', so "Data
        ' Source=C:\a.db;Version=3;" yields "C:\a.db".
        Dim startIndex As Integer = connectionString.IndexOf("="c) + 1
        Dim endIndex As Integer = connectionString.IndexOf(";"c)
        Return connectionString.Substring(startIndex, endIndex - startIndex)
    End Function
End Class
