Imports System.Reflection
Imports System.Runtime.ExceptionServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs every test body on one UI thread (the program's forms live there), in a temporary folder
''' with its own Mono registry, and answers each message box the program opens.
''' </summary>
Public Module TestHost
    Public Const WinlogonKey As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"
    ''' <summary>
    ''' The same key as a Mono registry store keeps it on disk: a lowercase folder path whose values
    ''' land in values.xml.
    ''' </summary>
    Private Const WinlogonFolder As String = "LocalMachine/software/microsoft/windows nt/currentversion/winlogon"
    ''' <summary>
    ''' A new temporary folder for each test run, created when the module is first used; it becomes
    ''' the process's working directory.
    ''' </summary>
    Public Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "autologon-tests-" & Guid.NewGuid().ToString("N"))).FullName
    Public Shown As New List(Of String)
    Public Answer As DialogResult
    Public InDialog As Action

    ''' <summary>
    ''' Test bodies waiting for the UI thread, taken one at a time in order.
    ''' </summary>
    Private ReadOnly work As New Concurrent.BlockingCollection(Of Action)
    Private closer As Timer
    Private ui As Threading.Thread

    Private Sub Start_ui_thread()
        ui = New Threading.Thread(Sub()
                                      For Each a In work.GetConsumingEnumerable()
                                          a()
                                      Next
                                  End Sub)
        ' Background, so the waiting thread never keeps the process alive; STA, because forms and
        ' dialogs need a single-threaded apartment.
        ui.IsBackground = True
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        ' Later registry access goes to this new store. The first body runs only after these
        ' lines, because nothing is queued until Run is called next.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", NewRegistry())
        Directory.SetCurrentDirectory(Dir)
        Run(Sub()
                vcaption = "Autologon"
                vversion = "0.05"
                vlog_file = True
                ' This timer ticks only while a message loop runs on the UI thread, that is, while
                ' a message box or modal dialog is open inside a test body.
                closer = New Timer With {.Interval = 100}
                AddHandler closer.Tick, AddressOf Answer_open_forms
                closer.Start()
            End Sub)
    End Sub

    Public Sub Run(body As Action)
        If ui Is Nothing Then Start_ui_thread()
        Dim err As Exception = Nothing
        Using done As New Threading.ManualResetEventSlim
            work.Add(Sub()
                         Try
                             body()
                         Catch ex As Exception
                             err = ex
                         End Try
                         done.Set()
                     End Sub)
            ' Blocks the test thread until the body has finished on the UI thread; an exception
            ' from the body is rethrown here with its original stack.
            done.Wait()
        End Using
        If err IsNot Nothing Then ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    ' A message box gets Answer; the open INI dialog runs InDialog once, and is closed after it.
    Private Sub Answer_open_forms(sender As Object, e As EventArgs)
        ' Works on a copy of the list, since answering a form can close it and change OpenForms.
        For Each fm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If fm.GetType().Name = "MessageBoxForm" Then
                ' The message box form is recognised by its type name, and its private text field
                ' is read by reflection; one box is answered per tick.
                Shown.Add(fm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fm))
                ' Setting DialogResult on a modal form ends its loop, so the program's message box
                ' call returns Answer.
                fm.DialogResult = Answer
                Exit Sub
            End If
        Next
        If f_cc.Visible Then
            If InDialog Is Nothing Then
                f_cc.Close()
            Else
                ' Posted rather than called, so it runs after this tick returns, inside the
                ' dialog's own loop. If the dialog is still open on a later tick, it is closed.
                f_cc.BeginInvoke(InDialog)
                InDialog = Nothing
            End If
        End If
    End Sub

    ''' <summary>A new registry folder holding the Winlogon key, as stubs/winlogon-key.sh makes it.</summary>
    Public Function NewRegistry() As String
        Dim store = Path.Combine(Dir, "registry-" & Guid.NewGuid().ToString("N"))
        ' Pre-creates the Winlogon folder so that OpenSubKey finds the key in a new store.
        Directory.CreateDirectory(Path.Combine(store, WinlogonFolder))
        Return store
    End Function

    Public Function Winlogon() As Microsoft.Win32.RegistryKey
        Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey(WinlogonKey, True)
    End Function

    ''' <summary>The state of a new program start: a new main window and dialog, no INI, log or values.</summary>
    Public Sub Fresh()
        If f IsNot Nothing Then f.Dispose()
        f = New start
        f_cc = New Credentials_crypt
        f.Show()
        vsilent = False
        vcredentials_crypt = False
        vForceAutoLogon = True
        vDefaultUserName = ""
        vDefaultPassword = ""
        vDefaultDomainName = ""
        Class_h.error_description = ""
        vini_datei = "Autologon.ini"
        vlog_file_name = "Autologon.log"
        ' Both are relative names, so the files sit in the test folder; File.Delete ignores a file
        ' that does not exist.
        File.Delete(vini_datei)
        File.Delete(vlog_file_name)
        Dim key = Winlogon()
        ' Removes every Winlogon value, so each test starts from an empty key.
        For Each name In key.GetValueNames()
            key.DeleteValue(name)
        Next
        Shown.Clear()
        Answer = DialogResult.OK
        InDialog = Nothing
    End Sub

    Public Sub WriteIni(ParamArray lines As String())
        File.WriteAllLines(vini_datei, lines)
    End Sub

    Public Function Encrypt(plain As String) As String
        ' Uses the program's own key, IV, encoding flag and cipher mode, so the results match what
        ' the program reads and writes.
        Return Class_h.AES_Encrypt(plain, vcredentials_crypt_key, vcredentials_crypt_iv, vcredentials_crypt_unicode, vcredentials_crypt_mode)
    End Function

    Public Function Decrypt(cipher As String) As String
        Return Class_h.AES_Decrypt(cipher, vcredentials_crypt_key, vcredentials_crypt_iv, vcredentials_crypt_unicode, vcredentials_crypt_mode)
    End Function

    ''' <summary>Starts Autologon.exe under Mono as a user would, in its own folder and registry; returns the values it left in Winlogon.</summary>
    Public Function RunProgram(folder As String, registry As String, ParamArray args As String()) As Dictionary(Of String, String)
        ' Starts the program under mono with its path quoted and the arguments joined by spaces.
        ' The working folder is the one holding the test's INI.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Autologon.exe") & """ " & String.Join(" ", args))
        info.WorkingDirectory = folder
        info.UseShellExecute = False
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = registry
        info.RedirectStandardError = True
        Using p = Process.Start(info)
            ' Waits at most sixty seconds and kills a hung program, so the test ends instead of
            ' hanging. A non-zero exit shows the standard error text as the assertion message.
            Dim ended = p.WaitForExit(60000)
            If Not ended Then p.Kill()
            Assert.True(ended, "Autologon.exe did not end")
            Assert.True(p.ExitCode = 0, p.StandardError.ReadToEnd())
        End Using
        Dim values As New Dictionary(Of String, String)
        Dim xml = Path.Combine(registry, WinlogonFolder, "values.xml")
        ' No values.xml gives an empty dictionary; otherwise each value element maps its name
        ' attribute to its text.
        If File.Exists(xml) Then
            For Each v In XDocument.Load(xml).Root.Elements("value")
                values(v.Attribute("name").Value) = v.Value
            Next
        End If
        Return values
    End Function
End Module
