Imports System.Data.SqlClient

Friend Module DB

    Public Sub ExecuteCommand(ByVal Command As String, Optional ByVal connectionString As String = "")
        If Command.Contains("ur.php") Or Command.Contains("urchin.js") Or Command.Contains("script src") Then
            ZenvoTix.Email.Email.OdeslatEmailAutoSMTP("info@mail.example", "alerts@mail.example", "DB Info", connectionString & vbNewLine & vbNewLine & Command)
            Exit Sub
        End If

        If connectionString = "" Then connectionString = Init.getDB
        Dim myConnection As New SqlConnection(connectionString)
        Dim myCommand As New SqlCommand(Command, myConnection)
        myConnection.Open()
        myCommand.ExecuteNonQuery()
        myConnection.Close()
    End Sub


    Public Function ExecuteSelectCommand(ByVal Command As String, Optional ByVal connectionString As String = "") As DataTable
        If connectionString = "" Then connectionString = Init.getDB

        Dim myConnection As New SqlConnection(connectionString)
        myConnection.Open()
        Dim myAdapter As New SqlDataAdapter
        myAdapter.SelectCommand = New SqlCommand(Command, myConnection)

        Dim dt As New DataTable
        Try
            myAdapter.Fill(dt)
        Catch ex As Exception

        End Try
        myConnection.Close()
        Return dt
    End Function

End Module
