<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Credentials_crypt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Credentials_crypt))
        Me.Username = New System.Windows.Forms.TextBox
        Me.pwd = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.DefaultDomainName = New System.Windows.Forms.TextBox
        Me.chb_crypt = New System.Windows.Forms.CheckBox
        Me.INIwrite_btn = New System.Windows.Forms.Button
        Me.ForceAutoLogon = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'Username
        '
        Me.Username.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Username.Location = New System.Drawing.Point(15, 25)
        Me.Username.Name = "Username"
        Me.Username.Size = New System.Drawing.Size(184, 23)
        Me.Username.TabIndex = 0
        '
        'pwd
        '
        Me.pwd.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pwd.Location = New System.Drawing.Point(15, 67)
        Me.pwd.Name = "pwd"
        Me.pwd.Size = New System.Drawing.Size(184, 23)
        Me.pwd.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(137, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Username"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(107, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Password"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(60, 235)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(156, 18)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "INI-Datei erstellen"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 132)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(186, 16)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Domain"
        '
        'DefaultDomainName
        '
        Me.DefaultDomainName.Location = New System.Drawing.Point(15, 148)
        Me.DefaultDomainName.Margin = New System.Windows.Forms.Padding(4)
        Me.DefaultDomainName.Name = "DefaultDomainName"
        Me.DefaultDomainName.Size = New System.Drawing.Size(183, 21)
        Me.DefaultDomainName.TabIndex = 14
        '
        'chb_crypt
        '
        Me.chb_crypt.AutoSize = True
        Me.chb_crypt.Checked = True
        Me.chb_crypt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chb_crypt.Cursor = System.Windows.Forms.Cursors.Hand
        Me.chb_crypt.Location = New System.Drawing.Point(15, 96)
        Me.chb_crypt.Name = "chb_crypt"
        Me.chb_crypt.Size = New System.Drawing.Size(161, 17)
        Me.chb_crypt.TabIndex = 16
        Me.chb_crypt.Text = "Password verschlüsseln"
        Me.chb_crypt.UseVisualStyleBackColor = True
        '
        'INIwrite_btn
        '
        Me.INIwrite_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.INIwrite_btn.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.INIwrite_btn.Image = Global.Autologon.My.Resources.Resources.disk_blue1
        Me.INIwrite_btn.Location = New System.Drawing.Point(15, 221)
        Me.INIwrite_btn.Name = "INIwrite_btn"
        Me.INIwrite_btn.Size = New System.Drawing.Size(39, 32)
        Me.INIwrite_btn.TabIndex = 9
        Me.INIwrite_btn.UseVisualStyleBackColor = True
        '
        'ForceAutoLogon
        '
        Me.ForceAutoLogon.AutoSize = True
        Me.ForceAutoLogon.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ForceAutoLogon.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForceAutoLogon.Location = New System.Drawing.Point(15, 176)
        Me.ForceAutoLogon.Name = "ForceAutoLogon"
        Me.ForceAutoLogon.Size = New System.Drawing.Size(132, 17)
        Me.ForceAutoLogon.TabIndex = 17
        Me.ForceAutoLogon.Text = "ForceAutoLogon"
        Me.ForceAutoLogon.UseVisualStyleBackColor = True
        '
        'Credentials_crypt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(228, 266)
        Me.Controls.Add(Me.ForceAutoLogon)
        Me.Controls.Add(Me.chb_crypt)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DefaultDomainName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.INIwrite_btn)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.pwd)
        Me.Controls.Add(Me.Username)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Credentials_crypt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "INI-Datei erstellen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Username As System.Windows.Forms.TextBox
    Friend WithEvents pwd As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents INIwrite_btn As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DefaultDomainName As System.Windows.Forms.TextBox
    Friend WithEvents chb_crypt As System.Windows.Forms.CheckBox
    Friend WithEvents ForceAutoLogon As System.Windows.Forms.CheckBox
End Class
