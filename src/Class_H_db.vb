' Runs SQL against one shared OleDb connection, v_db, whose connection string db_open builds from
' v_db_typ, v_db_name, v_db_server, v_db_user and v_db_pwd. The scalar readers and db_to_dt each
' open the connection, run one SQL text, close it again and fall back to a fixed value if anything
' fails. Failures are logged through class_h_log.write_log and their message is kept in
' error_description. db_execute and dt_to_db write data. The sql_ helpers turn strings, numbers,
' booleans and dates into SQL literals that callers splice into statement text.
Imports System.Data.OleDb

Public Class class_h_db
#Region "Functions"


    ''' <summary>Opens the required database according to Allgemein.v_db_xyz variables</summary>
    ''' <returns>True -> Database opened, else false</returns>
    ''' <remarks></remarks>
    Public Shared Function db_open() As Boolean
        Dim xsql As String = ""
        ' A v_db_typ other than 1 or 2 leaves xsql empty, so opening a closed connection with it
        ' raises an error and the function returns False.
        Select Case v_db_typ
            Case 1 'MS-ACCESS (Microsoft Jet 1997 (.mdb))
                xsql = "Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & v_db_name
            Case 2 'MS-SQL-Server
                ' An empty user name selects Windows authentication, and an empty password leaves
                ' the Password key out of the string.
                If v_db_user = "" Then 'Trusted Connection = True
                    xsql = "Provider=SQLOLEDB;Data Source=" & v_db_server & ";Initial Catalog=" & v_db_name & ";Integrated Security=SSPI"
                Else
                    If v_db_pwd = "" Then 'ohne Passwort
                        xsql = "Provider=SQLOLEDB;Data Source=" & v_db_server & ";Initial Catalog=" & v_db_name & ";User Id=" & v_db_user
                    Else 'Mit Passswort
                        xsql = "Provider=SQLOLEDB;Data Source=" & v_db_server & ";Initial Catalog=" & v_db_name & ";User Id=" & v_db_user & ";Password=" & v_db_pwd
                    End If
                End If
        End Select
        Try
            ' The connection string is only replaced while the connection is not open, so an
            ' already open connection is reused even if the v_db_ settings have changed since.
            If v_db.State <> ConnectionState.Open Then
                v_db.ConnectionString = xsql
                v_db.Open()
            End If

            Return True
        Catch ex As Exception
            error_description = Err.Description
            Return False
        Finally

        End Try

    End Function

    Public Shared Function db_close() As Boolean
        Try
            ' Closing is skipped when the state is already Closed, so calling this after a failed
            ' open or twice in a row still returns True.
            If Allgemein.v_db.State <> ConnectionState.Closed Then
                Allgemein.v_db.Close()
            End If
            db_close = True
        Catch ex As Exception
            db_close = False
        End Try
    End Function

    Public Shared Function get_double(ByVal xsql As String) As Double
        ' The -1 set here is what callers get when opening or executing fails; a database NULL
        ' yields 0 instead.
        Dim xvalue As Double = -1
        Try
            ' The result of db_open is not checked; if it failed, the execute below raises and the
            ' catch logs the error and returns the fallback.
            db_open()
            Dim Command As New OleDbCommand
            Command.CommandText = xsql
            Command.Connection = v_db
            If IsDBNull(Command.ExecuteScalar) Then
                xvalue = 0
            Else
                xvalue = Command.ExecuteScalar
            End If
            class_h_db.db_close()
            'Erfolg
        Catch ex As Exception
            error_description = Err.Description
            class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, vlog_table, True, "get_double()", xsql, Err.Description)
            db_close()
        End Try
        Return xvalue
    End Function

    Public Shared Function get_boolean(ByVal xsql As String) As Boolean
        ' False is returned both for a NULL result and for any error, so callers cannot tell these
        ' cases apart.
        Dim xvalue As Boolean = False
        Try
            db_open()
            Dim Command As New OleDbCommand
            Command.CommandText = xsql
            Command.Connection = v_db
            If IsDBNull(Command.ExecuteScalar) Then
                xvalue = False
            Else
                xvalue = Command.ExecuteScalar
            End If
            class_h_db.db_close()
            'Erfolg
        Catch ex As Exception
            error_description = Err.Description
            class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, vlog_table, True, "get_boolean()", xsql, Err.Description)
            db_close()
        End Try
        Return xvalue
    End Function

    Public Shared Function get_date(ByVal xsql As String) As Date
        ' The date set here is returned for a NULL result and for any error.
        Dim xdate As Date = New Date(1900, 1, 1)
        Try
            db_open()
            Dim Command As New OleDbCommand
            Command.CommandText = xsql
            Command.Connection = v_db
            If IsDBNull(Command.ExecuteScalar) Then
                'nichts
            Else
                xdate = Command.ExecuteScalar
            End If
            class_h_db.db_close()
            'Erfolg
        Catch ex As Exception
            error_description = Err.Description
            class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, vlog_table, True, "get_date()", xsql, Err.Description)
            db_close()
        End Try
        Return xdate
    End Function

    Public Shared Function get_string(ByVal xsql As String) As String
        Dim xvalue As String = ""
        Try
            db_open()
            Dim Command As New OleDbCommand
            Command.CommandText = xsql
            Command.Connection = v_db
            If IsDBNull(Command.ExecuteScalar) Then
                xvalue = ""
            Else
                ' Leading and trailing spaces are removed from the returned text; NULL and errors
                ' both give an empty string.
                xvalue = Trim(Command.ExecuteScalar)
            End If
            db_close()

            'Erfolg
        Catch ex As Exception
            error_description = Err.Description
            class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, vlog_table, True, "get_sring()", xsql, Err.Description)
            db_close()
        End Try
        Return xvalue
    End Function

    Public Shared Function db_to_dt(ByVal xsql As String, ByVal xsilent As Boolean, ByVal xcaption As String) As DataTable
        ' Stays Nothing when anything fails, so callers must check for Nothing before using the
        ' table.
        Dim xdt As DataTable = Nothing
        Try
            db_open()

            Dim adapter As New OleDbDataAdapter
            Dim command As OleDbCommand
            command = New OleDbCommand
            command.Connection = v_db
            command.CommandText = xsql
            adapter.SelectCommand = command
            Dim dt = New DataTable()
            ' FillSchema runs before Fill so that the table takes its column types and key
            ' information from the source before the rows are loaded.
            adapter.FillSchema(dt, SchemaType.Source)
            adapter.Fill(dt)
            xdt = dt
            'DB-CLOSE
            db_close()


            'Erfolg

        Catch ex As Exception
            error_description = Err.Description
            ' With xsilent False, a message box with the SQL and the error text is shown using
            ' xcaption as the title; the error is logged either way.
            If xsilent = False Then
                MsgBox("Function db_to_dt():" & vbNewLine & "SQL: " & xsql & vbNewLine & " Err: " & Err.Description, MsgBoxStyle.Critical, xcaption)
            End If
            class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, vlog_table, True, "db_to_dt()", xsql, Err.Description)

            db_close()
        End Try
        Return xdt
    End Function

    ''' <summary>
    ''' Returns the cell at row xrow and column xcolumn, or xnullvalue when the cell is DBNull. It
    ''' also returns xnullvalue when the row index or column name does not exist, because that error
    ''' is caught.
    ''' </summary>
    Public Shared Function nz(ByVal dt As DataTable, ByVal xrow As Integer, ByVal xcolumn As String, ByVal xnullvalue As Object) As Object

        Dim xresult As Object = xnullvalue
        Try
            If IsDBNull(dt.Rows(xrow).Item(xcolumn)) Then
                xresult = xnullvalue
            Else
                xresult = dt.Rows(xrow).Item(xcolumn)
            End If

        Catch ex As Exception
            error_description = Err.Description
        End Try
        Return xresult
    End Function

    ''' <summary>
    ''' With xopen True the caller has already opened v_db and keeps it open across several calls;
    ''' with xopen False the connection is opened and closed here. The result is the number of
    ''' affected rows, or -1 on error.
    ''' </summary>
    Public Shared Function db_execute(ByVal xsql As String, ByVal xopen As Boolean) As Integer
        Dim xack As Integer = -1

        Try
            'Command
            If xopen = False Then db_open()
            Dim Command As New OleDbCommand
            Command.Connection = v_db
            Command.CommandText = xsql
            ' The command gives up after six seconds, which then counts as an error and returns
            ' -1.
            Command.CommandTimeout = 6
            xack = Command.ExecuteNonQuery '= n rows affected
            'Erfolg
        Catch ex As Exception
            class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, vlog_table, True, "dv_execute()", "SQL: " & xsql, Err.Description)
            error_description = Err.Description
            xack = -1
            ' After an error the connection is closed even when xopen is True, so a caller running
            ' several statements must open it again.
            db_close()
        Finally
            If xopen = False Then db_close()
        End Try
        Return xack
    End Function

    ''' <summary>
    ''' Writes every row of dt back as one UPDATE per row. Each column except xid_feld goes into the
    ''' SET list, and the row is matched by WHERE xid_feld equals that row's id value. Returns True
    ''' only when every row was updated without error.
    ''' </summary>
    Public Shared Function dt_to_db(ByVal dt As DataTable, ByVal xtabelle As String, ByVal xid_feld As String) As Boolean
        Dim xsql As String
        Dim xack As Boolean = False
        Dim xfeld, xwert, xdaten As String
        Try
            xdaten = ""
            For r = 0 To dt.Rows.Count - 1
                xfeld = ""
                xwert = ""
                xdaten = ""
                For c = 0 To dt.Columns.Count - 1
                    xfeld = dt.Columns(c).ColumnName
                    ' The id column is matched without regard to case and is left out of the SET
                    ' list.
                    If LCase(xfeld) <> LCase(xid_feld) Then
                        ' The .NET type name picks the literal format: DateTime goes through
                        ' sql_datum, String through sql_string, and every other type is converted
                        ' to Double and written with two decimals by sql_zahl.
                        Select Case dt.Columns(c).DataType.Name
                            Case "DateTime"
                                If IsDBNull(dt.Rows(r).Item(c)) Then
                                    xwert = " Null,"
                                Else
                                    Dim xdate As Date = dt.Rows(r).Item(c)
                                    xwert = sql_datum(xdate) & ","
                                End If

                            Case "String"
                                If IsDBNull(dt.Rows(r).Item(c)) Then
                                    xwert = " Null,"
                                Else

                                    xwert = dt.Rows(r).Item(c).ToString
                                    xwert = sql_string(xwert) & ","
                                End If

                            Case Else
                                If IsDBNull(dt.Rows(r).Item(c)) Then
                                    xwert = " Null,"
                                Else
                                    Dim xzahl As Double = dt.Rows(r).Item(c)
                                    xwert = sql_zahl(xzahl, 2) & ","
                                End If
                        End Select
                        xdaten = xdaten & xfeld & " = " & xwert
                    End If
                Next
                ' Removes the trailing comma of the last assignment. If the id column is the only
                ' column, xdaten is empty, Left gets a length of -1 and raises, so the catch logs
                ' and returns False.
                xdaten = Left(xdaten, Len(xdaten) - 1)
                xsql = "UPDATE " & xtabelle & " SET " & xdaten
                ' The id value is appended as it stands, without quotes or formatting.
                xsql = xsql & " WHERE " & xid_feld & " = " & dt.Rows(r).Item(xid_feld)
                ' Processing stops at the first failing row, so the rows before it stay updated
                ' and the rows after it are not written.
                If db_execute(xsql, False) = -1 Then
                    Return xack
                End If
            Next
            xack = True
        Catch ex As Exception
            class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, vlog_table, True, "dt_to_db()", xtabelle, Err.Description)
        End Try
        Return xack
    End Function


    Public Shared Function sql_string(ByVal xstring As String) As String
        '######################################################'
        'Beschreibung:   ersetzt ' durch ´                     '
        'Parameter:      Sting Text                            '
        'Parameter Out:  Text                                  '
        '######################################################'
        If Len(xstring) = 0 Then
            ' An empty or Nothing string becomes the unquoted keyword Null rather than an empty
            ' quoted string.
            sql_string = "Null"
            Exit Function
        End If
        ' An apostrophe becomes an acute accent and a percent sign becomes a space, so it's
        ' becomes 'it´s' after quoting.
        xstring = Replace(xstring, "'", "´")
        xstring = Replace(xstring, "%", " ")
        sql_string = "'" & xstring & "'"
    End Function

    Public Shared Function sql_boolean(ByVal xboolean As Boolean) As String
        '######################################################'
        'Beschreibung:   Liefert für SQL den 0 / 1 Wert aus    '
        '                einem Bool'schen Wert                 '
        'Parameter:      True/False                            '
        'Parameter Out:  1/0                                   '
        '######################################################'
        If xboolean = True Then
            ' The surrounding spaces let the result be concatenated directly between other SQL
            ' tokens.
            sql_boolean = " 1 "
        Else
            sql_boolean = " 0 "
        End If
    End Function

    Public Shared Function sql_boolean_int(ByVal xboolean As Boolean) As String
        '######################################################'
        'Beschreibung:   Liefert für SQL den 0 / -1 Wert aus   '
        '                einem Bool'schen Wert                 '
        'Parameter:      True/False                            '
        'Parameter Out:  -1/0                                  '
        '######################################################'
        If xboolean = True Then
            ' Same as sql_boolean except that True gives -1 instead of 1.
            sql_boolean_int = " -1 "
        Else
            sql_boolean_int = " 0 "
        End If
    End Function

    Public Shared Function sql_zahl(ByVal xzahl As Double, ByVal xkommastellen As Byte) As String
        Dim xanzahl_kommastellen As String = ""

        ' Values of xkommastellen above 5 match no case and leave the format string empty.
        Select Case xkommastellen
            Case 0
                xanzahl_kommastellen = "0"
            Case 1
                xanzahl_kommastellen = "0.0"
            Case 2
                xanzahl_kommastellen = "0.00"
            Case 3
                xanzahl_kommastellen = "0.000"
            Case 4
                xanzahl_kommastellen = "0.0000"
            Case 5
                xanzahl_kommastellen = "0.00000"
        End Select

        ' Format follows the current culture. Under a culture with a comma as decimal separator,
        ' 1234.5 with two places gives 1234,50, and the two Replace calls turn it into 1234.50.
        Dim xzahl_string As String = Format(xzahl, xanzahl_kommastellen)
        xzahl_string = Replace(xzahl_string, ".", "")
        xzahl_string = Replace(xzahl_string, ",", ".")
        Return xzahl_string
    End Function

    Public Shared Function sql_datum(ByVal xdate As Date, Optional ByVal xnull_uhr As Boolean = False) As String
        Dim xtext As String = ""
        If xnull_uhr = False Then
            ' Produces a quoted literal in the order day-month-year hour:minute:second with a
            ' 24-hour clock.
            xtext = "'" & Format(xdate, "dd") & "-" & Format(xdate, "MM") & "-" & Format(xdate, "yyyy") & " " & Format(xdate, "HH") & ":" & Format(xdate, "mm") & ":" & Format(xdate, "ss") & "'"
        Else
            ' With xnull_uhr True the time of day is dropped and written as midnight.
            xtext = "'" & Format(xdate, "dd") & "-" & Format(xdate, "MM") & "-" & Format(xdate, "yyyy") & " 00:00:00" & "'"
        End If
        Return xtext
    End Function

    Public Shared Function sql_datum_von_bis(ByVal xvon As Date, ByVal xbis As Date) As String
        Dim xstring As String = " BETWEEN '" & Format(xvon, "dd") & "-" & Format(xvon, "MM") & "-" & Format(xvon, "yyyy") & " 00:00:00'"
        ' The upper bound is the end of xbis, so the whole last day is included.
        xstring = xstring & " AND '" & Format(xbis, "dd") & "-" & Format(xbis, "MM") & "-" & Format(xbis, "yyyy") & " 23:59:59' "
        Return xstring
    End Function

    Public Shared Function sql_datum_am(ByVal xam As Date) As String
        ' Both bounds use the same day, from its first to its last second, so the whole day is
        ' matched.
        Dim xstring As String = " BETWEEN '" & Format(xam, "dd") & "-" & Format(xam, "MM") & "-" & Format(xam, "yyyy") & " 00:00:00'"
        xstring = xstring & " AND '" & Format(xam, "dd") & "-" & Format(xam, "MM") & "-" & Format(xam, "yyyy") & " 23:59:59' "
        Return xstring
    End Function


#End Region
End Class
