' Calls a stored procedure, serializes every table it returns to indented JSON and appends that
' text to a file. main must fill the shared Parameters object first, because try_get_jsonstring
' builds its connection from Parameters.Connectionstring_EDOKA.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Data.SqlClient

Namespace Tester
Module Module1
    Dim Parameters As New clsParams

    Sub main()
        Parameters.get_params()
        try_get_jsonstring()
    End Sub
    Private Function try_get_jsonstring()
        Dim oConnection As SqlConnection
        Dim oCommand As New SqlClient.SqlCommand
        Dim jsonstring As String
        Dim StoredProcResults As New DataTable
        Dim dsResults As New DataSet
        ' The adapter keeps a reference to this command, so settings made below still apply when
        ' Fill runs, and Fill opens and closes the connection itself.
        Dim objAdapter As New SqlDataAdapter(oCommand)

        oConnection = New SqlConnection(Parameters.Connectionstring_EDOKA)

        'Instantiate the command to be executed:
        oCommand.CommandText = "dbo.Get_OnBase_Parameters"
        oCommand.Parameters.Add("dokumentid", "")
        oCommand.CommandType = CommandType.StoredProcedure
        oCommand.Connection = oConnection

        Try

            objAdapter.Fill(dsResults)

            jsonstring = JsonConvert.SerializeObject(dsResults, Newtonsoft.Json.Formatting.Indented)
            ' True appends, so each run adds another JSON document to the file.
            Dim txtfilewriter As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter("k:\edoka\jsonoutput.text", True)
            txtfilewriter.Write(jsonstring)
            txtfilewriter.Close()
            Return dsResults
        Catch ex As Exception
        Finally
            oCommand.Dispose()
            objAdapter.Dispose()
            StoredProcResults.Dispose()
        End Try
    End Function
End Module
End Namespace
