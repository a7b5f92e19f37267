<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUnlock
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ofdDatabase = New System.Windows.Forms.OpenFileDialog
        Me.lblDatabase = New System.Windows.Forms.Label
        Me.tboDatabase = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.lblCurrentUser = New System.Windows.Forms.Label
        Me.tboCurrentUser = New System.Windows.Forms.TextBox
        Me.btnUnlock = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lblCurrentUsers = New System.Windows.Forms.Label
        Me.lboUsers = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(9, 55)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(113, 13)
        Me.lblDatabase.TabIndex = 0
        Me.lblDatabase.Text = "AddressKit-Datenbank"
        '
        'tboDatabase
        '
        Me.tboDatabase.Location = New System.Drawing.Point(12, 72)
        Me.tboDatabase.Name = "tboDatabase"
        Me.tboDatabase.ReadOnly = True
        Me.tboDatabase.Size = New System.Drawing.Size(484, 20)
        Me.tboDatabase.TabIndex = 1
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(511, 72)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(95, 23)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = "Durchsuchen..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'lblCurrentUser
        '
        Me.lblCurrentUser.AutoSize = True
        Me.lblCurrentUser.Location = New System.Drawing.Point(9, 9)
        Me.lblCurrentUser.Name = "lblCurrentUser"
        Me.lblCurrentUser.Size = New System.Drawing.Size(93, 13)
        Me.lblCurrentUser.TabIndex = 3
        Me.lblCurrentUser.Text = "Aktueller Benutzer"
        '
        'tboCurrentUser
        '
        Me.tboCurrentUser.Enabled = False
        Me.tboCurrentUser.Location = New System.Drawing.Point(10, 28)
        Me.tboCurrentUser.Name = "tboCurrentUser"
        Me.tboCurrentUser.ReadOnly = True
        Me.tboCurrentUser.Size = New System.Drawing.Size(244, 20)
        Me.tboCurrentUser.TabIndex = 4
        '
        'btnUnlock
        '
        Me.btnUnlock.Enabled = False
        Me.btnUnlock.Location = New System.Drawing.Point(139, 404)
        Me.btnUnlock.Name = "btnUnlock"
        Me.btnUnlock.Size = New System.Drawing.Size(130, 23)
        Me.btnUnlock.TabIndex = 5
        Me.btnUnlock.Text = "&Entsperren"
        Me.btnUnlock.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(288, 404)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(130, 23)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "&Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblCurrentUsers
        '
        Me.lblCurrentUsers.AutoSize = True
        Me.lblCurrentUsers.Location = New System.Drawing.Point(9, 104)
        Me.lblCurrentUsers.Name = "lblCurrentUsers"
        Me.lblCurrentUsers.Size = New System.Drawing.Size(164, 13)
        Me.lblCurrentUsers.TabIndex = 7
        Me.lblCurrentUsers.Text = "Aktuelle Benutzer der Datenbank"
        '
        'lboUsers
        '
        Me.lboUsers.FormattingEnabled = True
        Me.lboUsers.Location = New System.Drawing.Point(13, 121)
        Me.lboUsers.Name = "lboUsers"
        Me.lboUsers.Size = New System.Drawing.Size(241, 264)
        Me.lboUsers.TabIndex = 8
        '
        'frmUnlock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(623, 446)
        Me.Controls.Add(Me.lboUsers)
        Me.Controls.Add(Me.lblCurrentUsers)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.btnUnlock)
        Me.Controls.Add(Me.tboCurrentUser)
        Me.Controls.Add(Me.lblCurrentUser)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.tboDatabase)
        Me.Controls.Add(Me.lblDatabase)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmUnlock"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AddressKit - Benutzer in Datenbank entsperren"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ofdDatabase As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents tboDatabase As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents lblCurrentUser As System.Windows.Forms.Label
    Friend WithEvents tboCurrentUser As System.Windows.Forms.TextBox
    Friend WithEvents btnUnlock As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblCurrentUsers As System.Windows.Forms.Label
    Friend WithEvents lboUsers As System.Windows.Forms.ListBox

End Class
