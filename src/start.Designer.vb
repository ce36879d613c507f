<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class start
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.DefaultUserName = New System.Windows.Forms.TextBox
        Me.DefaultPassword = New System.Windows.Forms.TextBox
        Me.DefaultDomainName = New System.Windows.Forms.TextBox
        Me.ForceAutoLogon = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.INI_btn = New System.Windows.Forms.Button
        Me.delete_lbl = New System.Windows.Forms.Label
        Me.Delete_btn = New System.Windows.Forms.Button
        Me.delete_info = New System.Windows.Forms.Button
        Me.Status = New System.Windows.Forms.Label
        Me.Status_Fehler = New System.Windows.Forms.Label
        Me.Timer_start_silent = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_ende = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(186, 13)
        Me.Label1.Text = "Username"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(236, 39)
        Me.Label2.Text = "Autologon wird aus der INI-Datei gesetzt ..."
        Me.Label2.Visible = False
        '
        'DefaultUserName
        '
        Me.DefaultUserName.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DefaultUserName.Location = New System.Drawing.Point(15, 25)
        Me.DefaultUserName.Name = "DefaultUserName"
        Me.DefaultUserName.Size = New System.Drawing.Size(233, 23)
        Me.DefaultUserName.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(186, 13)
        Me.Label3.Text = "Password"
        '
        'DefaultPassword
        '
        Me.DefaultPassword.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DefaultPassword.Location = New System.Drawing.Point(15, 67)
        Me.DefaultPassword.Name = "DefaultPassword"
        Me.DefaultPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.DefaultPassword.Size = New System.Drawing.Size(233, 23)
        Me.DefaultPassword.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(186, 13)
        Me.Label4.Text = "Domain"
        '
        'DefaultDomainName
        '
        Me.DefaultDomainName.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DefaultDomainName.Location = New System.Drawing.Point(15, 109)
        Me.DefaultDomainName.Name = "DefaultDomainName"
        Me.DefaultDomainName.Size = New System.Drawing.Size(233, 23)
        Me.DefaultDomainName.TabIndex = 2
        '
        'ForceAutoLogon
        '
        Me.ForceAutoLogon.AutoSize = True
        Me.ForceAutoLogon.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ForceAutoLogon.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForceAutoLogon.Location = New System.Drawing.Point(15, 140)
        Me.ForceAutoLogon.Name = "ForceAutoLogon"
        Me.ForceAutoLogon.TabIndex = 3
        Me.ForceAutoLogon.Text = "ForceAutoLogon"
        Me.ForceAutoLogon.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(15, 166)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(233, 30)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Autologon setzen"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'INI_btn
        '
        Me.INI_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.INI_btn.Location = New System.Drawing.Point(15, 202)
        Me.INI_btn.Name = "INI_btn"
        Me.INI_btn.Size = New System.Drawing.Size(233, 26)
        Me.INI_btn.TabIndex = 5
        Me.INI_btn.Text = "INI-Datei erstellen"
        Me.INI_btn.UseVisualStyleBackColor = True
        '
        'delete_lbl
        '
        Me.delete_lbl.Location = New System.Drawing.Point(12, 238)
        Me.delete_lbl.Name = "delete_lbl"
        Me.delete_lbl.Size = New System.Drawing.Size(236, 13)
        Me.delete_lbl.Text = "Autologon ist bereits gesetzt."
        Me.delete_lbl.Visible = False
        '
        'Delete_btn
        '
        Me.Delete_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Delete_btn.Location = New System.Drawing.Point(15, 254)
        Me.Delete_btn.Name = "Delete_btn"
        Me.Delete_btn.Size = New System.Drawing.Size(233, 26)
        Me.Delete_btn.TabIndex = 6
        Me.Delete_btn.Text = "Autologon rücksetzen"
        Me.Delete_btn.UseVisualStyleBackColor = True
        Me.Delete_btn.Visible = False
        '
        'delete_info
        '
        Me.delete_info.Cursor = System.Windows.Forms.Cursors.Hand
        Me.delete_info.Location = New System.Drawing.Point(15, 284)
        Me.delete_info.Name = "delete_info"
        Me.delete_info.Size = New System.Drawing.Size(233, 26)
        Me.delete_info.TabIndex = 7
        Me.delete_info.Text = "aktuelle Werte anzeigen"
        Me.delete_info.UseVisualStyleBackColor = True
        Me.delete_info.Visible = False
        '
        'Status
        '
        Me.Status.Location = New System.Drawing.Point(12, 318)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(236, 16)
        '
        'Status_Fehler
        '
        Me.Status_Fehler.Location = New System.Drawing.Point(12, 336)
        Me.Status_Fehler.Name = "Status_Fehler"
        Me.Status_Fehler.Size = New System.Drawing.Size(236, 52)
        '
        'Timer_start_silent
        '
        Me.Timer_start_silent.Interval = 500
        '
        'Timer_ende
        '
        Me.Timer_ende.Interval = 1000
        '
        'start
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(262, 396)
        Me.Controls.Add(Me.Status_Fehler)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.delete_info)
        Me.Controls.Add(Me.Delete_btn)
        Me.Controls.Add(Me.delete_lbl)
        Me.Controls.Add(Me.INI_btn)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ForceAutoLogon)
        Me.Controls.Add(Me.DefaultDomainName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.DefaultPassword)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DefaultUserName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "start"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Autologon"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DefaultUserName As System.Windows.Forms.TextBox
    Friend WithEvents DefaultPassword As System.Windows.Forms.TextBox
    Friend WithEvents DefaultDomainName As System.Windows.Forms.TextBox
    Friend WithEvents ForceAutoLogon As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents INI_btn As System.Windows.Forms.Button
    Friend WithEvents delete_lbl As System.Windows.Forms.Label
    Friend WithEvents Delete_btn As System.Windows.Forms.Button
    Friend WithEvents delete_info As System.Windows.Forms.Button
    Friend WithEvents Status As System.Windows.Forms.Label
    Friend WithEvents Status_Fehler As System.Windows.Forms.Label
    Friend WithEvents Timer_start_silent As System.Windows.Forms.Timer
    Friend WithEvents Timer_ende As System.Windows.Forms.Timer
End Class
