''' <summary>
''' Reads, writes and resets the Windows automatic logon values under
''' HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon, using the shared form f as both
''' input and display. set_autologon takes the fields from f, decrypting the ini password when the
''' box still shows the placeholder, and writes the values one by one, stopping at the first
''' failure. get_autologon copies the current values back into f, and autologon_delete switches
''' automatic logon off. All three open the key writable, so they need administrator rights.
''' set_autologon and autologon_delete report through status_show and status_fehler_show, which
''' repaint at once and log errors.
''' </summary>
Public Class Class_autologon

    Public Sub set_autologon()
        'https://www.winboard.org/winlogonbox.htm#enterprise - warning
        '
        status_show("", False)
        status_fehler_show("", False)
        f.Delete_btn.Visible = False
        f.delete_lbl.Visible = False
        f.delete_info.Visible = False
        '
        If vsilent = False Then
            ' An empty user name is refused only in interactive mode. In silent mode, the ini
            ' value is used as it stands.
            If Len(f.DefaultUserName.Text) = 0 Then
                status_fehler_show("Es wurde kein Userername eingegeben.", True)
                f.DefaultUserName.Focus()
                Exit Sub
            End If
        End If
        '
        Dim lname As String = _
            "SOFTWARE\" & _
            "Microsoft\" & _
            "Windows NT\" & _
            "CurrentVersion\" & _
            "Winlogon"
        Dim xForceAutoLogon As String = ""
        Dim hklm1 As Microsoft.Win32.RegistryKey = Nothing
        Try
            Try
                ' OpenSubKey with write access throws when rights are missing. A missing key gives
                ' Nothing instead; the first SetValue then fails and is reported as a write error.
                hklm1 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(lname, True)
            Catch ex As Exception
                status_fehler_show("Vermutlich fehlt die Berechtigung -> als Administrator ausführen." & vbCrLf & _
                                   "(" & Err.Description & ").", True)
                Exit Sub
            End Try
            'AutoAdminLogon
            Try
                ' AutoAdminLogon is written first, and each later step exits on its own error.
                ' Values written before a failure therefore stay in the registry.
                hklm1.SetValue("AutoAdminLogon", "1", Microsoft.Win32.RegistryValueKind.String)
            Catch ex As Exception
                status_fehler_show("Fehler beim Schreiben von AutoAdminLogon=1" & " in '" & lname & "' (" & Err.Description & ").", True)
                Exit Sub
            End Try
            'DefaultUsername
            Try
                ' Empty user, password or domain fields are skipped. This leaves any existing
                ' registry value unchanged rather than clearing it.
                If Len(f.DefaultUserName.Text) > 0 Then
                    hklm1.SetValue("DefaultUserName", f.DefaultUserName.Text, Microsoft.Win32.RegistryValueKind.String)
                End If
            Catch ex As Exception
                status_fehler_show("Fehler beim Schreiben von DefaultUsername=" & " in '" & lname & "' (" & Err.Description & ").", True)
                Exit Sub
            End Try
            'DefaultPassword
            Try
                If Len(f.DefaultPassword.Text) > 0 Then
                    Dim passwort As String = f.DefaultPassword.Text
                    ' A box showing exactly the placeholder means the password came encrypted from
                    ' the ini file, so vDefaultPassword is decrypted with the module's key
                    ' settings. A non-empty Class_h.error_description afterwards counts as
                    ' failure, and no password is written. Any other text is written as typed.
                    If passwort = vCryptPassword_hidden Then
                        passwort = vDefaultPassword
                        passwort = Class_h.AES_Decrypt(passwort, vcredentials_crypt_key, vcredentials_crypt_iv, vcredentials_crypt_unicode, vcredentials_crypt_mode)
                        Dim xerror As String = Class_h.error_description
                        If xerror <> "" Then
                            status_fehler_show("Beim Entschlüsseln des Kennworts ist ein Fehler aufgetreten (" & xerror & ").", True)
                            Exit Sub
                        End If
                    End If
                    hklm1.SetValue("DefaultPassword", passwort, Microsoft.Win32.RegistryValueKind.String)
                End If
            Catch ex As Exception
                status_fehler_show("Fehler beim Schreiben von DefaultPassword=" & " in '" & lname & "' (" & Err.Description & ").", True)
                Exit Sub
            End Try
            'DefaultDomainName
            Try
                If Len(f.DefaultDomainName.Text) > 0 Then
                    hklm1.SetValue("DefaultDomainName", f.DefaultDomainName.Text, Microsoft.Win32.RegistryValueKind.String)
                End If
            Catch ex As Exception
                status_fehler_show("Fehler beim Schreiben von DefaultDomainName=" & " in '" & lname & "' (" & Err.Description & ").", True)
                Exit Sub
            End Try
            'xForceAutoLogon
            Try
                ' ForceAutoLogon is always written, "1" for a ticked box and "0" otherwise. It
                ' therefore overwrites an earlier value even when the box was hidden in silent
                ' mode.
                If f.ForceAutoLogon.Checked Then
                    xForceAutoLogon = "1"
                Else
                    xForceAutoLogon = "0"
                End If
                hklm1.SetValue("ForceAutoLogon", xForceAutoLogon, Microsoft.Win32.RegistryValueKind.String)
            Catch ex As Exception
                status_fehler_show("Fehler beim Schreiben von ForceAutoLogon=" & xForceAutoLogon & " in '" & lname & "' (" & Err.Description & ").", True)
                Exit Sub
            End Try
            '
            status_show("Fertig!", False)
            'wenn silent, gibt es keine Bestätigung!
            If vsilent Then
                ' Both branches start Timer_ende; only the interactive one waits for the
                ' confirmation box first.
                f.Timer_ende.Enabled = True
            Else
                MsgBox("Die Registry-Keys wurden gesetzt.", MsgBoxStyle.Information, vcaption)
                f.Timer_ende.Enabled = True
            End If
            '
        Catch x As Exception
            status_fehler_show(Err.Description, True)
        Finally
            ' Closes the key on every path, including the early Exit Sub returns inside the Try.
            If hklm1 IsNot Nothing Then hklm1.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Every error is swallowed, including a missing key, so start_05 can call this without its own
    ''' handling. Values are copied only while AutoAdminLogon is "1", and the password appears in
    ''' the box as stored in the registry.
    ''' </summary>
    Public Sub get_autologon()
        Try
            Dim lname As String = _
                "SOFTWARE\" & _
                "Microsoft\" & _
                "Windows NT\" & _
                "CurrentVersion\" & _
                "Winlogon"
            Dim hklm1 As Microsoft.Win32.RegistryKey
            hklm1 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(lname, True)

            '
            If hklm1.GetValue("AutoAdminLogon") = "1" Then
                Try
                    ' Each value is read in its own Try, so one missing or unreadable value does
                    ' not stop the others.
                    f.DefaultUserName.Text = hklm1.GetValue("DefaultUserName")
                Catch ex As Exception
                End Try
                Try
                    f.DefaultPassword.Text = hklm1.GetValue("DefaultPassword")
                Catch ex As Exception
                End Try
                Try
                    f.DefaultDomainName.Text = hklm1.GetValue("DefaultDomainName")
                Catch ex As Exception
                End Try
            End If
            hklm1.Close()
        Catch err As Exception
        End Try

    End Sub

    Public Sub autologon_delete()
        status_show("", False)
        status_fehler_show("", False)
        Dim lname As String = _
            "SOFTWARE\" & _
            "Microsoft\" & _
            "Windows NT\" & _
            "CurrentVersion\" & _
            "Winlogon"
        Dim hklm1 As Microsoft.Win32.RegistryKey = Nothing
        Try
            Try
                hklm1 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(lname, True)
            Catch ex As Exception
                status_fehler_show("Vermutlich fehlt die Berechtigung -> als Administrator ausführen." & vbCrLf & _
                                   "(" & Err.Description & ").", True)
                Exit Sub
            End Try
            '
            Try
                ' Setting AutoAdminLogon to "0" switches automatic logon off, and DeleteValue with
                ' False does not throw when DefaultPassword is already absent. DefaultUserName,
                ' DefaultDomainName and ForceAutoLogon stay as they are.
                hklm1.SetValue("AutoAdminLogon", "0", Microsoft.Win32.RegistryValueKind.String)
                hklm1.DeleteValue("DefaultPassword", False)
            Catch ex As Exception
                status_fehler_show("Fehler beim Schreiben von AutoAdminLogon=0" & " in '" & lname & "' (" & Err.Description & ").", True)
                Exit Sub
            End Try
            '
            f.Button1.Focus()
            f.Delete_btn.Visible = False
            f.delete_lbl.Visible = False
            f.delete_info.Visible = False
            status_show("Autologon wurde rückgesetzt.", False)

        Catch x As Exception
            status_fehler_show(Err.Description, True)
        Finally
            If hklm1 IsNot Nothing Then hklm1.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The callers run synchronously on the UI thread, so Application.DoEvents lets the label
    ''' repaint at once. It also processes any other pending input.
    ''' </summary>
    Public Sub status_show(ByVal xtext As String, ByVal xerror As Boolean)
        If xerror Then
            f.Status.ForeColor = Color.Red
        Else
            f.Status.ForeColor = Color.Black
        End If
        f.Status.Text = xtext
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' An empty text with False clears the line. Only calls with xerror True are written to the
    ''' log, and a failing log write is ignored so it does not hide the message.
    ''' </summary>
    Public Sub status_fehler_show(ByVal xtext As String, ByVal xerror As Boolean)
        If xerror Then
            f.Status_Fehler.ForeColor = Color.Red
        Else
            f.Status_Fehler.ForeColor = Color.Navy
        End If
        f.Status_Fehler.Text = xtext
        '
        If xerror Then
            Try
                Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, vcaption, xtext, xerror)
            Catch ex As Exception
            End Try
        End If
        '
        Application.DoEvents()
    End Sub

End Class
