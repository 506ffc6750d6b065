Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' Each call opens its own connection from the "LabDb" connection string and returns a new
    ''' table, so callers share no state.
    ''' </summary>
    Public Class LabResultBLL
        ' The hospital's accepted lab tests that have no result yet, with the hours since
        ' acceptance by the database's clock.
        Public Function GetAlertData(ByVal hoCode As String) As DataTable
            Dim table As New DataTable
            Using connection As New NpgsqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("LabDb").ConnectionString)
                ' The delay is worked out in SQL as elapsed seconds divided by 3600, so a test
                ' accepted 150 minutes ago gives 2.5; rows come oldest acceptance first.
                Using command As New NpgsqlCommand("SELECT BM_NO, PT_NO, PTC_PTNAME, PDC_DESC, ACCPTDATE, " &
                        "EXTRACT(EPOCH FROM LOCALTIMESTAMP - ACCPTDATE) / 3600 AS DELAYTIMEINHR " &
                        "FROM LAB_TEST WHERE HO_CODE = @hoCode AND RESULTDATE IS NULL ORDER BY ACCPTDATE", connection)
                    command.Parameters.AddWithValue("hoCode", hoCode)
                    Using adapter As New NpgsqlDataAdapter(command)
                        ' Fill opens and closes the unopened connection itself.
                        adapter.Fill(table)
                    End Using
                End Using
            End Using
            Return table
        End Function
    End Class
End Namespace
