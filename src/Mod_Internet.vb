''' <summary>
''' Checks online for a newer release of the program. ControlVersionInternet downloads an update
''' description file into the configuration folder, reads it into key/value pairs through
''' cls_LinesOfFile, and compares its VERSION entry with APPVERSION. A newer remote version fills
''' and shows Frm_NewVersion with the COMMENT entries. In every other outcome, including a missing
''' network or a failed download, a message box appears only when displaymsg is True. The remote
''' address and the local copy share one file name, so both always use the same name.
''' </summary>
Module Mod_Internet

    ''' <summary>
    ''' Built from the product name, so a product named X gives Update_X.txt. It is appended both to
    ''' the remote base address and to the local folder path.
    ''' </summary>
    Dim FichierUpDate As String = "Update_" & Application.ProductName & ".txt"

    Public Sub ControlVersionInternet(ByRef RepLogiciel_Config As String, ByRef displaymsg As Boolean)

        Dim flag As Boolean
        Dim adrinternet As String
        Dim filelocal As String
        Dim ErrInternet As System.Exception

        Dim lesparams As Dictionary(Of String, String)
        Dim mylettura As cls_LinesOfFile
        Dim bool As Boolean
        Dim ivinternet As Short
        Dim ivlogicielvm As Short
        Dim indice As Integer
        Dim vinternet() As String
        Dim vlogicielvm() As String
        Dim msgdetail As String
        Dim msg As String

        If My.Computer.Network.IsAvailable Then
            flag = True
            ' L'adresse est le paramètre AdresseInternet de PropSection.exe.config.
            adrinternet = My.Settings.AdresseInternet & "/" & FichierUpDate
            filelocal = RepLogiciel_Config & "\" & FichierUpDate
            Try
                ' Any previous copy is removed first. If the delete or the download fails, flag
                ' becomes False and the read-error message is used instead of an exception.
                If My.Computer.FileSystem.FileExists(filelocal) = True Then My.Computer.FileSystem.DeleteFile(filelocal)
                My.Computer.Network.DownloadFile(adrinternet, filelocal)
            Catch ErrInternet
                flag = False
            End Try
            If flag = True Then
                mylettura = New cls_LinesOfFile(filelocal)
                lesparams = New Dictionary(Of String, String)
                mylettura.CreationBloc(lesparams)
                ' When the downloaded file has no VERSION key, nothing is shown at all, even with
                ' displaymsg True.
                bool = lesparams.ContainsKey("VERSION")
                If bool = True Then
                    vinternet = lesparams("VERSION").Split(".")
                    vlogicielvm = APPVERSION.Split(".")
                    ' These are part counts. For example, remote 2.1.3 against local 2.1 gives 3
                    ' and 2, and since the parts 2 and 1 are equal, the count test below sends
                    ' this case to the notice.
                    ivinternet = UBound(vinternet) + 1
                    ivlogicielvm = UBound(vlogicielvm) + 1
                    ' Parts are compared numerically by position. The first part that differs
                    ' decides: a greater remote part jumps straight to the notice, a smaller one
                    ' means the remote version is older (ivinternet = 0 leads to the up-to-date
                    ' branch).
                    For indice = 0 To Math.Min(ivinternet, ivlogicielvm) - 1
                        If Val(vinternet(indice)) > Val(vlogicielvm(indice)) Then GoTo SuiteVersion
                        If Val(vinternet(indice)) < Val(vlogicielvm(indice)) Then ivinternet = 0 : Exit For
                    Next
                    ' Reached only when the loop did not jump. A remote version with more parts
                    ' counts as newer. Equal versions such as 2.1 against 2.1 fall through to the
                    ' up-to-date message, as does remote 2.0.9 against 2.1 once ivinternet has
                    ' been zeroed.
                    If ivinternet > ivlogicielvm Then
SuiteVersion:
                        bool = lesparams.ContainsKey("ADRESSE")
                        msgdetail = ""
                        ' The notice starts with a line feed. COMMENT1 gets a trailing period,
                        ' COMMENT2 is padded with spaces, COMMENT3 and COMMENT4 are appended
                        ' directly, and COMMENT5 to COMMENT9 each start a new line. So COMMENT1 A
                        ' and COMMENT2 B give A. B followed by a space.
                        msgdetail &= Chr(10)
                        If lesparams.ContainsKey("COMMENT1") Then msgdetail &= lesparams("COMMENT1") & "."
                        If lesparams.ContainsKey("COMMENT2") Then msgdetail &= " " & lesparams("COMMENT2") & " "
                        If lesparams.ContainsKey("COMMENT3") Then msgdetail &= lesparams("COMMENT3")
                        If lesparams.ContainsKey("COMMENT4") Then msgdetail &= lesparams("COMMENT4") & vbLf
                        If lesparams.ContainsKey("COMMENT5") Then msgdetail &= vbLf & lesparams("COMMENT5")
                        If lesparams.ContainsKey("COMMENT6") Then msgdetail &= vbLf & lesparams("COMMENT6")
                        If lesparams.ContainsKey("COMMENT7") Then msgdetail &= vbLf & lesparams("COMMENT7")
                        If lesparams.ContainsKey("COMMENT8") Then msgdetail &= vbLf & lesparams("COMMENT8")
                        If lesparams.ContainsKey("COMMENT9") Then msgdetail &= vbLf & lesparams("COMMENT9")
                        Frm_NewVersion.RichTextBox.Text = msgdetail
                        Frm_NewVersion.Text = APPTITLE & " - Contrôle de version"
                        Frm_NewVersion.Show()
                    Else
                        If displaymsg = True Then
                            msg = "La version actuelle (v" & APPVERSION & ") est la plus récente"
                            MsgBox(msg, MsgBoxStyle.OkOnly, APPTITLE & " - Contrôle de version")
                        End If
                    End If
                End If
            Else
                If displaymsg = True Then MsgBox("Problème de lecture du fichier version sur internet", MsgBoxStyle.OkOnly, APPTITLE & " - Contrôle de version")
            End If
        Else
            If displaymsg = True Then MsgBox("Pas de liaison réseau actuellement disponible", MsgBoxStyle.OkOnly, APPTITLE & " - Contrôle de version")
        End If

    End Sub

End Module
