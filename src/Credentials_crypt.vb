''' <summary>
''' Form that saves logon defaults to the INI file named by vini_datei, with the password optionally
''' AES-encrypted. Clicking INIwrite_btn checks the input, builds the password value, then writes
''' the keys credentials_crypt, DefaultUserName, DefaultPassword, DefaultDomainName and
''' ForceAutoLogon in that order. The encryption key, IV, unicode flag, mode and vDefaultPassword
''' are read from shared variables, and error_description supplies the failure text for the
''' messages.
''' </summary>
Public Class Credentials_crypt

    Private Sub Abbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Every failure shows a message box and exits, leaving the form open, so the user can correct
    ''' the input and click again.
    ''' </summary>
    Private Sub INIwrite_btn_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles INIwrite_btn.Click
        Try
            Dim meldungsfenster_ueberschrift As String
            meldungsfenster_ueberschrift = "INI-Datei erstellen"

            Dim user_name, domainname, ini_password, crypt_error As String
            Dim ini_ok As Boolean
            ini_password = ""
            user_name = ""
            domainname = ""
            crypt_error = ""


            ' Überprüfung der Eingaben
            ' ------------------------
            If Len(Username.Text) = 0 Then
                MsgBox("Es wurde kein Username eingegeben.")
                Exit Sub
            Else
                user_name = Username.Text
            End If

            ' An empty password leaves ini_password empty, and DefaultPassword is then
            ' written empty.
            If Len(pwd.Text) = 0 Then
            Else
                If chb_crypt.Checked = True Then
                    ' When the field still equals vCryptPassword_hidden, vDefaultPassword is
                    ' written as it stands instead of encrypting that text.
                    If pwd.Text = vCryptPassword_hidden Then
                        ini_password = vDefaultPassword
                    Else
                        ' An empty result is treated as failure, and error_description is read
                        ' right away so the message shows the cause reported by this call.
                        ini_password = AES_Encrypt(pwd.Text, _
                                            vcredentials_crypt_key, _
                                            vcredentials_crypt_iv, _
                                            vcredentials_crypt_unicode, _
                                            vcredentials_crypt_mode)
                        crypt_error = error_description
                        If ini_password = "" Then
                            MsgBox("Fehler beim Verschlüsseln des Kennworts (" + crypt_error + ").", _
                                                MsgBoxStyle.Critical, _
                                                meldungsfenster_ueberschrift)
                            Exit Sub
                        End If
                    End If
                Else
                    ' Without encryption, vCryptPassword_hidden is refused as the password text,
                    ' and focus returns to the field so it can be replaced.
                    If pwd.Text = vCryptPassword_hidden Then
                        MsgBox("Es wurde kein Kennwort eingegeben.", _
                                            MsgBoxStyle.Critical, _
                                            meldungsfenster_ueberschrift)
                        pwd.Focus()
                        Exit Sub
                    Else
                        ini_password = pwd.Text
                    End If
                End If
            End If

            ' An empty domain leaves domainname as "", so DefaultDomainName is still written, but
            ' empty.
            If Len(DefaultDomainName.Text) = 0 Then
            Else
                domainname = DefaultDomainName.Text
            End If

            ' Schreiben
            ' ---------
            If chb_crypt.Checked = True Then
                ini_ok = ini_schreiben(vini_datei, "credentials_crypt", "1")
            Else
                ini_ok = ini_schreiben(vini_datei, "credentials_crypt", "0")
            End If

            ' after the first key that cannot be written, no further key is written
            ini_ok = ini_ok AndAlso ini_schreiben(vini_datei, "DefaultUserName", user_name)
            ini_ok = ini_ok AndAlso ini_schreiben(vini_datei, "DefaultPassword", ini_password)
            ini_ok = ini_ok AndAlso ini_schreiben(vini_datei, "DefaultDomainName", domainname)

            If ForceAutoLogon.Checked = True Then
                ini_ok = ini_ok AndAlso ini_schreiben(vini_datei, "ForceAutoLogon", "1")
            Else
                ini_ok = ini_ok AndAlso ini_schreiben(vini_datei, "ForceAutoLogon", "0")
            End If
            ' A false result can come from any of the six writes, and the message shows
            ' error_description as it stands after the last write that ran.
            If ini_ok = False Then
                MsgBox("Fehler beim Schreiben der INI-Datei '" & vini_datei & "' (" & error_description & ").", _
                                    MsgBoxStyle.Critical, _
                                    meldungsfenster_ueberschrift)
                Exit Sub
            End If


            ' Fertig
            ' ------
            MsgBox("Die INI-Datei wurde aktualisiert.", MsgBoxStyle.Information, meldungsfenster_ueberschrift)
            ' The form closes only after every write succeeded.
            Me.Close()

        Catch ex As Exception

        End Try
    End Sub

End Class
