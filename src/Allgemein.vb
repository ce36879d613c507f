''' <summary>
''' Startup module for a Windows Forms tool that writes the Windows automatic logon values. It keeps
''' the program-wide settings as public fields and runs the start sequence from main. main fixes the
''' constants, then calls start_01 (command line, single-instance check, ini path, optional database
''' test), start_05 (loads ini values and the current registry state into the shared form f) and
''' start_08 (optional Excel). It stops at the first step that returns False, and only after all
''' three succeed does start_10 hand f to the message loop. Class_autologon reads these same fields
''' and the same form instance, so they must be set in this order before the form runs.
''' </summary>
Module Allgemein
    '
    Public v_db As New OleDb.OleDbConnection
    Public v_db_server As String
    Public v_db_name As String
    Public v_db_typ As Integer   '0-keine Verbdingung; 1-Access;2-SQL-Server  
    Public v_db_user As String = ""
    Public v_db_pwd As String = ""
    '
    Public vcaption As String
    '
    Public dt As New DataTable
    Public dt_log As DataTable
    Public dt_maps As DataTable
    '
    Public xtext_fehler As String = ""
    '
    Public vversion As String = ""
    '
    Public f As New start
    Public cl_al As New Class_Allgemein
    Public cl_h As New Class_h
    Public voffset_schatten As Integer
    '
    Public vlog_eventlog As Boolean
    Public vlog_file As Boolean
    Public vlog_table As Boolean
    Public vlog_file_name As String
    '
    Public vini_datei As String
    Public vverzeichnis_verarbeitet As String
    '
    Public vDefaultUserName As String = ""
    Public vDefaultDomainName As String = ""
    Public vDefaultPassword As String = ""
    ''' <summary>
    ''' Starts as True, but start_05 only ticks the ForceAutoLogon box when the ini value is "1".
    ''' The box, not this field, decides what set_autologon writes.
    ''' </summary>
    Public vForceAutoLogon As Boolean = True
    ''' <summary>
    ''' Shown in the password box in place of an encrypted ini password. If the box still holds
    ''' exactly this text, set_autologon takes the password as unchanged and decrypts
    ''' vDefaultPassword instead.
    ''' </summary>
    Public vCryptPassword_hidden As String = "*********"
    '
    Public vkill_process_sleep As Integer = 2000
    '
    Public vcopy As Boolean = False
    Public vexcel_use As Boolean
    Public excelworksheet As Object
    '
    Public vcredentials_crypt As Boolean = False
    Public vcredentials_crypt_mode As Integer = 1
    Public vcredentials_crypt_unicode As Boolean = False
    ''' <summary>
    ''' Key and IV, together with the unicode flag and mode above, are passed unchanged to
    ''' Class_h.AES_Decrypt when set_autologon decrypts the ini password. They must match the
    ''' settings used when the password was encrypted.
    ''' </summary>
    Public vcredentials_crypt_key As String = "<CRYPT_KEY>"
    Public vcredentials_crypt_iv As String = "<CRYPT_IV>"
    Public f_cc As New Credentials_crypt
    '
    Public vsilent As Boolean = False             '-> Programmstart erfolgt automatisch


    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the thread that runs the message loop,
    ''' and main is that thread.
    ''' </summary>
    <STAThread()>
    Sub main()
        '
        vversion = "0.05"        'Version nach Wunsch eintragen
        vcaption = "Autologon"

        'Datenbank
        v_db_typ = 0            '0-keine Verbdingung; 1-Access;2-SQL-Server
        '
        vexcel_use = False
        '
        vlog_eventlog = True  '-> wenn aktiv, wird jeder Fehler im Eventlog vermerkt (Eventviewer starten -> eigene Protokolle -> Anwendung)
        vlog_file = True      '-> wenn aktiv, wird jeder Fehler im Logfile vermerkt
        vlog_table = False    '-> wenn aktiv, wird jeder Fehler im SQL- bzw. Access-Logfile vermerkt (muo3a_logging.mdb bzw. muo3a_logging_sql)
        '
        vlog_file_name = Class_h.programm_verzeichnis & class_h_file.filename_without_extension_get(Class_h.programm_datei) & ".log"

        System.Windows.Forms.Application.EnableVisualStyles()

        ' Each start step returns False after it has already told the user or chosen to stop
        ' quietly. main then ends without ever showing the form.
        If start_01() = False Then
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If
        '
        If start_05() = False Then
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If
        '
        If start_08() = False Then
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If
        '
        start_10()
        '
        '---- ENDE
    End Sub
    '
    Function start_01() As Boolean
        Dim xpfad As String
        '
        start_01 = False
        '
        xpfad = class_h.programm_verzeichnis()
        '
        'Programmparameter: -silent -> startet das Programm so, dass es möglichst ohne Benutzer-Interaktion läuft
        'Beispiel für einen Aufruf: Autologon.exe -silent
        If My.Application.CommandLineArgs.Count > 0 Then
            ' Any argument containing "silent" or "-s" anywhere switches on silent mode, because
            ' InStr matches substrings. So "-silent", "/silent" and "-s" all count, and the first
            ' hit ends the scan. The ini file can also switch silent mode on later in start_05.
            For i = 0 To My.Application.CommandLineArgs.Count - 1
                If InStr(My.Application.CommandLineArgs(i), "silent") > 0 Then
                    vsilent = True
                    Exit For
                End If
                If InStr(My.Application.CommandLineArgs(i), "-s") > 0 Then
                    vsilent = True
                    Exit For
                End If
            Next
        End If
        '
        If class_h_environment.Process_is_running(class_h.programm_datei) > 1 Then
            MsgBox("Das Programm läuft bereits.")
            Exit Function
        End If
        '
        Dim xServer As String = ""
        '
        vini_datei = xpfad & class_h.programm_datei() & ".ini"
        ' Without an ini file, an interactive start goes on and uses registry or environment
        ' values later. A silent start returns False here, and the program ends.
        If class_h_file.exists(vini_datei) = False Then
            'darf unter Windows 7 / 8 nicht mehr in Programm Files geschrieben werden
            xServer = xpfad
            If vsilent = False Then
            Else
                Exit Function
            End If
        End If
        '
        'Datenbank auslesen
        Select Case v_db_typ
            Case 1 '-> MS-Access
                v_db_name = Class_h.ini_einlesen(vini_datei, "Datenbank")
                If class_h_file.exists(xServer) = False Then
                    MsgBox("In der Datei '" & class_h_file.filename_get(vini_datei) & "' ist keine Datenbank definiert (Datenbank= ...).", MsgBoxStyle.Critical, vcaption)
                End If
                v_db_name = xServer & "test.mdb"
            Case 2 '-> SQL-Server
                ' Four ini keys are read. Server and database name are required, while user and
                ' password may stay empty.
                v_db_server = Class_h.ini_einlesen(vini_datei, "SQL_Server")
                v_db_name = class_h.ini_einlesen(vini_datei, "SQL_DB")
                v_db_user = class_h.ini_einlesen(vini_datei, "SQL_User")
                v_db_pwd = class_h.ini_einlesen(vini_datei, "SQL_pwd")
                If v_db_server = "" Then
                    MsgBox("In der Datei '" & class_h_file.filename_get(vini_datei) & "' ist kein SQL-Server definiert (SQL_Server= ...).", MsgBoxStyle.Critical, vcaption)
                    Exit Function
                End If
                If v_db_name = "" Then
                    MsgBox("In der Datei '" & class_h_file.filename_get(vini_datei) & "' ist keine SQL-Datenbank definiert (SQL_DB=...).", MsgBoxStyle.Critical, vcaption)
                    Exit Function
                End If
        End Select
        '
        If v_db_typ > 0 Then
            If class_h_db.db_open() = False Then
                MsgBox("Auf die Datenbank '" & v_db_name & "' kann nicht zugegriffen werden (" & Class_h.error_description & ").", _
                       MsgBoxStyle.Critical, vcaption)
                Exit Function
            End If
            class_h_db.db_close()
        End If
        '
        start_01 = True
        '
    End Function
    '
    Function start_05() As Boolean
        '
        start_05 = False
        '
        Dim autlog As New Class_autologon
        '
        If class_h_file.exists(vini_datei) Then
            ' Ini values replace the module defaults. Without an ini file these stay empty, and
            ' the form is filled further down from the registry or the environment instead.
            vDefaultUserName = Class_h.ini_einlesen(vini_datei, "DefaultUserName")
            vDefaultPassword = Class_h.ini_einlesen(vini_datei, "DefaultPassword")
            vDefaultDomainName = Class_h.ini_einlesen(vini_datei, "DefaultDomainName")
            '
            '[verschlüsselung]
            Dim xcredentials_crypt As String = Class_h.ini_einlesen(vini_datei, "credentials_crypt")
            ' Only the exact text "1" switches encryption on; any other value keeps the default
            ' False.
            If xcredentials_crypt = "1" Then
                vcredentials_crypt = True
            End If
            '
            f.DefaultUserName.Text = vDefaultUserName
            ' When encryption is on, the box shows the placeholder and the encrypted text stays
            ' only in vDefaultPassword. An empty ini password leaves the box as it is.
            If vDefaultPassword <> "" Then
                If vcredentials_crypt Then
                    f.DefaultPassword.Text = vCryptPassword_hidden
                Else
                    f.DefaultPassword.Text = vDefaultPassword
                End If
            End If
            f.DefaultDomainName.Text = vDefaultDomainName
        End If
        'ForceAutoLogon
        Try
            ' Read errors are swallowed so a bad ForceAutoLogon or silent entry never stops the
            ' start. Only "1" changes anything, and any other value leaves the box as the form
            ' defines it.
            If class_h_file.exists(vini_datei) Then
                Dim xForceAutoLogon As String = Class_h.ini_einlesen(vini_datei, "ForceAutoLogon")
                If xForceAutoLogon = "1" Then
                    vForceAutoLogon = True
                    f.ForceAutoLogon.Checked = vForceAutoLogon
                End If
            End If
        Catch ex As Exception
        End Try
        'silent
        Try
            ' An ini value of "1" turns on silent mode just like the command-line switch. It is
            ' read before the form layout is chosen below.
            If class_h_file.exists(vini_datei) Then
                Dim xsilent As String = Class_h.ini_einlesen(vini_datei, "silent")
                If xsilent = "1" Then
                    vsilent = True
                End If
            End If
        Catch ex As Exception
        End Try
        '
        If vsilent Then
            '-> Programmstart erfolgt automatisch
        End If
        '
        If vsilent = False Then
            f.DefaultUserName.Enabled = True
            ' Only an interactive start without an ini file looks at the registry. If automatic
            ' logon is already active, it shows the delete controls and offers to load the current
            ' values.
            If class_h_file.exists(vini_datei) = False Then
                Dim lname As String = _
                    "SOFTWARE\" & _
                    "Microsoft\" & _
                    "Windows NT\" & _
                    "CurrentVersion\" & _
                    "Winlogon"
                Dim xwerte_eingelesen As Boolean = False
                Try
                    Dim hklm1 As Microsoft.Win32.RegistryKey
                    ' Opening the key writable needs administrator rights. If opening fails, or
                    ' the key is missing so GetValue is called on Nothing, the empty Catch takes
                    ' over and the fields fall back to the current user and domain.
                    hklm1 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(lname, True)
                    If hklm1.GetValue("AutoAdminLogon") = "1" Then
                        f.Delete_btn.Visible = True
                        f.delete_lbl.Visible = True
                        f.delete_info.Visible = True
                        ' No is the default button. Any answer other than No loads the registry
                        ' values into the form through get_autologon.
                        Dim xantwort As Integer = MsgBox("Autologon ist bereits gesetzt. Sollen die aktuellen Werte eingelesen werden?", MsgBoxStyle.Question + vbYesNo + vbDefaultButton2, vcaption)
                        If xantwort <> vbNo Then
                            autlog.get_autologon()
                            xwerte_eingelesen = True
                        End If
                    End If
                    hklm1.Close()
                Catch ex As Exception
                End Try
                ' The environment's user and domain are only a suggestion when nothing was loaded
                ' from the registry. Each lookup fails on its own without stopping the other.
                If xwerte_eingelesen = False Then
                    Try
                        f.DefaultUserName.Text = Class_h_environment.User
                    Catch ex As Exception
                    End Try
                    Try
                        f.DefaultDomainName.Text = Class_h_environment.Domainname
                    Catch ex As Exception
                    End Try
                End If
            End If
            '
        Else
            '-> Programmstart erfolgt automatisch
            f.ForceAutoLogon.Checked = False
            ' Silent mode hides the input controls and the set button, but the ini values stay in
            ' the fields. ForceAutoLogon is unticked here, so set_autologon writes "0" even if the
            ' ini file said "1".
            f.ForceAutoLogon.Visible = False
            f.Button1.Visible = False
            f.DefaultUserName.Visible = False
            f.Label1.Visible = False
            f.Label2.Visible = True
        End If
        Dim xtooltip As New ToolTip
        xtooltip.SetToolTip(f.Button1, "Autologon setzen")
        xtooltip.SetToolTip(f.ForceAutoLogon, "ForceAutoLogon")
        xtooltip.SetToolTip(f.DefaultUserName, "Username eingeben")
        xtooltip.SetToolTip(f.DefaultPassword, "Password eingeben")
        xtooltip.SetToolTip(f.DefaultDomainName, "Domain eingeben")
        xtooltip.SetToolTip(f.Delete_btn, "Autologon rücksetzen")
        xtooltip.SetToolTip(f.delete_info, "aktuelle Werte anzeigen")
        '
        start_05 = True
        '
    End Function
    '
    Function start_08() As Boolean
        start_08 = False
        'MS-Excel initialisieren -> da als Addin muss zuerst Excel initialisiert werden
        If vexcel_use = True Then
            Try
                ' Excel is created by late binding, so no Excel reference is needed at build time.
                ' With vexcel_use set to False in main, this step returns True without trying.
                excelworksheet = CreateObject("Excel.application")
            Catch ex As Exception
                xtext_fehler = "MS Excel kann nicht initialisiert werden (" & Err.Description & ")."
                MsgBox(xtext_fehler, MsgBoxStyle.Critical, vcaption)
                excelworksheet = Nothing
                Exit Function
            End Try
        End If
        start_08 = True
    End Function
    '
    Sub start_10()
        ' Application.Run below returns only when f closes, so this sub blocks for the whole life
        ' of the form.
        f.Text = vcaption & " " & vversion
        ' In silent mode, the form's Timer_start_silent is enabled before the message loop starts,
        ' and its ticks are handled once the loop runs.
        If vsilent Then
            '-> Programmstart erfolgt automatisch
            f.Timer_start_silent.Enabled = True
        End If
        Try
            Application.Run(f)
        Catch ex As Exception
            ' Any exception escaping the form is logged to the enabled targets. The message box is
            ' skipped in silent mode, and a failure of the box itself is ignored.
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, vcaption, "Application.Run", Err.Description)
            If vsilent = False Then
                Try
                    MsgBox(ex.Message, MsgBoxStyle.Critical, vcaption)
                Catch ex2 As Exception
                End Try
            End If
        End Try
    End Sub


End Module
