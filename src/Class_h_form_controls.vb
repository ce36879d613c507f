' Helpers for Windows Forms controls: they read a TextBox with a fallback value, build a
' twelve-row month table that can be bound to a ComboBox, and draw borders or rounded outlines.
' The drawing helpers take the caller's PaintEventArgs and draw on its Graphics, using each
' control's Left and Top, which are relative to that control's parent. textbox_all_bordercolor
' uses typ_get to pick out TextBoxes by their runtime type name. Drawing failures are caught and
' dropped, while textbox_nz records and logs its errors through Class_h_log.write_log.
Imports System.Data

Public Class Class_h_form_controls

    ''' <summary>
    ''' Empty text, including Nothing because Len returns 0 for it, yields xnullvalue; otherwise the
    ''' text is returned as an Object.
    ''' </summary>
    Public Shared Function textbox_nz(xtextbox As TextBox, xnullvalue As Object) As Object
        Dim result As Object = xnullvalue

        Try
            If Len(xtextbox.Text) = 0 Then
                result = xnullvalue
            Else
                result = xtextbox.Text
            End If

        Catch ex As Exception
            ' A failure, for example a Nothing textbox, also yields xnullvalue; the error text is
            ' stored in Class_h.error_description and logged with the error flag set.
            result = xnullvalue
            Class_h.error_description = Err.Description
            Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "class_h_form_controls()", "textbox_nz()", Err.Description)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Builds table "Monat" with an Int32 ID column and a String Monat column, returns it, and
    ''' binds it to the ComboBox when one is passed.
    ''' </summary>
    Public Function combo_dt_monat(xcombobox As ComboBox) As DataTable
        Dim table As New DataTable()

        ' Create table and define columns.
        With table
            .TableName = "Monat"
        End With

        Dim column As DataColumn
        column = New DataColumn()
        With column
            .ColumnName = "ID"
            .DataType = Type.GetType("System.Int32")
        End With

        table.Columns.Add(column)

        ' Next column in table.
        column = New DataColumn()
        With column
            .ColumnName = "Monat"
            .DataType = Type.GetType("System.String")
        End With

        table.Columns.Add(column)

        ' Add data to table
        Dim vmonate As String() = New String(12) {}
        vmonate(0) = "Jänner"
        vmonate(1) = "Februar"
        vmonate(2) = "März"
        vmonate(3) = "April"
        vmonate(4) = "Mai"
        vmonate(5) = "Juni"
        vmonate(6) = "Juli"
        vmonate(7) = "August"
        vmonate(8) = "September"
        vmonate(9) = "Oktober"
        vmonate(10) = "November"
        vmonate(11) = "Dezember"

        Dim icount As Integer = 0
        ' Runs for icount 0 through 11, giving twelve rows; icount 0 becomes ID 1 with the first
        ' name.
        Do
            Dim row As DataRow = table.NewRow()
            ' Lower-case "id" and "monat" still find the columns because DataTable column lookup
            ' ignores case when the name is unambiguous.
            row("id") = icount + 1
            row("monat") = vmonate(icount)
            table.Rows.Add(row)
            icount = icount + 1
        Loop While icount <= 11

        combo_dt_monat = table

        If Not IsNothing(xcombobox) Then
            xcombobox.DataSource = table
            ' With ID as ValueMember, SelectedValue is the month number from 1 to 12.
            xcombobox.ValueMember = "ID"
            xcombobox.DisplayMember = "Monat"
        End If

    End Function

    ''' <summary>
    ''' Returns the simple runtime type name, so a class derived from TextBox reports its own name
    ''' rather than "TextBox"; a Nothing control ends up in the Catch and returns "".
    ''' </summary>
    Public Shared Function typ_get(xcontrol As System.Windows.Forms.Control) As String

        Dim vret As String = ""

        Try
            vret = xcontrol.GetType().Name

        Catch ex As Exception

        End Try

        Return vret

    End Function

    ''' <summary>
    ''' GetNextControl with the form as container walks its controls in tab order and returns
    ''' Nothing after the last one, which ends the loop.
    ''' </summary>
    Public Shared Sub textbox_all_bordercolor(xf As Form, sender As System.Object, e As System.Windows.Forms.PaintEventArgs, xwidth As Single, xcolor As Color)
        Try
            Dim g As Graphics = e.Graphics
            ' A width of 1 is raised to 2; every other width is used unchanged.
            If xwidth = 1 Then
                xwidth = 2
            End If
            Dim pencolor_1 As New Pen(xcolor, xwidth)
            Dim vcontrol As Control
            vcontrol = xf.GetNextControl(xf, True)
            Do While vcontrol IsNot Nothing
                If typ_get(vcontrol) = "TextBox" Then
                    Dim xtextbox As TextBox = vcontrol
                    xtextbox.BorderStyle = BorderStyle.FixedSingle
                    'Border Punkt oberen rechten Ecke bestimmen
                    Dim x As Integer = 0
                    Dim y As Integer = 0

                    Try

                    Catch ex As Exception
                    End Try


                    'Border neu zeichnen
                    g.DrawRectangle(pencolor_1, New Rectangle(xtextbox.Left + x - 1, xtextbox.Top + y - 1, xtextbox.Width + 1, xtextbox.Height + 1))
                End If
                vcontrol = xf.GetNextControl(vcontrol, True)
            Loop
            pencolor_1.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Does the same as the loop body above for a single TextBox, without raising a width of 1.
    ''' </summary>
    Public Shared Sub textbox_bordercolor(xtextbox As TextBox, sender As System.Object, e As System.Windows.Forms.PaintEventArgs, xwidth As Single, xcolor As Color)
        Try
            Dim g As Graphics = e.Graphics
            Dim pencolor_1 As New Pen(xcolor, xwidth)

            xtextbox.BorderStyle = BorderStyle.FixedSingle
            'Border Punkt oberen rechten Ecke bestimmen
            Dim x As Integer = 0
            Dim y As Integer = 0

            Try

            Catch ex As Exception
            End Try

            'Border neu zeichnen
            g.DrawRectangle(pencolor_1, New Rectangle(xtextbox.Left + x - 1, xtextbox.Top + y - 1, xtextbox.Width + 1, xtextbox.Height + 1))

            pencolor_1.Dispose()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clips the control itself to a rounded shape; path coordinates start at 0,0, so they are
    ''' client-relative.
    ''' </summary>
    Public Shared Sub rounded(c As System.Windows.Forms.Control, sender As System.Object, e As System.Windows.Forms.PaintEventArgs, Optional xradius As Integer = 3, Optional xmargin As Integer = 0)
        Dim height As Integer = c.Height
        Dim width As Integer = c.Width
        Dim pos_ver As Integer = c.Left - xmargin
        Dim pos_hor As Integer = c.Top - xmargin

        e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality


        ' This code is correct for adding a rounded rectangle - only the radius
        ' variable needs to be used - not twice
        xradius = xradius * 2
        Dim gp As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
        gp.StartFigure()
        gp.AddArc(New Rectangle(0, 0, xradius, xradius), 180, 90)
        gp.AddLine(xradius, 0, width - xradius, 0)
        gp.AddArc(New Rectangle(width - xradius, 0, xradius, xradius), -90, 90)
        gp.AddLine(width, xradius, width, height - xradius)
        gp.AddArc(New Rectangle(width - xradius, height - xradius, xradius, xradius), 0, 90)
        gp.AddLine(width - xradius, height, xradius, height)
        gp.AddArc(New Rectangle(0, height - xradius, xradius, xradius), 90, 90)
        gp.CloseFigure()

        ' The old region is disposed only after the new one is in place.
        Dim xregion_alt As Region = c.Region
        c.Region = New Region(gp)
        If xregion_alt IsNot Nothing Then xregion_alt.Dispose()

        c.BackColor = c.BackColor

        gp.Dispose()

    End Sub

    ''' <summary>
    ''' Draws an outline on the parent's surface around the control, enlarged by xmargin on each
    ''' side. For Left 50, Top 40, size 100×30, margin 2 and radius 3, the origin is (48,38) and the
    ''' size 104×34; the top line runs from x=51 to 149 and the top-left arc uses the 6×6 box at
    ''' (48,38).
    ''' </summary>
    Public Shared Sub rounded_rectangle(c As System.Windows.Forms.Control, sender As System.Object, e As System.Windows.Forms.PaintEventArgs, xborder_color As Color, Optional xborder_width As Integer = 1, Optional xradius As Integer = 3, Optional xmargin As Integer = 0)
        '-----------------------------------------------------------------------------------------------------
        ' create rounded rectangle + border
        '-----------------------------------------------------------------------------------------------------
        Try
            ' Controls that do not support a transparent BackColor throw here, and the Catch then
            ' skips all drawing.
            c.BackColor = Color.Transparent

            Dim width As Integer
            Dim height As Integer
            Dim pos_ver As Integer = c.Left - xmargin
            Dim pos_hor As Integer = c.Top - xmargin
            width = c.Width + (xmargin * 2)
            height = c.Height + (xmargin * 2)

            Dim pencolor_1 As New Pen(xborder_color, xborder_width)

            Dim g As Graphics = e.Graphics
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality

            ' Draw the line on screen.
            g.DrawLine(pencolor_1, pos_ver + xradius, pos_hor, pos_ver + width - xradius, pos_hor) 'top horizontal
            g.DrawLine(pencolor_1, pos_ver + xradius, pos_hor + height, pos_ver + width - xradius, pos_hor + height) 'bottom horizontal
            g.DrawLine(pencolor_1, pos_ver, pos_hor + xradius, pos_ver, pos_hor + height - xradius) ' vertical left
            g.DrawLine(pencolor_1, pos_ver + width, pos_hor + xradius, pos_ver + width, pos_hor + height - xradius) ' vertical right

            'Draw Corners
            g.DrawArc(pencolor_1, pos_ver, pos_hor, xradius * 2, xradius * 2, 180, 90) ' left upper corner
            g.DrawArc(pencolor_1, pos_ver + width - (2 * xradius), pos_hor, xradius * 2, xradius * 2, 270, 90) ' right upper corner
            g.DrawArc(pencolor_1, pos_ver, pos_hor + height - (2 * xradius), xradius * 2, xradius * 2, 90, 90) ' left lower corner
            g.DrawArc(pencolor_1, pos_ver + width - (2 * xradius), pos_hor + height - (2 * xradius), xradius * 2, xradius * 2, 0, 90) ' right lower corner
            pencolor_1.Dispose()

        Catch ex As Exception

        End Try
    End Sub

End Class
