''' <summary>
''' Class_h_Form checks whether a form with a given name is open and reshapes a form into a rounded
''' outline while painting shadow strips on it. The rounded routine draws through the PaintEventArgs
''' it receives, so it must be called from the form's Paint handler. Any error while painting is
''' swallowed, which can leave the drawing half done. The nested controls class inherits every
''' Class_h_form_controls helper, so those helpers can also be reached as Class_h_Form.controls.
''' </summary>
Public Class Class_h_Form

    ''' <summary>
    ''' Compares each entry of Application.OpenForms by Name and stops at the first match; if no
    ''' form is open or none matches, the result stays False.
    ''' </summary>
    Public Shared Function isloaded(xform As String) As Boolean
        Dim loadedform As Form
        Dim result As Boolean = False
        For Each loadedform In Application.OpenForms
            If loadedform.Name = xform Then
                result = True
                Exit For
            End If
        Next
        Return result
    End Function

    Public Sub rounded(f As Form, r As Integer, e As System.Windows.Forms.PaintEventArgs)

        Try
            'abgerundete Formular-Ecken machen
            Dim rect As New Rectangle(0, 0, f.Width, f.Height - 70)

            Dim gp As New System.Drawing.Drawing2D.GraphicsPath

            e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality


            ' This code is correct for adding a rounded rectangle - only the radius
            ' variable needs to be used - not twice
            Dim height As Integer = f.Height
            Dim width As Integer = f.Width
            Dim diameter As Integer = r * 2
            ' The outline alternates edge lines and quarter arcs whose bounding box is the
            ' diameter 2r; for r=10 and width 300, the top line runs from x=10 to 290 and the
            ' top-right arc sits in the box at x=280, sweeping from 270 to 360 degrees.
            gp.AddLine(r, 0, width - r, 0)
            gp.AddArc(width - diameter, 0, diameter, diameter, 270, 90)
            gp.AddLine(width, r, width, height - r)
            gp.AddArc(width - diameter, height - diameter, diameter, diameter, 0, 90)
            gp.AddLine(width - r, height, r, height)
            gp.AddArc(0, height - diameter, diameter, diameter, 90, 90)
            gp.AddLine(0, height - r, 0, r)
            gp.AddArc(0, 0, diameter, diameter, 180, 90)

            ' The old region is kept until the new one is assigned and is then disposed, so the
            ' form never points at a disposed region.
            Dim xregion_alt As Region = f.Region
            f.Region = New Region(gp)
            If xregion_alt IsNot Nothing Then xregion_alt.Dispose()
            gp.Dispose()

            ' Pixels painted exactly WhiteSmoke become see-through, so the WhiteSmoke strips below
            ' show whatever is behind the form.
            f.TransparencyKey = Color.WhiteSmoke ' Color von Schatten & Bereich hinter abgerundeten Ecken

            ' vertikaler Schatten links unteren Teil
            rect = New Rectangle(0, f.Height - Allgemein.voffset_schatten, Allgemein.voffset_schatten, f.Height)
            e.Graphics.FillRectangle(Brushes.WhiteSmoke, rect)

            ' horizontaler Schatten rechts oberen Teil
            rect = New Rectangle(f.Width - Allgemein.voffset_schatten, 0, f.Width, Allgemein.voffset_schatten)
            e.Graphics.FillRectangle(Brushes.WhiteSmoke, rect)

            ' graduierte shadow for the left bottom
            rect = New Rectangle(Allgemein.voffset_schatten, f.Height - Allgemein.voffset_schatten, f.Width, f.Height)
            ' The gradient runs from DarkGray into the transparency colour, so its far end fades
            ' into the see-through area.
            Dim lgb As New Drawing2D.LinearGradientBrush(rect, Color.DarkGray, Color.WhiteSmoke, Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(lgb, rect)
            lgb.Dispose()

            ' graduierte shadow for the right bottom
            rect = New Rectangle(f.Width - Allgemein.voffset_schatten, Allgemein.voffset_schatten, f.Width, f.Height)
            Dim lgb2 As New Drawing2D.LinearGradientBrush(rect, Color.DarkGray, Color.WhiteSmoke, Drawing2D.LinearGradientMode.Horizontal)
            e.Graphics.FillRectangle(lgb2, rect)
            lgb2.Dispose()

        Catch ex As Exception

        End Try

    End Sub


    Public Class controls
        Inherits Class_h_form_controls

    End Class


End Class
