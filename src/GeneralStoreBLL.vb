Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Core
    Public Class GeneralStoreBLL
        ''' <summary>
        ''' Returns the request's rows not yet marked, ordered by document number and then by serial
        ''' number within each document; a request with no such rows gives an empty table.
        ''' </summary>
        Public Function GetChildDataForSRMarkingBySlNo(reqNo As String) As DataTable
            Dim dt As New DataTable
            ' The adapter opens and closes the connection itself, so no explicit Open is needed.
            Using da As New NpgsqlDataAdapter("SELECT * FROM store_receipt_child WHERE req_no = @reqNo AND marked = 'N' ORDER BY itc_doc_no, itc_slno", ConfigurationManager.ConnectionStrings("Store").ConnectionString)
                da.SelectCommand.Parameters.AddWithValue("reqNo", reqNo)
                da.Fill(dt)
            End Using
            Return dt
        End Function
    End Class
End Namespace
