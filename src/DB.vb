Imports System.Data.SqlClient

''' <summary>
''' Both helpers fall back to the connection string from Init.getDB when connectionString is left
''' empty.
''' </summary>
Friend Module DB

    Public Sub ExecuteCommand(ByVal Command As String, Optional ByVal connectionString As String = "", Optional ByVal Parameters As SqlParameter() = Nothing)
        Dim sValues As String = Command
        If Parameters IsNot Nothing Then sValues &= String.Concat(Parameters.Select(Function(p) Convert.ToString(p.Value)))
        ' The check joins the command text and every parameter value with no separator and
        ' searches them case-sensitively. If any of the three markers appears, the statement is
        ' not run, and an email with the connection string and command is sent instead. The check
        ' runs before the default connection string is applied, so an omitted one is sent empty.
        If sValues.Contains("ur.php") Or sValues.Contains("urchin.js") Or sValues.Contains("script src") Then
            ZenvoTix.Email.Email.OdeslatEmailAutoSMTP("info@mail.example", "alerts@mail.example", "DB Info", connectionString & vbNewLine & vbNewLine & Command)
            Exit Sub
        End If

        If connectionString = "" Then connectionString = Init.getDB
        Dim myConnection As New SqlConnection(connectionString)
        Dim myCommand As New SqlCommand(Command, myConnection)
        If Parameters IsNot Nothing Then myCommand.Parameters.AddRange(Parameters)
        ' Open sits outside the Try, so a failed open throws without reaching Close. Once the
        ' connection is open, the Finally closes it whether the statement succeeds or throws.
        myConnection.Open()
        Try
            myCommand.ExecuteNonQuery()
        Finally
            myConnection.Close()
        End Try
    End Sub


    ''' <summary>
    ''' No content check is made here. Fill leaves the already-open connection open, so the Finally
    ''' must close it. A query with no rows returns an empty DataTable.
    ''' </summary>
    Public Function ExecuteSelectCommand(ByVal Command As String, Optional ByVal connectionString As String = "", Optional ByVal Parameters As SqlParameter() = Nothing) As DataTable
        If connectionString = "" Then connectionString = Init.getDB

        Dim myConnection As New SqlConnection(connectionString)
        myConnection.Open()
        Dim myAdapter As New SqlDataAdapter
        myAdapter.SelectCommand = New SqlCommand(Command, myConnection)
        If Parameters IsNot Nothing Then myAdapter.SelectCommand.Parameters.AddRange(Parameters)

        Dim dt As New DataTable
        Try
            myAdapter.Fill(dt)
        Finally
            myConnection.Close()
        End Try
        Return dt
    End Function

End Module
