Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
'
Public Class Class_Allgemein
    '
    Sub form_rounded_corners(ByVal f As Form, ByVal r As Integer, ByVal e As PaintEventArgs)
        'Form abrunden und Schatten erzeugen
        Dim b As Rectangle
        'Form abrunden
        b = New Rectangle(0, 0, f.Width, f.Height - 70)

        Dim backgroundBrush, lightgrayBrush As LinearGradientBrush

        Dim Gview As New GraphicsPath()
        Dim h As Integer = f.Height
        Dim w As Integer = f.Width()
        Dim D As Integer = (r * 2)

        Gview.AddLine(r, 0, w - r, 0)               'Oben links nach oben rechts
        Gview.AddArc((w - D), 0, D, D, 270, 90)
        Gview.AddLine(w, r, w, h - r)               'Oben rechts nach unten rechts
        Gview.AddArc(w - D, h - D, D, D, 0, 90)
        Gview.AddLine(w - r, h, r, h)               'Unten rechts nach unten links
        Gview.AddArc(0, (h - D), D, D, 90, 90)
        Gview.AddLine(0, h - r, 0, r)               'Unten links nach oben links
        Gview.AddArc(0, 0, D, D, 180, 90)
        Dim xregion_alt As Region = f.Region
        f.Region = New Region(Gview)
        If xregion_alt IsNot Nothing Then xregion_alt.Dispose()
        Gview.Dispose()
        f.TransparencyKey = Color.WhiteSmoke

        'Schatten erzeugen
        b = New Rectangle(0, f.Height - voffset_schatten, voffset_schatten, f.Height)
        e.Graphics.FillRectangle(Brushes.WhiteSmoke, b)
        b = New Rectangle(f.Width - voffset_schatten, 0, f.Width, voffset_schatten)
        e.Graphics.FillRectangle(Brushes.WhiteSmoke, b)
        b = New Rectangle(voffset_schatten, f.Height - voffset_schatten, f.Width, f.Height)
        lightgrayBrush = New LinearGradientBrush(b, Color.DarkGray, Color.WhiteSmoke, LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(lightgrayBrush, b)
        lightgrayBrush.Dispose()
        'Rechts
        b = New Rectangle(f.Width - voffset_schatten, voffset_schatten, f.Width, f.Height)
        backgroundBrush = New LinearGradientBrush(b, Color.DarkGray, Color.WhiteSmoke, LinearGradientMode.Horizontal)
        e.Graphics.FillRectangle(backgroundBrush, b)
        backgroundBrush.Dispose()
    End Sub
    Function gridview_get_columname(ByVal xdatagridview As DataGridView, ByVal xcolumn As Integer) As String
        'Warum? Wenn Benutzer Spalten umstellt, verändern sich auch die Indexwerte der Columns. Allerdings
        'zu werten gibt es nur DataGridViewColumn.Name (oder DataGridViewColumn.HeaderText), die vom Verschieben
        'nicht betroffen sind und somit die eindeutige Identifizierung für die Methoden GetColumnWidth() etc. liefern.
        '
        gridview_get_columname = ""
        Try
            Dim column As DataGridViewColumn
            column = xdatagridview.Columns(xcolumn)
            gridview_get_columname = column.Name
        Catch ex As Exception
        End Try
    End Function

End Class
