<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FPassword
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblPasswordOld = New System.Windows.Forms.Label()
        Me.txtPasswordOld = New System.Windows.Forms.TextBox()
        Me.lblPasswordNew = New System.Windows.Forms.Label()
        Me.txtPasswordNew = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblPasswordOld)
        Me.GroupBox1.Controls.Add(Me.txtPasswordOld)
        Me.GroupBox1.Controls.Add(Me.lblPasswordNew)
        Me.GroupBox1.Controls.Add(Me.txtPasswordNew)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(313, 110)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Password"
        '
        'lblPasswordOld
        '
        Me.lblPasswordOld.Location = New System.Drawing.Point(8, 19)
        Me.lblPasswordOld.Name = "lblPasswordOld"
        Me.lblPasswordOld.Size = New System.Drawing.Size(225, 17)
        Me.lblPasswordOld.TabIndex = 0
        Me.lblPasswordOld.Text = "&Old password:"
        '
        'txtPasswordOld
        '
        Me.txtPasswordOld.Location = New System.Drawing.Point(8, 36)
        Me.txtPasswordOld.Name = "txtPasswordOld"
        Me.txtPasswordOld.Size = New System.Drawing.Size(297, 20)
        Me.txtPasswordOld.TabIndex = 1
        Me.txtPasswordOld.UseSystemPasswordChar = True
        '
        'lblPasswordNew
        '
        Me.lblPasswordNew.Location = New System.Drawing.Point(8, 62)
        Me.lblPasswordNew.Name = "lblPasswordNew"
        Me.lblPasswordNew.Size = New System.Drawing.Size(225, 17)
        Me.lblPasswordNew.TabIndex = 2
        Me.lblPasswordNew.Text = "&New password:"
        '
        'txtPasswordNew
        '
        Me.txtPasswordNew.Location = New System.Drawing.Point(8, 79)
        Me.txtPasswordNew.Name = "txtPasswordNew"
        Me.txtPasswordNew.Size = New System.Drawing.Size(297, 20)
        Me.txtPasswordNew.TabIndex = 3
        Me.txtPasswordNew.UseSystemPasswordChar = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(176, 137)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 25)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Annulla"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(72, 137)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(90, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'FPassword
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(339, 174)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FPassword"
        Me.Text = "Set password"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents GroupBox1 As GroupBox
    Public WithEvents lblPasswordOld As Label
    Public WithEvents txtPasswordOld As TextBox
    Public WithEvents lblPasswordNew As Label
    Public WithEvents txtPasswordNew As TextBox
    Public WithEvents cmdCancel As Button
    Public WithEvents cmdOK As Button
End Class
