''' <summary>
''' Forwards the main window's buttons to one shared Class_autologon instance: Button1 sets
''' autologon, Delete_btn calls autologon_delete and delete_info calls get_autologon. The INI button
''' copies the window's user name, password, domain and force flag into the f_cc dialog and shows it
''' modally. Two timers each act once: the silent one sets autologon, and the end one closes the
''' window.
''' </summary>
Public Class start

    Private autlog As New Class_autologon

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        autlog.set_autologon()
    End Sub

    Private Sub Delete_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Delete_btn.Click
        autlog.autologon_delete()
    End Sub

    Private Sub delete_info_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles delete_info.Click
        autlog.get_autologon()
    End Sub

    Private Sub INI_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles INI_btn.Click
        'INI-Datei mit den Werten des Hauptfensters erstellen
        f_cc.Username.Text = DefaultUserName.Text
        f_cc.pwd.Text = DefaultPassword.Text
        f_cc.DefaultDomainName.Text = DefaultDomainName.Text
        f_cc.ForceAutoLogon.Checked = ForceAutoLogon.Checked
        f_cc.ShowDialog(Me)
    End Sub

    Private Sub Timer_start_silent_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_start_silent.Tick
        ' Disabled before acting, so the timer cannot tick again while set_autologon and its
        ' message boxes keep the message loop running.
        Timer_start_silent.Enabled = False
        autlog.set_autologon()
    End Sub

    Private Sub Timer_ende_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_ende.Tick
        Timer_ende.Enabled = False
        Me.Close()
    End Sub

End Class
