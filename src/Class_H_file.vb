' Wraps System.IO.File and Path calls so that errors become plain return values such as False, 0
' or an empty string. copy can also show a message box and write a log entry through class_h_log.
' directory_get, size_get and size_get_to_text are instance methods, so they need an object of the
' class, and size_get_to_text builds on size_get.
Imports System.IO

Public Class class_h_file
#Region "Functions"


    Public Shared Function exists(ByVal xdatei As String) As Boolean
        Dim xack As Boolean = False
        Try
            If System.IO.File.Exists(xdatei) Then
                xack = True
            End If
        Catch ex As Exception
            xack = False
            'Fehler
        End Try
        Return xack
    End Function

    Public Shared Function copy(ByVal xdatei_source As String, ByVal xdatei_destination As String, ByVal xoverwrite As Boolean, ByVal xsilent As Boolean, ByVal xcaption As String, ByVal xlog As Boolean) As Boolean
        Dim xack As Boolean = False
        Try
            ' With xoverwrite False, an existing destination file makes the copy fail and return
            ' False.
            System.IO.File.Copy(xdatei_source, xdatei_destination, xoverwrite)
            xack = True
            'Erfolg
        Catch ex As Exception
            xack = False
            error_description = Err.Description
            If xsilent = False Then
                MsgBox("Beim Kopieren der Datei '" & xdatei_source & "' nach '" & xdatei_destination & "' ist ein Fehler aufgetreten (" & Err.Description & ").", MsgBoxStyle.Critical, xcaption)
            End If
            If xlog = True Then
                class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "file.copy()", xdatei_source & " -> " & xdatei_destination, Err.Description)
            End If
            'Fehler
        End Try
        Return xack
    End Function

    Public Function directory_get(ByVal xdatei As String) As String
        Dim xdir As String = ""
        Try
            ' A path that already names an existing directory is returned unchanged; otherwise its
            ' parent directory is taken, and an invalid path gives an empty string.
            If class_h_directory.exists(xdatei) = True Then
                xdir = xdatei
                Return xdir
            End If
        Catch ex As Exception

        End Try

        Try
            xdir = Path.GetDirectoryName(xdatei)
        Catch ex As Exception

        End Try
        Return xdir
    End Function

    Public Function size_get_to_text(ByVal xdatei As String) As String
        Dim xsize_int As Long
        xsize_int = size_get(xdatei)
        ' Dividing gives a Double that is rounded back into a Long. For example, 1536 bytes gives
        ' 1.5, which rounds to 2 kB, and files below about half a kilobyte end up at 0.
        xsize_int = xsize_int / 1024

        If xsize_int < 1024 Then
            ' Zero, which also covers missing or unreadable files, returns an empty string instead
            ' of 0 kB.
            If xsize_int = 0 Then
                Return ""
            Else
                Return xsize_int & " kB"
            End If
        Else
            ' Uses the already rounded kilobyte count, so 1536 kB is shown as 1.5 MB with the
            ' culture's decimal separator.
            Return Format(xsize_int / 1024, "0.0") & " MB"
        End If
    End Function

    Public Function size_get(ByVal xdatei As String) As Long
        Try
            Dim info As New System.IO.FileInfo(xdatei)
            Dim xsize As Long = info.Length

            ' A missing or inaccessible file makes FileInfo.Length raise, and the catch returns 0.
            size_get = xsize
        Catch ex As Exception
            'Fehler
            Return 0
        End Try
    End Function

    Public Shared Function extension_get(ByVal xdatei As String) As String
        Dim xextension As String = ""
        Try
            ' The extension includes its leading dot, and a path without extension gives an empty
            ' string.
            xextension = Path.GetExtension(xdatei)
        Catch ex As Exception
            xextension = ""
        End Try
        Return xextension
    End Function

    Public Shared Function filename_get(ByVal xdatei As String) As String
        Dim xfilename As String = ""
        Try
            xfilename = Path.GetFileName(xdatei)
        Catch ex As Exception
            xfilename = ""
        End Try
        Return xfilename
    End Function

    Public Shared Function filename_without_extension_get(ByVal xdatei As String) As String
        Dim xfilename As String = ""
        Try
            xfilename = Path.GetFileNameWithoutExtension(xdatei)
        Catch ex As Exception
            xfilename = ""
        End Try
        Return xfilename
    End Function


#End Region

End Class
