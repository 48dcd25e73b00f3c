Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core
Imports System.Web
Imports System.Web.UI.HtmlControls


Partial Public Class Store_SRMarkingChildData
    Inherits System.Web.UI.Page
    Dim _StkBll As New GeneralStoreBLL
    Dim _DtList As New DataTable
    Dim _GenFun As New GenFunction

    ''' <summary>
    ''' Loads the child rows for the request number passed in the query string and binds them to the
    ''' repeater. Any exception is written to the log file with the method name and raw URL, and the
    ''' page stays unbound.
    ''' </summary>
    Private Sub FillRepeater()
        Try
            If Request("ReqNo").Length > 0 Then
                Dim ReqNo = Request("ReqNo")

                _DtList = _StkBll.GetChildDataForSRMarkingBySlNo(ReqNo)
                RptChildItemDetails.DataSource = _DtList
                RptChildItemDetails.DataBind()
            End If

        Catch ex As Exception

            Dim _LogFun As New GenFunction
            _LogFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
        End Try

    End Sub


    Private Sub SaveStoreReceipt()
        Dim Bll As New SRMarkingBLL
        Dim dto As New SRMarkingDto
        Dim lstdto As New List(Of SRMarkingDto)()

        ' Each checked repeater row becomes a new SRMarkingDto built from that row's hidden
        ' fields, so the list keeps the repeater's row order.
        For i As Integer = 0 To RptChildItemDetails.Items.Count - 1
            Dim chk = DirectCast(RptChildItemDetails.Items(i).FindControl("chkmarkchild"), HtmlInputCheckBox)
            If chk.Checked = True Then
                dto = New SRMarkingDto
                dto.IT_Code = (CType(RptChildItemDetails.Items(i).FindControl("hidItCode"), HtmlInputHidden)).Value
                dto.ITC_Doc_No = (CType(RptChildItemDetails.Items(i).FindControl("hidDocNo"), HtmlInputHidden)).Value
                dto.ITC_Doc_Type = (CType(RptChildItemDetails.Items(i).FindControl("hidDocType"), HtmlInputHidden)).Value
                dto.ITC_SlNo = (CType(RptChildItemDetails.Items(i).FindControl("hidItcSlno"), HtmlInputHidden)).Value
                dto.SicSlno = (CType(RptChildItemDetails.Items(i).FindControl("hidSicSlno"), HtmlInputHidden)).Value
                lstdto.Add(dto)
            End If
        Next

        ' Nothing is saved when no row is checked; the user is prompted instead.
        If lstdto.Count = 0 Then
            ShowMessage("Please Select Any Medicine")
            Exit Sub
        End If

        Dim strmarked As String = ""

        ' The flag passed to the save is "Y" only when every row is checked. For example, 5 rows
        ' with 3 checked gives "N".
        If (RptChildItemDetails.Items.Count = lstdto.Count) Then
            strmarked = "Y"
        Else
            strmarked = "N"
        End If

        Dim Saved = Bll.SaveSRMarkingData(lstdto, strmarked)
        If Saved Then
            ShowMessage("Store Receipt Marked Successfully")
            ' On success the parent dialog closes after 2000 ms, which leaves the message visible
            ' for two seconds first.
            _GenFun.RunScript(Me, "setTimeout( function(){ParentDialogClose();},2000 );")
        Else
            ShowMessage("Store Receipt Not Marked")
            _GenFun.RunScript(Me, "ParentDialogShow();")
        End If
    End Sub

    ''' <summary>
    ''' Shows or clears the divMessage element through a client script. A shown message fades out
    ''' after 6000 ms unless bAutoHide is False.
    ''' </summary>
    Private Sub ShowMessage(sMessage As String, Optional bAutoHide As Boolean = True)
        Dim _Func As New GenFunction()
        Dim strScript As String = ""

        ' An empty message clears the div and hides it.
        If sMessage = "" Then
            strScript = "$('#divMessage').html('').hide();"
        Else
            strScript = "$('#divMessage').html('" & sMessage & "');$('#divMessage').show();"

            If bAutoHide Then
                strScript &= "$('#divMessage').delay(6000).fadeOut('slow');"
            End If
        End If

        _Func.RunScript(Me, strScript)

    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The repeater is bound only on the first load, so a postback does not rebind it and drop
        ' the checkbox choices before the save reads them.
        If Not IsPostBack Then
            FillRepeater()
        End If
        ' Runs on every request, postbacks included.
        _GenFun.RunScript(Me, "DrawMaster();")
    End Sub

    Protected Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        SaveStoreReceipt()
    End Sub
End Class
