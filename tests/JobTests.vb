''' <summary>One test for each job the program offers, through the main window f, its buttons and the start functions.</summary>
Public Class JobTests

    <Fact>
    Public Sub Start_with_ini_fills_the_window()
        Run(Sub()
                Fresh()
                ' A key named DefaultUserNameAlt comes first, so seeing the expected user name in
                ' the window shows that the lookup matches the whole key and not a prefix. The
                ' password is stored encrypted, and credentials_crypt=1 marks it as such.
                WriteIni("DefaultUserNameAlt=bert", "DefaultUserName=anna", "DefaultPassword=" & Encrypt("geheim"), "DefaultDomainName=FIRMA",
                         "credentials_crypt=1", "ForceAutoLogon=1")
                Assert.True(start_05())
                Assert.Equal("anna", f.DefaultUserName.Text)
                ' The window never shows the decrypted password, only this fixed mask of nine
                ' asterisks.
                Assert.Equal("*********", f.DefaultPassword.Text)
                Assert.Equal("FIRMA", f.DefaultDomainName.Text)
                Assert.True(f.ForceAutoLogon.Checked)
                f.Timer_ende.Enabled = True
                start_10()
                ' The title joins vcaption and vversion with one space; the UI thread set these to
                ' Autologon and 0.05 when it started.
                Assert.Equal("Autologon 0.05", f.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub Start_without_ini_takes_the_environment_or_the_registry()
        Run(Sub()
                Fresh()
                ' With no INI and an empty Winlogon key, the user name falls back to the current
                ' environment user, the delete controls stay hidden and no message box opens.
                Assert.True(start_05())
                Assert.Equal(Environment.UserName, f.DefaultUserName.Text)
                Assert.False(f.Delete_btn.Visible)
                Assert.Empty(Shown)

                Fresh()
                ' AutoAdminLogon=1 means autologon is already set, so start_05 asks whether to
                ' read the current values. Answering Yes loads them and shows all three delete
                ' controls.
                Winlogon().SetValue("AutoAdminLogon", "1")
                Winlogon().SetValue("DefaultUserName", "bert")
                Winlogon().SetValue("DefaultDomainName", "FIRMA")
                Answer = DialogResult.Yes
                Assert.True(start_05())
                Assert.Equal({"Autologon ist bereits gesetzt. Sollen die aktuellen Werte eingelesen werden?"}, Shown)
                Assert.Equal("bert", f.DefaultUserName.Text)
                Assert.Equal("FIRMA", f.DefaultDomainName.Text)
                Assert.True(f.Delete_btn.Visible AndAlso f.delete_lbl.Visible AndAlso f.delete_info.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub Set_autologon_writes_the_registry()
        Run(Sub()
                Fresh()
                f.DefaultUserName.Text = "anna"
                f.DefaultPassword.Text = "geheim"
                f.DefaultDomainName.Text = "FIRMA"
                f.ForceAutoLogon.Checked = True
                ' PerformClick only raises Click on a visible, enabled button; Fresh made it
                ' visible by showing the window.
                f.Button1.PerformClick()
                Assert.Equal("1", Winlogon().GetValue("AutoAdminLogon"))
                Assert.Equal("anna", Winlogon().GetValue("DefaultUserName"))
                Assert.Equal("geheim", Winlogon().GetValue("DefaultPassword"))
                Assert.Equal("FIRMA", Winlogon().GetValue("DefaultDomainName"))
                ' A checked ForceAutoLogon becomes the string 1, and the password is stored as
                ' plain text.
                Assert.Equal("1", Winlogon().GetValue("ForceAutoLogon"))
                Assert.Equal("Fertig!", f.Status.Text)
                Assert.Equal({"Die Registry-Keys wurden gesetzt."}, Shown)
                ' After success the end timer is armed, so the window would close itself on its
                ' next tick.
                Assert.True(f.Timer_ende.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub Reset_autologon_clears_AutoAdminLogon()
        Run(Sub()
                Fresh()
                Winlogon().SetValue("AutoAdminLogon", "1")
                Winlogon().SetValue("DefaultPassword", "geheim")
                ' Answering No leaves the fields unfilled. After the delete click, AutoAdminLogon
                ' reads 0 and the stored password value is removed entirely.
                Answer = DialogResult.No
                start_05()
                f.Delete_btn.PerformClick()
                Assert.Equal("0", Winlogon().GetValue("AutoAdminLogon"))
                Assert.Null(Winlogon().GetValue("DefaultPassword"))
                Assert.Equal("Autologon wurde rückgesetzt.", f.Status.Text)
                Assert.False(f.Delete_btn.Visible OrElse f.delete_lbl.Visible OrElse f.delete_info.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub Show_current_values_reads_the_registry()
        Run(Sub()
                Fresh()
                Winlogon().SetValue("AutoAdminLogon", "1")
                Winlogon().SetValue("DefaultUserName", "bert")
                Winlogon().SetValue("DefaultPassword", "kennwort")
                Winlogon().SetValue("DefaultDomainName", "FIRMA")
                Answer = DialogResult.No
                start_05()
                ' The delete_info button reads the Winlogon values back into the fields, including
                ' the password in plain text, unlike the masked INI start.
                f.delete_info.PerformClick()
                Assert.Equal("bert", f.DefaultUserName.Text)
                Assert.Equal("kennwort", f.DefaultPassword.Text)
                Assert.Equal("FIRMA", f.DefaultDomainName.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub Silent_start_sets_autologon_from_the_ini_and_ends()
        Dim folder = Path.Combine(Dir, "silent")
        Directory.CreateDirectory(folder)
        File.WriteAllLines(Path.Combine(folder, "Autologon.ini"), {"DefaultUserName=anna", "DefaultPassword=geheim", "ForceAutoLogon=1"})
        ' Runs the real program in its own folder and registry store, so only the INI there
        ' supplies the values.
        Dim values = RunProgram(folder, NewRegistry(), "-silent")
        Assert.Equal("1", values("AutoAdminLogon"))
        Assert.Equal("anna", values("DefaultUserName"))
        Assert.Equal("geheim", values("DefaultPassword"))
        ' The INI asks for ForceAutoLogon=1, but a silent start writes 0.
        Assert.Equal("0", values("ForceAutoLogon"))
    End Sub

    <Fact>
    Public Sub Ini_dialog_writes_the_ini_with_encrypted_password()
        Run(Sub()
                Fresh()
                ' The existing INI holds a section header, a comment and a key containing a space;
                ' the write must keep these first three lines untouched.
                WriteIni("[Autologon]", "; Kommentar = Beispiel", "alter Name=x")
                f.DefaultUserName.Text = "anna"
                f.DefaultPassword.Text = "Kennwört"
                f.DefaultDomainName.Text = "FIRMA"
                f.ForceAutoLogon.Checked = True
                ' INI_btn blocks in ShowDialog. The host's timer therefore queues the write click
                ' once it sees the dialog visible, and the click runs inside the dialog's loop.
                InDialog = Sub() f_cc.INIwrite_btn.PerformClick()
                f.INI_btn.PerformClick()
                Assert.Equal({"Die INI-Datei wurde aktualisiert."}, Shown)
                Assert.False(f_cc.Visible)
                Assert.Equal("1", Class_h.ini_einlesen(vini_datei, "credentials_crypt"))
                Assert.Equal("anna", Class_h.ini_einlesen(vini_datei, "DefaultUserName"))
                Assert.NotEqual("Kennwört", Class_h.ini_einlesen(vini_datei, "DefaultPassword"))
                ' The stored password differs from the plain one, yet decrypts back to it with the
                ' program's key settings, non-ASCII letter included.
                Assert.Equal("Kennwört", Decrypt(Class_h.ini_einlesen(vini_datei, "DefaultPassword")))
                Assert.Equal("FIRMA", Class_h.ini_einlesen(vini_datei, "DefaultDomainName"))
                Assert.Equal("1", Class_h.ini_einlesen(vini_datei, "ForceAutoLogon"))
                Assert.Equal({"[Autologon]", "; Kommentar = Beispiel", "alter Name=x"}, File.ReadAllLines(vini_datei).Take(3))
            End Sub)
    End Sub

    <Fact>
    Public Sub Second_start_says_the_program_runs_already()
        ' A process under the program's own name stands for the instance already running.
        Dim twin = Path.Combine(Dir, Class_h.programm_datei())
        ' Copies /bin/sleep under the program's file name and runs it for sixty seconds, so a
        ' process with that name is running. The Finally kills it even when an assertion throws.
        File.Copy("/bin/sleep", twin, True)
        Using running = Process.Start(twin, "60")
            Try
                Run(Sub()
                        Fresh()
                        Assert.False(start_01())
                        Assert.Equal({"Das Programm läuft bereits."}, Shown)
                    End Sub)
            Finally
                running.Kill()
            End Try
        End Using
    End Sub

End Class
