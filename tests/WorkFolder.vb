Imports System.Data.SQLite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A new temporary folder made the working folder, holding a copy of the shipped loggerData.db
''' unless told not to, for Form1.OpenDB to find.
''' </summary>
Public Class WorkFolder
    Implements IDisposable

    Private ReadOnly previous As String = Environment.CurrentDirectory
    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())

    Public Sub New(Optional withDatabase As Boolean = True)
        IO.Directory.CreateDirectory(Folder)
        If withDatabase Then
            IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "loggerData.db"), IO.Path.Combine(Folder, "loggerData.db"))
        End If
        Environment.CurrentDirectory = Folder
    End Sub

    ''' <summary>Each row of the query, its columns joined by "|".</summary>
    Public Function Rows(sql As String) As List(Of String)
        Dim result As New List(Of String)
        Using connection As New SQLiteConnection("Data Source=" & IO.Path.Combine(Folder, "loggerData.db"))
            connection.Open()
            Using command As SQLiteCommand = connection.CreateCommand()
                command.CommandText = sql
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim values(reader.FieldCount - 1) As Object
                        reader.GetValues(values)
                        result.Add(String.Join("|", values))
                    End While
                End Using
            End Using
        End Using
        Return result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = previous
        IO.Directory.Delete(Folder, True)
    End Sub
End Class
