Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Security.Cryptography
''' <summary>
''' Shared helpers for a Windows Forms program: AES (Rijndael) encryption and decryption of strings
''' as Base64 text, starting external processes, copying text to the clipboard, locating the running
''' executable, and reading and writing key=value settings files. The nested classes re-expose other
''' helper classes under this class's name. All methods are shared and keep no state of their own
''' besides error_description, which several exception handlers set and callers read after a failed
''' call. For a round trip, AES_Encrypt and AES_Decrypt need the same key, IV, encoding flag and
''' mode. ini_einlesen reads the lines that ini_schreiben writes.
''' </summary>
Public Class Class_h

    ''' <summary>
    ''' Each nested class only inherits a helper class and adds nothing, so the helpers can be
    ''' reached as Class_h.file, Class_h.db and so on.
    ''' </summary>
    Public Class file
        Inherits class_h_file
    End Class
    Public Class directory
        Inherits class_h_directory
    End Class
    Public Class environment
        Inherits Class_h_environment
    End Class
    Public Class log
        Inherits Class_h_log
    End Class
    Public Class Form
        Inherits Class_h_Form
    End Class
    Public Class db
        Inherits class_h_db
    End Class

    ''' <summary>
    ''' Encrypts the UTF-8 bytes of xinput and returns Base64. On any exception it logs and returns
    ''' an empty string without setting error_description. xmode is the integer value of a
    ''' CipherMode.
    ''' </summary>
    Public Shared Function AES_Encrypt(ByVal xinput As String, ByVal xkey As String, ByVal xiv As String, ByVal xunicode_utf16 As Boolean, ByVal xmode As Integer) As String

        Dim xreturn As String
        Dim xiv_bytes As Byte()
        Dim xkey_bytes As Byte()
        ' Lengths are in characters. With ASCII one character is one byte, which gives a 32-byte
        ' (AES-256) key and a 16-byte IV.
        Dim xkey_length As Integer = 32
        Dim xiv_length As Integer = 16
        Dim xencryptor As ICryptoTransform
        Dim xklartext As Byte()
        Dim aesAlg As RijndaelManaged

        ' '' kleiner machen für unicode UTF8 7-bit verträglich
        ' '' XXX so verhält es sich auch, wenn UTF8 in Php nicht geht XXX
        If xunicode_utf16 Then
            ' UTF-16 uses two bytes per character, so halving the character counts keeps the byte
            ' sizes: 16 characters give 32 key bytes and 8 characters give 16 IV bytes.
            xkey_length = 16
            xiv_length = 8
        End If

        ' '' teilweise sogar 24 Zeichen Key qwertzuiopüASDFGHJKL
        ' '' viele verschiedene Varianten vorhanden - mit 32 Zeichen test
        If xunicode_utf16 Then
            ' PadRight fills a short key with '*' but never shortens a longer one. An over-long
            ' key therefore gives an invalid key size, the Key assignment throws and the empty
            ' result is returned. Example: "abc" with xunicode_utf16 False becomes "abc" plus 29
            ' '*', which is 32 bytes.
            xkey_bytes = (New System.Text.UnicodeEncoding).GetBytes(xkey.PadRight(xkey_length, "*"c))
            xiv_bytes = (New System.Text.UnicodeEncoding).GetBytes(xiv.PadRight(xiv_length, "*"c))
        Else
            ' ASCII encoding turns every non-ASCII character into '?', so keys that differ only in
            ' such characters produce the same key bytes.
            xkey_bytes = System.Text.Encoding.ASCII.GetBytes(xkey.PadRight(xkey_length, "*"c))
            xiv_bytes = System.Text.Encoding.ASCII.GetBytes(xiv.PadRight(xiv_length, "*"c))
        End If

        aesAlg = New RijndaelManaged

        ' '' key eintragen
        xreturn = ""
        Try
            With aesAlg
                .Key = xkey_bytes
                ' The integer goes straight into the CipherMode property. The Select below
                ' supplies the caller's IV only for CBC; other modes keep the IV the algorithm
                ' object already holds.
                .Mode = xmode

                ' '' nur wenn iv Mode CBC=1
                Select Case xmode
                    Case CipherMode.CBC
                        .IV = xiv_bytes
                    Case CipherMode.ECB
                        'nichts erforderlich
                End Select

                xencryptor = .CreateEncryptor()

                ' The plaintext is always UTF-8. xunicode_utf16 only changes how the key and IV
                ' are turned into bytes.
                xklartext = System.Text.Encoding.UTF8.GetBytes(xinput)
                xreturn = System.Convert.ToBase64String(xencryptor.TransformFinalBlock(xklartext, 0, xklartext.Length))
            End With

        Catch ex As Exception
            Class_h_log.write_log(True, Allgemein.vlog_file, Allgemein.vlog_table, True, "Einstellungen", "AES_Encrypt", Err.Description)
            xreturn = ""
        End Try

        Return xreturn

    End Function

    ''' <summary>
    ''' Shared by all callers and assigned only in exception handlers. It therefore keeps the text
    ''' of the last failure until another failure overwrites it, and a successful call does not
    ''' clear it.
    ''' </summary>
    Public Shared Property error_description() As String


    ''' <summary>
    ''' Reverses AES_Encrypt: it Base64-decodes xinput, decrypts with a key and IV derived exactly
    ''' as in AES_Encrypt, and reads the result as UTF-8. On failure it returns "" and sets
    ''' error_description.
    ''' </summary>
    Public Shared Function AES_Decrypt(ByVal xinput As String, ByVal xkey As String, ByVal xiv As String, ByVal xunicode_utf16 As Boolean, ByVal xmode As Integer) As String

        Dim aesAlg As RijndaelManaged

        Dim xIV_byte() As Byte
        Dim xkey_byte() As Byte


        Dim xIV_length As Integer
        Dim xkey_length As Integer

        Dim xreturn As String = ""

        Dim xdecryptor As ICryptoTransform

        Dim xchiffre As Byte()

        Try

            aesAlg = New RijndaelManaged

            ' '' kleiner machen für unicode UTF8 7-bit verträglich
            ' '' XXX so verhält es sich auch, wenn UTF8 in Php nicht geht XXX
            xkey_length = 32
            xIV_length = 16
            If xunicode_utf16 Then
                xkey_length = 16
                xIV_length = 8
            End If

            ' '' teilweise sogar 24 Zeichen Key qwertzuiopüASDFGHJKL
            ' '' viele verschiedene Varianten vorhanden - mit 32 Zeichen test

            If xunicode_utf16 Then
                xkey_byte = (New System.Text.UnicodeEncoding).GetBytes(xkey.PadRight(xkey_length, "*"c))
                xIV_byte = (New System.Text.UnicodeEncoding).GetBytes(xiv.PadRight(xIV_length, "*"c))
            Else
                xkey_byte = System.Text.Encoding.ASCII.GetBytes(xkey.PadRight(xkey_length, "*"c))
                xIV_byte = System.Text.Encoding.ASCII.GetBytes(xiv.PadRight(xIV_length, "*"c))
            End If

            ' '' key eintragen
            With aesAlg
                .Key = xkey_byte
                .Mode = xmode

                ' '' nur wenn iv Mode CBC=1
                Select Case xmode
                    Case CipherMode.CBC
                        .IV = xIV_byte
                    Case CipherMode.ECB
                        'nichts erforderlich
                End Select

                xdecryptor = .CreateDecryptor()
                xchiffre = Convert.FromBase64String(xinput)
                ' A wrong key or IV typically shows up here as a padding error from
                ' TransformFinalBlock.
                xreturn = System.Text.Encoding.UTF8.GetString((xdecryptor.TransformFinalBlock(xchiffre, 0, xchiffre.Length)))

            End With

        Catch ex As Exception
            Dim xerror_description As String = Err.Description
            ' Compares against the German-language text of the padding exception. That case is not
            ' logged and gets a friendlier error_description. Exception messages depend on the
            ' system language, so on other systems this error takes the logging branch instead.
            If xerror_description = "Zeichenabstände sind ungültig und können nicht entfernt werden." Then
                error_description = "Ungültiger Key bzw. IV (AES/Rijndael Entschlüsselung)"
            Else
                Class_h_log.write_log(True, Allgemein.vlog_file, Allgemein.vlog_table, True, "Einstellungen", "AES_Decrypt", Err.Description)
                error_description = Err.Description
            End If
            xreturn = ""
        End Try

        Return xreturn

    End Function
    ''' <summary>
    ''' Starts xprogramm, which can be a program or document, without waiting. Returns True if
    ''' starting did not throw. Any returned process object is disposed at once, which does not stop
    ''' the started process.
    ''' </summary>
    Public Shared Function shell_run_short(ByVal xprogramm As String, ByVal xsilent As Boolean, ByVal xcaption As String) As Boolean
        shell_run_short = False

        Try
            Dim xprocess As System.Diagnostics.Process = System.Diagnostics.Process.Start(xprogramm)
            If xprocess IsNot Nothing Then xprocess.Dispose()
            shell_run_short = True
        Catch ex As Exception
            error_description = Err.Description
        End Try
    End Function

    ''' <summary>
    ''' The clipboard is cleared first. If SetText then throws, for example on null or empty text,
    ''' the clipboard stays empty and only error_description records why.
    ''' </summary>
    Public Shared Sub clipboard_copy_text(ByVal xtext As String)
        Try
            System.Windows.Forms.Clipboard.Clear()
            System.Windows.Forms.Clipboard.SetText(xtext)
        Catch ex As Exception
            error_description = Err.Description
        End Try
    End Sub

    ''' <summary>
    ''' Returns the process exit code, -1 if starting fails, and 0 when the exit code cannot be
    ''' read.
    ''' </summary>
    Public Shared Function shell_run(ByVal xprogramm As String, ByVal xarguments As String, ByVal xworkingdirectory As String, ByVal xWaitForExit As Boolean, ByVal xsilent As Boolean, ByVal xcaption As String) As Integer
        Try
            Dim xprocess As New System.Diagnostics.Process
            xprocess.StartInfo.FileName = xprogramm
            xprocess.StartInfo.Arguments = xarguments
            xprocess.StartInfo.WorkingDirectory = xworkingdirectory
            xprocess.Start()
            If xWaitForExit Then
                xprocess.WaitForExit()
            End If

            Try
                ' If the method did not wait, a still-running process has no exit code yet.
                ' ExitCode then throws and the result is 0, which looks the same as a real exit
                ' code of 0.
                shell_run = xprocess.ExitCode
            Catch ex_err As Exception
                shell_run = 0
            End Try

            xprocess.Dispose()
        Catch ex As Exception
            If xsilent = False Then
                ' Only the non-silent path shows a message box; both paths set error_description.
                MsgBox(Err.Description, MsgBoxStyle.Critical, Allgemein.vcaption)
            End If
            error_description = Err.Description
            shell_run = -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the value of the first line whose name matches xeintrag case-insensitively. Returns
    ''' "" if the file is missing or unreadable, or if no line matches.
    ''' </summary>
    Public Shared Function ini_einlesen(ByVal xdatei As String, ByVal xeintrag As String) As String
        Dim xreturn As String = ""
        Try
            Dim xdateistream As New FileStream(xdatei, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim xstreamreader As New StreamReader(xdateistream, Encoding.Default)

            xeintrag = LCase(xeintrag)
            Dim xzeile As String
            Do While xstreamreader.Peek <> -1
                xzeile = xstreamreader.ReadLine
                ' The character after the name must be a space, '=', '#' or tab, so "port" does
                ' not match "portal=5". A line that is exactly the name also matches, because
                ' InStr finds an empty search string, and the result is "".
                If LCase(Left(xzeile, Len(xeintrag))) = xeintrag AndAlso InStr(" =#" & vbTab, Mid$(xzeile, Len(xeintrag) + 1, 1)) > 0 Then
                    ' gefunden = normaler INI-Eintrag (der ganze Name, nicht nur der Anfang eines längeren)
                    xzeile = Mid$(xzeile, Len(xeintrag) + 1)
                    xzeile = Trim(xzeile)
                    ' Kommentar trennen
                    If InStr(xzeile, "#") > 0 Then
                        xzeile = Trim(Left$(xzeile, InStr(xzeile, "#") - 1))
                        ' Tabs are removed only when the line had a comment.
                        xzeile = Replace(xzeile, Chr(9), "")
                    End If
                    ' '=' wegnehmen
                    If Left(xzeile, 1) = "=" Then
                        xzeile = Mid(xzeile, 2)
                    End If
                    ' '=' etc wegnehmen
                    xzeile = Trim(xzeile)
                    xreturn = xzeile
                    xstreamreader.Close()
                    xdateistream.Close()
                    Return xreturn
                End If
            Loop
            xstreamreader.Close()
            xdateistream.Close()
        Catch ex As Exception
        End Try

        Return xreturn

    End Function

    Public Shared Function programm_verzeichnis() As String
        ' c:\programme\meinprogramm\calling.exe -> c:\programme\meinprogramm\
        Dim xfilename As String = Application.ExecutablePath
        ' The result keeps the trailing backslash, so a file name can be appended directly.
        Return Left$(xfilename, InStrRev(xfilename, "\"))
    End Function

    Public Shared Function programm_datei() As String
        ' c:\programme\meinprogramm\calling.exe -> calling
        programm_datei = ""
        Try
            Dim xf As String = Application.ExecutablePath
            ' Returns "" if the helper call throws.
            programm_datei = class_h_file.filename_without_extension_get(xf)
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Rewrites the whole file. Every existing line is kept in order, lines whose name matches get
    ''' the new value, and if none matched a new line is appended. Returns True only after the file
    ''' has been written.
    ''' </summary>
    Public Shared Function ini_schreiben(ByVal xdatei As String, ByVal xeintrag As String, ByVal xwert_neu As String) As Boolean
        Dim x As String = ""

        Dim xdateistream As FileStream
        Dim xstreamwriter As StreamWriter

        ini_schreiben = False

        Dim xwert_wurde_verändert As Boolean

        Try

            ' The XmlDocument serves only as an ordered list. Each line becomes an attribute z0,
            ' z1, ... of one element, and the names stay unique because the number is the current
            ' attribute count.
            Dim xxmldoc As New XmlDocument


            xwert_wurde_verändert = False


            ' '' XML-Tag erzeugen
            Dim xchildnode As XmlNode

            ' '' XML-Tag erzeugen
            Dim xparentnode As XmlNode = xxmldoc.CreateNode(XmlNodeType.Element, "XML", "")
            Dim xzeile As String
            If class_h_file.exists(xdatei) Then
                ' '' Datei existiert schon: XML-Array aktualisieren
                xdateistream = New FileStream(xdatei, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim xstreamreader As New StreamReader(xdateistream, Encoding.Default)
                xeintrag = LCase(xeintrag)
                Dim xspaltentrennung As Integer
                Do While xstreamreader.Peek <> -1
                    xzeile = xstreamreader.ReadLine
                    ' jede Zeile bleibt erhalten (auch Abschnitte und Kommentare), unter fortlaufendem Namen
                    xchildnode = xxmldoc.CreateNode(XmlNodeType.Attribute, "z" & xparentnode.Attributes.Count, "")
                    xchildnode.Value = xzeile
                    xspaltentrennung = InStr(xzeile, "=")
                    If xspaltentrennung > 0 Then ' Spaltentrennungssymbol muss drin vorkommen
                        ' The name is the trimmed text before the first '='. Lines without '=' are
                        ' copied unchanged and never replaced; this includes sections, comments
                        ' and "name value" lines that ini_einlesen would accept.
                        x = LCase(Trim(Left$(xzeile, xspaltentrennung - 1)))

                        If x = LCase(xeintrag) Then
                            ' The rebuilt line uses the lowercased name and drops spaces and any
                            ' trailing comment, and every matching line is replaced. Example:
                            ' "Port = 1 # x" with entry "PORT" and value "2" becomes "port=2".
                            xchildnode.Value = x & "=" & xwert_neu
                            xwert_wurde_verändert = True
                        End If
                    End If
                    xparentnode.Attributes.Append(xchildnode)
                Loop
                xstreamreader.Close()
                xdateistream.Close()
            Else

                ' '' nix auszutauschender eintrag

            End If

            ' This also covers a missing file, which is then created with this single line.
            If xwert_wurde_verändert = False Then
                ' '' Datei nicht gefunden ODER eintrag nicht gefunden -> neuen Eintrag anlegen
                xchildnode = xxmldoc.CreateNode(XmlNodeType.Attribute, "z" & xparentnode.Attributes.Count, "")
                xchildnode.Value = LCase(xeintrag) & "=" & xwert_neu
                xparentnode.Attributes.Append(xchildnode)
            End If


            xxmldoc.AppendChild(xparentnode)

            ' '' Datei änderbar machen nach File-Erstellung
            xdateistream = New FileStream(xdatei, FileMode.Create, FileAccess.Write, FileShare.Write)
            xstreamwriter = New StreamWriter(xdateistream, System.Text.Encoding.Default)

            ' The attributes come back in append order, which preserves the original line order.
            For x_i As Integer = 0 To xxmldoc.FirstChild.Attributes.Count - 1
                xzeile = xxmldoc.FirstChild.Attributes.Item(x_i).InnerText
                xstreamwriter.WriteLine(xzeile)
            Next

            xstreamwriter.Close()
            xdateistream.Close()

            ini_schreiben = True

        Catch ex As Exception
            error_description = Err.Description
        End Try

    End Function

End Class
