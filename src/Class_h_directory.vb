' Wraps System.IO.Directory calls so that each operation returns True on success and False on any
' error instead of raising.
Imports System.IO


Public Class class_h_directory


#Region "Functions"

    Public Shared Function exists(ByVal xverz As String) As Boolean
        Dim xack As Boolean = False
        Try
            If System.IO.Directory.Exists(xverz) Then
                xack = True
            End If
        Catch ex As Exception
            xack = False
            'Fehler
        End Try
        Return xack
    End Function

    Public Shared Function create(ByVal xverz As String) As Boolean
        Dim xack As Boolean = False

        Try
            ' CreateDirectory also creates missing parent directories and succeeds when the
            ' directory already exists.
            System.IO.Directory.CreateDirectory(xverz)
            xack = True
            'Erfolg
        Catch ex As Exception
            xack = False
            'Fehler
        End Try
        Return xack
    End Function

    Public Shared Function delete(ByVal xverz As String, ByVal xrecursive As Boolean) As Boolean
        Dim xack As Boolean = False

        Try
            ' With xrecursive False, a directory that still has files or subdirectories cannot be
            ' deleted and False is returned.
            System.IO.Directory.Delete(xverz, xrecursive)
            xack = True
            'Erfolg
        Catch ex As Exception
            'Fehler
            xack = False
        End Try
        Return xack
    End Function

#End Region
End Class
