' Lets the user type one key=value line that can switch the shared MODEEXPERT flag: the box is
' cleared on load, OK parses the line and closes the form, and Cancel only closes it. The flag
' changes only when the key starts with EXPE, a value starting with PROP sets it and any other
' value clears it.
Partial Public Class frm_ModeExpert
    Inherits System.Windows.Forms.Form

    Private Sub Frm_ModeExpert_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IntialiseFenetre()
    End Sub

    Private Sub IntialiseFenetre()
        txt_Expert.Text = String.Empty
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Dim LineSelected() As String = Nothing
        Dim LineSelectedLen As Integer
        Dim StringSeparator() As String = {"="}
        Dim Lsp As Integer, Lst As Integer
        DecomposeLine(txt_Expert.Text, StringSeparator, LineSelected, LineSelectedLen)
        If LineSelectedLen >= 2 Then
            ' At most four characters are taken, so Substring cannot run past a shorter text; a
            ' key shorter than four characters can never equal EXPE.
            Lsp = Math.Min(4, LineSelected(1).Trim.Length)
            Lst = Math.Min(4, LineSelected(2).Trim.Length)
            If LineSelected(1).Trim.ToUpper.Substring(0, Lsp) = "EXPE" Then
                If LineSelected(2).Trim.ToUpper.Substring(0, Lst) = "PROP" Then
                    MODEEXPERT = True
                Else
                    MODEEXPERT = False
                End If
            End If
        End If
        Me.Close()
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.Close()
    End Sub

End Class
