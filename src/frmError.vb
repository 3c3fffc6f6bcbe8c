' Error dialog that lets the user restart, quit, copy the text in txtError, or post message to an
' error-report address on WebHostAndPort. The two choice buttons only set DialogResult, which
' leaves the reaction to the code that displayed the form.
Imports System.Text

Public Class frmError

    Public message As String
    Public WebHostAndPort As String

    Private Sub btnRestart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestart.Click
        Me.DialogResult = DialogResult.Retry
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Clipboard.SetDataObject(txtError.Text)
    End Sub

    Private Sub btnSendReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendReport.Click
        Try
            Try
                ' sender is late-bound to whichever control raised the click, and nothing
                ' re-enables it, so a report can be sent once per dialog.
                sender.enabled = False

                Me.Cursor = Cursors.WaitCursor

                Dim wc As New System.Net.WebClient
                wc.Headers.Add("Cache-Control", "no-cache")
                Dim result() As Byte = wc.UploadData(
                     "http://" & WebHostAndPort & "/Newtinweb/ErrorReport.nas",
                      "POST",
                      System.Text.Encoding.ASCII.GetBytes("msg=" & System.Web.HttpUtility.UrlEncode(message)))
                ' The reply counts as success only if it starts with ok in any letter case; any
                ' other reply becomes an exception, so the same failure message appears.
                If System.Text.Encoding.ASCII.GetString(result).ToLower.StartsWith("ok") Then
                    MsgBox("Error report has been sent, thank you!", MsgBoxStyle.Information)
                Else
                    Throw New System.Exception("ERR - " & System.Text.Encoding.ASCII.GetString(result))
                End If
            Catch ex As Exception
                MsgBox("Unable to send error report, please follow the manual procedure!", MsgBoxStyle.Critical)
            End Try

        Finally
            ' Restores the cursor whether the upload succeeded, failed or raised an exception.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

End Class
