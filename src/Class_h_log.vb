' Writes one log record to up to two targets. When xLogFile is set, it appends a
' semicolon-separated line with timestamp, computer, user, Error or Info, source, action and
' description to the file Allgemein.vlog_file_name. When both xerror and xEventlog are set, it
' also writes an error entry to the Windows event log. Each target has its own Try, so a failed
' file write does not stop the event-log entry, and no failure reaches the caller.
Imports System.IO
Public Class Class_h_log

    Public Shared Sub write_log(xEventlog As Boolean, xLogFile As Boolean, xTable As Boolean, xerror As Boolean, xsource As String, xaktion As String, xdescription As String)
        If xLogFile = True Then
            Try
                Dim vline As String
                ' The timestamp puts day, month and four-digit year together without separators,
                ' followed by the time in 24-hour form.
                vline = Format(Now, "ddMMyyyy HH:mm:ss") & ";"
                vline = vline & Class_h_environment.computer() & ";"
                vline = vline & Class_h_environment.User() & ";"
                If xerror = True Then
                    vline = vline & "Error" & ";"
                Else
                    vline = vline & "Info" & ";"
                End If

                vline = vline & xsource & ";"
                vline = vline & xaktion & ";"
                vline = vline & xdescription & ";"

                Dim FILE_NAME As String = Allgemein.vlog_file_name
                ' Append mode creates the file if it is missing; the file is opened and closed on
                ' every call.
                Dim fileStream1 As New System.IO.FileStream(FILE_NAME, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.Write)
                Dim streamWriter1 As New System.IO.StreamWriter(fileStream1, System.Text.Encoding.Default)
                streamWriter1.WriteLine(vline)
                streamWriter1.Close()
                fileStream1.Close()
            Catch ex As Exception
            End Try


        End If

        'nur EventLog Fehlermeldungen loggen
        Try
            If xerror = True Then
                If xEventlog = True Then
                    ' Action and description are separated by a blank line and written as an Error
                    ' entry.
                    EventLog.WriteEntry("BRAMETOR_Update", xaktion & vbNewLine & vbNewLine & xdescription, EventLogEntryType.Error)
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
