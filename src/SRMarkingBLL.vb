Imports System.Configuration
Imports Cylaza.Mediware.CAS.Domain
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Core
    Public Class SRMarkingBLL
        ''' <summary>
        ''' Each DTO marks one child row and sets its document header's flag to strMarked, all in
        ''' one transaction; an empty list commits nothing and returns True, and any exception is
        ''' logged and returns False.
        ''' </summary>
        Public Function SaveSRMarkingData(lstDto As List(Of SRMarkingDto), strMarked As String) As Boolean
            Try
                Using con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Store").ConnectionString)
                    con.Open()
                    ' If any update throws, Commit is never reached, and leaving the Using block
                    ' discards every update made so far.
                    Dim tran = con.BeginTransaction()
                    For Each dto In lstDto
                        ' ITC_SlNo is a string, so the SQL casts it to integer and it must hold
                        ' digits; the header update repeats for every row of the same document
                        ' with the same value.
                        Dim cmd As New NpgsqlCommand("UPDATE store_receipt_child SET marked = 'Y' WHERE itc_slno = @slNo::integer AND itc_doc_no = @docNo AND itc_doc_type = @docType;" &
                            "UPDATE store_receipt SET marked = @marked WHERE doc_no = @docNo AND doc_type = @docType", con, tran)
                        cmd.Parameters.AddWithValue("slNo", dto.ITC_SlNo)
                        cmd.Parameters.AddWithValue("docNo", dto.ITC_Doc_No)
                        cmd.Parameters.AddWithValue("docType", dto.ITC_Doc_Type)
                        ' The same flag goes to every header touched, whichever rows were ticked.
                        cmd.Parameters.AddWithValue("marked", strMarked)
                        cmd.ExecuteNonQuery()
                    Next
                    tran.Commit()
                End Using
                Return True
            Catch ex As Exception
                Call New GenFunction().AddToLogFile("Method : SaveSRMarkingData , Exception: " + ex.Message, ex)
                Return False
            End Try
        End Function
    End Class
End Namespace
