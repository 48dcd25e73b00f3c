Imports System.IO
Imports System.Web
Imports System.Web.UI

Namespace Cylaza.Mediware.CAS.Core
    Public Class GenFunction
        Public Sub RunScript(page As Page, script As String)
            ' The script text is both the registration key and the body, so the same script
            ' registered twice for one page type runs once; True makes the framework wrap it in
            ' script tags.
            ScriptManager.RegisterStartupScript(page, page.GetType(), script, script, True)
        End Sub

        Public Sub AddToLogFile(message As String, ex As Exception)
            Dim logFile = HttpContext.Current.Server.MapPath("~/App_Data/ErrorLog.txt")
            Directory.CreateDirectory(Path.GetDirectoryName(logFile))
            ' Each entry is a timestamp line with the message, then the exception's full text; the
            ' directory is created first because appending fails if App_Data is absent.
            File.AppendAllText(logFile, $"{Now:yyyy-MM-dd HH:mm:ss} {message}{vbCrLf}{ex}{vbCrLf}")
        End Sub
    End Class
End Namespace
