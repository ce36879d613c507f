''' <summary>The rules, branches and error paths that the jobs rest on.</summary>
Public Class RuleTests

    <Fact>
    Public Sub Set_refuses_an_empty_user_name_and_logs_it()
        Run(Sub()
                Fresh()
                ' An empty user name stops the set before the registry: the error label turns red,
                ' no Winlogon value appears and no message box opens.
                f.DefaultUserName.Text = ""
                f.DefaultPassword.Text = "geheim"
                f.Button1.PerformClick()
                Assert.Equal("Es wurde kein Userername eingegeben.", f.Status_Fehler.Text)
                Assert.Equal(Drawing.Color.Red, f.Status_Fehler.ForeColor)
                Assert.Empty(Winlogon().GetValueNames())
                Assert.Empty(Shown)
                ' The log line carries the level Error and the caption Autologon between
                ' semicolons, ahead of the message text.
                Assert.Contains(";Error;Autologon;Es wurde kein Userername eingegeben.", File.ReadAllText(vlog_file_name))
            End Sub)
    End Sub

    <Fact>
    Public Sub Set_decrypts_the_ini_password_and_reports_a_wrong_one()
        Run(Sub()
                Fresh()
                WriteIni("DefaultUserName=anna", "DefaultPassword=" & Encrypt("geheim"), "credentials_crypt=1")
                ' The INI's encrypted password is decrypted before it reaches the registry.
                start_05()
                f.Button1.PerformClick()
                Assert.Equal("geheim", Winlogon().GetValue("DefaultPassword"))

                Fresh()
                ' A value that is not valid ciphertext, with credentials_crypt=1, ends in an error
                ' status rather than a message box, and no password is written.
                WriteIni("DefaultUserName=anna", "DefaultPassword=kein-AES", "credentials_crypt=1")
                start_05()
                f.Button1.PerformClick()
                Assert.StartsWith("Beim Entschlüsseln des Kennworts ist ein Fehler aufgetreten", f.Status_Fehler.Text)
                Assert.Null(Winlogon().GetValue("DefaultPassword"))
                Assert.Empty(Shown)
            End Sub)
    End Sub

    <Fact>
    Public Sub Ini_dialog_refuses_a_missing_user_or_password_and_keeps_an_encrypted_one()
        Run(Sub()
                Fresh()
                f.DefaultPassword.Text = "geheim"
                f.DefaultUserName.Text = ""
                InDialog = Sub() f_cc.INIwrite_btn.PerformClick()
                f.INI_btn.PerformClick()
                Assert.Equal({"Es wurde kein Username eingegeben."}, Shown)
                Assert.False(File.Exists(vini_datei))

                Fresh()
                f.DefaultUserName.Text = "anna"
                f.DefaultPassword.Text = vCryptPassword_hidden
                ' The masked placeholder with encryption switched off counts as no password at
                ' all, so no INI is written.
                InDialog = Sub()
                               f_cc.chb_crypt.Checked = False
                               f_cc.INIwrite_btn.PerformClick()
                           End Sub
                f.INI_btn.PerformClick()
                Assert.Equal({"Es wurde kein Kennwort eingegeben."}, Shown)
                Assert.False(File.Exists(vini_datei))

                Fresh()
                ' With encryption on and vDefaultPassword already holding ciphertext, the
                ' placeholder in the field lets that ciphertext go into the INI unchanged.
                vDefaultPassword = Encrypt("geheim")
                f.DefaultUserName.Text = "anna"
                f.DefaultPassword.Text = vCryptPassword_hidden
                InDialog = Sub() f_cc.INIwrite_btn.PerformClick()
                f.INI_btn.PerformClick()
                Assert.Equal(vDefaultPassword, Class_h.ini_einlesen(vini_datei, "DefaultPassword"))

                Fresh()
                ' The folder fehlt does not exist under the working directory, so the write fails
                ' and exactly one error box is shown.
                vini_datei = Path.Combine("fehlt", "Autologon.ini")
                f.DefaultUserName.Text = "anna"
                InDialog = Sub() f_cc.INIwrite_btn.PerformClick()
                f.INI_btn.PerformClick()
                Assert.StartsWith("Fehler beim Schreiben der INI-Datei", Assert.Single(Shown))
            End Sub)
    End Sub

    <Fact>
    Public Sub Ini_einlesen_ignores_key_case_comments_and_the_equals_sign()
        Run(Sub()
                Fresh()
                ' The key is written in capitals, with spaces around the equals sign and a
                ' trailing # comment; the lookup ignores case and trims both.
                WriteIni("[Autologon]", "DEFAULTUSERNAME = anna   # der Benutzer", "ForceAutoLogon=1")
                Assert.Equal("anna", Class_h.ini_einlesen(vini_datei, "DefaultUserName"))
                Assert.Equal("1", Class_h.ini_einlesen(vini_datei, "forceautologon"))
                ' A missing key and a missing file both give an empty string, not Nothing.
                Assert.Equal("", Class_h.ini_einlesen(vini_datei, "DefaultDomainName"))
                Assert.Equal("", Class_h.ini_einlesen("fehlt.ini", "DefaultUserName"))
            End Sub)
    End Sub

    <Fact>
    Public Sub Ini_schreiben_creates_the_file_and_replaces_one_key()
        Run(Sub()
                Fresh()
                Assert.True(Class_h.ini_schreiben(vini_datei, "DefaultUserName", "anna"))
                Assert.True(Class_h.ini_schreiben(vini_datei, "ForceAutoLogon", "0"))
                Assert.True(Class_h.ini_schreiben(vini_datei, "DefaultUserName", "bert"))
                ' Keys are written in lower case. Rewriting an existing key replaces its line in
                ' place, so the user name stays first after the second write.
                Assert.Equal({"defaultusername=bert", "forceautologon=0"}, File.ReadAllLines(vini_datei))
            End Sub)
    End Sub

    <Fact>
    Public Sub Silent_start_from_the_ini_hides_the_user_name_and_clears_ForceAutoLogon()
        Run(Sub()
                Fresh()
                WriteIni("DefaultUserName=anna", "ForceAutoLogon=1", "silent=1")
                Assert.True(start_05())
                Assert.True(vsilent)
                ' silent=1 in the INI switches to silent mode. The user name field, Label1 and the
                ' set button are hidden, Label2 is shown, and ForceAutoLogon is cleared even
                ' though the INI sets it.
                Assert.False(f.DefaultUserName.Visible OrElse f.Label1.Visible OrElse f.Button1.Visible)
                Assert.True(f.Label2.Visible)
                Assert.False(f.ForceAutoLogon.Checked)
            End Sub)
    End Sub

    <Fact>
    Public Sub Silent_start_without_ini_ends_and_writes_nothing()
        Dim folder = Directory.CreateDirectory(Path.Combine(Dir, "silent-ohne-ini")).FullName
        ' The short switch -s also starts silently. With no INI the program exits cleanly, leaves
        ' the Winlogon key empty and creates no log file.
        Assert.Empty(RunProgram(folder, NewRegistry(), "-s"))
        Assert.False(File.Exists(Path.Combine(folder, "Autologon.log")))
    End Sub

End Class
