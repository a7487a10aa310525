<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FProfilo1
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
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.InputBox = New System.Windows.Forms.GroupBox()
        Me.FunIn07 = New System.Windows.Forms.ComboBox()
        Me.Input07 = New System.Windows.Forms.Label()
        Me.FunIn06 = New System.Windows.Forms.ComboBox()
        Me.Input06 = New System.Windows.Forms.Label()
        Me.FunIn05 = New System.Windows.Forms.ComboBox()
        Me.Input05 = New System.Windows.Forms.Label()
        Me.FunIn04 = New System.Windows.Forms.ComboBox()
        Me.Input04 = New System.Windows.Forms.Label()
        Me.FunIn03 = New System.Windows.Forms.ComboBox()
        Me.Input03 = New System.Windows.Forms.Label()
        Me.FunIn02 = New System.Windows.Forms.ComboBox()
        Me.Input02 = New System.Windows.Forms.Label()
        Me.FunIn01 = New System.Windows.Forms.ComboBox()
        Me.Input01 = New System.Windows.Forms.Label()
        Me.FunIn00 = New System.Windows.Forms.ComboBox()
        Me.Input00 = New System.Windows.Forms.Label()
        Me.OutputBox = New System.Windows.Forms.GroupBox()
        Me.FunOut06 = New System.Windows.Forms.ComboBox()
        Me.FunOut05 = New System.Windows.Forms.ComboBox()
        Me.FunOut04 = New System.Windows.Forms.ComboBox()
        Me.Output07 = New System.Windows.Forms.Label()
        Me.Output06 = New System.Windows.Forms.Label()
        Me.Output05 = New System.Windows.Forms.Label()
        Me.Output04 = New System.Windows.Forms.Label()
        Me.FunOut03 = New System.Windows.Forms.ComboBox()
        Me.FunOut02 = New System.Windows.Forms.ComboBox()
        Me.FunOut01 = New System.Windows.Forms.ComboBox()
        Me.FunOut00 = New System.Windows.Forms.ComboBox()
        Me.Output03 = New System.Windows.Forms.Label()
        Me.Output02 = New System.Windows.Forms.Label()
        Me.Output01 = New System.Windows.Forms.Label()
        Me.Output00 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lstLingua = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FunOut07 = New System.Windows.Forms.ComboBox()
        Me.InputBox.SuspendLayout()
        Me.OutputBox.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(604, 326)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(90, 25)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "Annulla"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(508, 326)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(90, 25)
        Me.cmdOK.TabIndex = 13
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'InputBox
        '
        Me.InputBox.Controls.Add(Me.FunIn07)
        Me.InputBox.Controls.Add(Me.Input07)
        Me.InputBox.Controls.Add(Me.FunIn06)
        Me.InputBox.Controls.Add(Me.Input06)
        Me.InputBox.Controls.Add(Me.FunIn05)
        Me.InputBox.Controls.Add(Me.Input05)
        Me.InputBox.Controls.Add(Me.FunIn04)
        Me.InputBox.Controls.Add(Me.Input04)
        Me.InputBox.Controls.Add(Me.FunIn03)
        Me.InputBox.Controls.Add(Me.Input03)
        Me.InputBox.Controls.Add(Me.FunIn02)
        Me.InputBox.Controls.Add(Me.Input02)
        Me.InputBox.Controls.Add(Me.FunIn01)
        Me.InputBox.Controls.Add(Me.Input01)
        Me.InputBox.Controls.Add(Me.FunIn00)
        Me.InputBox.Controls.Add(Me.Input00)
        Me.InputBox.Location = New System.Drawing.Point(12, 70)
        Me.InputBox.Name = "InputBox"
        Me.InputBox.Size = New System.Drawing.Size(338, 250)
        Me.InputBox.TabIndex = 29
        Me.InputBox.TabStop = False
        Me.InputBox.Text = "Input"
        '
        'FunIn07
        '
        Me.FunIn07.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunIn07.FormattingEnabled = True
        Me.FunIn07.Location = New System.Drawing.Point(129, 208)
        Me.FunIn07.Name = "FunIn07"
        Me.FunIn07.Size = New System.Drawing.Size(190, 21)
        Me.FunIn07.TabIndex = 40
        '
        'Input07
        '
        Me.Input07.AutoSize = True
        Me.Input07.Location = New System.Drawing.Point(13, 211)
        Me.Input07.Name = "Input07"
        Me.Input07.Size = New System.Drawing.Size(84, 13)
        Me.Input07.TabIndex = 39
        Me.Input07.Text = "Input 7 function:"
        '
        'FunIn06
        '
        Me.FunIn06.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunIn06.FormattingEnabled = True
        Me.FunIn06.Location = New System.Drawing.Point(129, 181)
        Me.FunIn06.Name = "FunIn06"
        Me.FunIn06.Size = New System.Drawing.Size(190, 21)
        Me.FunIn06.TabIndex = 38
        '
        'Input06
        '
        Me.Input06.AutoSize = True
        Me.Input06.Location = New System.Drawing.Point(13, 184)
        Me.Input06.Name = "Input06"
        Me.Input06.Size = New System.Drawing.Size(84, 13)
        Me.Input06.TabIndex = 37
        Me.Input06.Text = "Input 6 function:"
        '
        'FunIn05
        '
        Me.FunIn05.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunIn05.FormattingEnabled = True
        Me.FunIn05.Location = New System.Drawing.Point(129, 154)
        Me.FunIn05.Name = "FunIn05"
        Me.FunIn05.Size = New System.Drawing.Size(190, 21)
        Me.FunIn05.TabIndex = 36
        '
        'Input05
        '
        Me.Input05.AutoSize = True
        Me.Input05.Location = New System.Drawing.Point(13, 157)
        Me.Input05.Name = "Input05"
        Me.Input05.Size = New System.Drawing.Size(84, 13)
        Me.Input05.TabIndex = 35
        Me.Input05.Text = "Input 5 function:"
        '
        'FunIn04
        '
        Me.FunIn04.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunIn04.FormattingEnabled = True
        Me.FunIn04.Location = New System.Drawing.Point(129, 127)
        Me.FunIn04.Name = "FunIn04"
        Me.FunIn04.Size = New System.Drawing.Size(190, 21)
        Me.FunIn04.TabIndex = 34
        '
        'Input04
        '
        Me.Input04.AutoSize = True
        Me.Input04.Location = New System.Drawing.Point(13, 130)
        Me.Input04.Name = "Input04"
        Me.Input04.Size = New System.Drawing.Size(84, 13)
        Me.Input04.TabIndex = 33
        Me.Input04.Text = "Input 4 function:"
        '
        'FunIn03
        '
        Me.FunIn03.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunIn03.FormattingEnabled = True
        Me.FunIn03.Location = New System.Drawing.Point(129, 100)
        Me.FunIn03.Name = "FunIn03"
        Me.FunIn03.Size = New System.Drawing.Size(190, 21)
        Me.FunIn03.TabIndex = 32
        '
        'Input03
        '
        Me.Input03.AutoSize = True
        Me.Input03.Location = New System.Drawing.Point(13, 103)
        Me.Input03.Name = "Input03"
        Me.Input03.Size = New System.Drawing.Size(84, 13)
        Me.Input03.TabIndex = 31
        Me.Input03.Text = "Input 3 function:"
        '
        'FunIn02
        '
        Me.FunIn02.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunIn02.FormattingEnabled = True
        Me.FunIn02.Location = New System.Drawing.Point(129, 73)
        Me.FunIn02.Name = "FunIn02"
        Me.FunIn02.Size = New System.Drawing.Size(190, 21)
        Me.FunIn02.TabIndex = 30
        '
        'Input02
        '
        Me.Input02.AutoSize = True
        Me.Input02.Location = New System.Drawing.Point(13, 76)
        Me.Input02.Name = "Input02"
        Me.Input02.Size = New System.Drawing.Size(84, 13)
        Me.Input02.TabIndex = 29
        Me.Input02.Text = "Input 2 function:"
        '
        'FunIn01
        '
        Me.FunIn01.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunIn01.FormattingEnabled = True
        Me.FunIn01.Location = New System.Drawing.Point(129, 46)
        Me.FunIn01.Name = "FunIn01"
        Me.FunIn01.Size = New System.Drawing.Size(190, 21)
        Me.FunIn01.TabIndex = 28
        '
        'Input01
        '
        Me.Input01.AutoSize = True
        Me.Input01.Location = New System.Drawing.Point(13, 49)
        Me.Input01.Name = "Input01"
        Me.Input01.Size = New System.Drawing.Size(84, 13)
        Me.Input01.TabIndex = 27
        Me.Input01.Text = "Input 1 function:"
        '
        'FunIn00
        '
        Me.FunIn00.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunIn00.FormattingEnabled = True
        Me.FunIn00.Location = New System.Drawing.Point(129, 19)
        Me.FunIn00.Name = "FunIn00"
        Me.FunIn00.Size = New System.Drawing.Size(190, 21)
        Me.FunIn00.TabIndex = 26
        '
        'Input00
        '
        Me.Input00.AutoSize = True
        Me.Input00.Location = New System.Drawing.Point(13, 22)
        Me.Input00.Name = "Input00"
        Me.Input00.Size = New System.Drawing.Size(84, 13)
        Me.Input00.TabIndex = 25
        Me.Input00.Text = "Input 0 function:"
        '
        'OutputBox
        '
        Me.OutputBox.Controls.Add(Me.FunOut07)
        Me.OutputBox.Controls.Add(Me.FunOut06)
        Me.OutputBox.Controls.Add(Me.FunOut05)
        Me.OutputBox.Controls.Add(Me.FunOut04)
        Me.OutputBox.Controls.Add(Me.Output07)
        Me.OutputBox.Controls.Add(Me.Output06)
        Me.OutputBox.Controls.Add(Me.Output05)
        Me.OutputBox.Controls.Add(Me.Output04)
        Me.OutputBox.Controls.Add(Me.FunOut03)
        Me.OutputBox.Controls.Add(Me.FunOut02)
        Me.OutputBox.Controls.Add(Me.FunOut01)
        Me.OutputBox.Controls.Add(Me.FunOut00)
        Me.OutputBox.Controls.Add(Me.Output03)
        Me.OutputBox.Controls.Add(Me.Output02)
        Me.OutputBox.Controls.Add(Me.Output01)
        Me.OutputBox.Controls.Add(Me.Output00)
        Me.OutputBox.Location = New System.Drawing.Point(356, 70)
        Me.OutputBox.Name = "OutputBox"
        Me.OutputBox.Size = New System.Drawing.Size(338, 250)
        Me.OutputBox.TabIndex = 30
        Me.OutputBox.TabStop = False
        Me.OutputBox.Text = "Output"
        '
        'FunOut06
        '
        Me.FunOut06.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunOut06.FormattingEnabled = True
        Me.FunOut06.Location = New System.Drawing.Point(128, 181)
        Me.FunOut06.Name = "FunOut06"
        Me.FunOut06.Size = New System.Drawing.Size(190, 21)
        Me.FunOut06.TabIndex = 43
        '
        'FunOut05
        '
        Me.FunOut05.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunOut05.FormattingEnabled = True
        Me.FunOut05.Location = New System.Drawing.Point(128, 154)
        Me.FunOut05.Name = "FunOut05"
        Me.FunOut05.Size = New System.Drawing.Size(190, 21)
        Me.FunOut05.TabIndex = 42
        '
        'FunOut04
        '
        Me.FunOut04.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunOut04.FormattingEnabled = True
        Me.FunOut04.Location = New System.Drawing.Point(128, 127)
        Me.FunOut04.Name = "FunOut04"
        Me.FunOut04.Size = New System.Drawing.Size(190, 21)
        Me.FunOut04.TabIndex = 41
        '
        'Output07
        '
        Me.Output07.AutoSize = True
        Me.Output07.Location = New System.Drawing.Point(15, 211)
        Me.Output07.Name = "Output07"
        Me.Output07.Size = New System.Drawing.Size(92, 13)
        Me.Output07.TabIndex = 40
        Me.Output07.Text = "Output 7 function:"
        '
        'Output06
        '
        Me.Output06.AutoSize = True
        Me.Output06.Location = New System.Drawing.Point(15, 184)
        Me.Output06.Name = "Output06"
        Me.Output06.Size = New System.Drawing.Size(92, 13)
        Me.Output06.TabIndex = 39
        Me.Output06.Text = "Output 6 function:"
        '
        'Output05
        '
        Me.Output05.AutoSize = True
        Me.Output05.Location = New System.Drawing.Point(15, 157)
        Me.Output05.Name = "Output05"
        Me.Output05.Size = New System.Drawing.Size(92, 13)
        Me.Output05.TabIndex = 38
        Me.Output05.Text = "Output 5 function:"
        '
        'Output04
        '
        Me.Output04.AutoSize = True
        Me.Output04.Location = New System.Drawing.Point(15, 130)
        Me.Output04.Name = "Output04"
        Me.Output04.Size = New System.Drawing.Size(92, 13)
        Me.Output04.TabIndex = 37
        Me.Output04.Text = "Output 4 function:"
        '
        'FunOut03
        '
        Me.FunOut03.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunOut03.FormattingEnabled = True
        Me.FunOut03.Location = New System.Drawing.Point(128, 100)
        Me.FunOut03.Name = "FunOut03"
        Me.FunOut03.Size = New System.Drawing.Size(190, 21)
        Me.FunOut03.TabIndex = 36
        '
        'FunOut02
        '
        Me.FunOut02.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunOut02.FormattingEnabled = True
        Me.FunOut02.Location = New System.Drawing.Point(128, 73)
        Me.FunOut02.Name = "FunOut02"
        Me.FunOut02.Size = New System.Drawing.Size(190, 21)
        Me.FunOut02.TabIndex = 35
        '
        'FunOut01
        '
        Me.FunOut01.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunOut01.FormattingEnabled = True
        Me.FunOut01.Location = New System.Drawing.Point(128, 46)
        Me.FunOut01.Name = "FunOut01"
        Me.FunOut01.Size = New System.Drawing.Size(190, 21)
        Me.FunOut01.TabIndex = 34
        '
        'FunOut00
        '
        Me.FunOut00.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunOut00.FormattingEnabled = True
        Me.FunOut00.Location = New System.Drawing.Point(128, 19)
        Me.FunOut00.Name = "FunOut00"
        Me.FunOut00.Size = New System.Drawing.Size(190, 21)
        Me.FunOut00.TabIndex = 33
        '
        'Output03
        '
        Me.Output03.AutoSize = True
        Me.Output03.Location = New System.Drawing.Point(15, 103)
        Me.Output03.Name = "Output03"
        Me.Output03.Size = New System.Drawing.Size(92, 13)
        Me.Output03.TabIndex = 32
        Me.Output03.Text = "Output 3 function:"
        '
        'Output02
        '
        Me.Output02.AutoSize = True
        Me.Output02.Location = New System.Drawing.Point(15, 76)
        Me.Output02.Name = "Output02"
        Me.Output02.Size = New System.Drawing.Size(92, 13)
        Me.Output02.TabIndex = 31
        Me.Output02.Text = "Output 2 function:"
        '
        'Output01
        '
        Me.Output01.AutoSize = True
        Me.Output01.Location = New System.Drawing.Point(15, 49)
        Me.Output01.Name = "Output01"
        Me.Output01.Size = New System.Drawing.Size(92, 13)
        Me.Output01.TabIndex = 30
        Me.Output01.Text = "Output 1 function:"
        '
        'Output00
        '
        Me.Output00.AutoSize = True
        Me.Output00.Location = New System.Drawing.Point(15, 22)
        Me.Output00.Name = "Output00"
        Me.Output00.Size = New System.Drawing.Size(92, 13)
        Me.Output00.TabIndex = 29
        Me.Output00.Text = "Output 0 function:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstLingua)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(338, 52)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'lstLingua
        '
        Me.lstLingua.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstLingua.FormattingEnabled = True
        Me.lstLingua.Location = New System.Drawing.Point(129, 19)
        Me.lstLingua.Name = "lstLingua"
        Me.lstLingua.Size = New System.Drawing.Size(190, 21)
        Me.lstLingua.TabIndex = 26
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "&Language:"
        '
        'FunOut07
        '
        Me.FunOut07.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunOut07.FormattingEnabled = True
        Me.FunOut07.Location = New System.Drawing.Point(128, 208)
        Me.FunOut07.Name = "FunOut07"
        Me.FunOut07.Size = New System.Drawing.Size(190, 21)
        Me.FunOut07.TabIndex = 44
        '
        'FProfilo1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(710, 362)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.OutputBox)
        Me.Controls.Add(Me.InputBox)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FProfilo1"
        Me.Text = "Profile"
        Me.InputBox.ResumeLayout(False)
        Me.InputBox.PerformLayout()
        Me.OutputBox.ResumeLayout(False)
        Me.OutputBox.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents InputBox As System.Windows.Forms.GroupBox
    Friend WithEvents FunIn00 As System.Windows.Forms.ComboBox
    Friend WithEvents Input00 As System.Windows.Forms.Label
    Friend WithEvents OutputBox As System.Windows.Forms.GroupBox
    Friend WithEvents FunOut03 As System.Windows.Forms.ComboBox
    Friend WithEvents FunOut02 As System.Windows.Forms.ComboBox
    Friend WithEvents FunOut01 As System.Windows.Forms.ComboBox
    Friend WithEvents FunOut00 As System.Windows.Forms.ComboBox
    Friend WithEvents Output03 As System.Windows.Forms.Label
    Friend WithEvents Output02 As System.Windows.Forms.Label
    Friend WithEvents Output01 As System.Windows.Forms.Label
    Friend WithEvents Output00 As System.Windows.Forms.Label
    Friend WithEvents FunIn01 As System.Windows.Forms.ComboBox
    Friend WithEvents Input01 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lstLingua As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FunIn03 As System.Windows.Forms.ComboBox
    Friend WithEvents Input03 As System.Windows.Forms.Label
    Friend WithEvents FunIn02 As System.Windows.Forms.ComboBox
    Friend WithEvents Input02 As System.Windows.Forms.Label
    Friend WithEvents FunIn07 As System.Windows.Forms.ComboBox
    Friend WithEvents Input07 As System.Windows.Forms.Label
    Friend WithEvents FunIn06 As System.Windows.Forms.ComboBox
    Friend WithEvents Input06 As System.Windows.Forms.Label
    Friend WithEvents FunIn05 As System.Windows.Forms.ComboBox
    Friend WithEvents Input05 As System.Windows.Forms.Label
    Friend WithEvents FunIn04 As System.Windows.Forms.ComboBox
    Friend WithEvents Input04 As System.Windows.Forms.Label
    Friend WithEvents FunOut06 As System.Windows.Forms.ComboBox
    Friend WithEvents FunOut05 As System.Windows.Forms.ComboBox
    Friend WithEvents FunOut04 As System.Windows.Forms.ComboBox
    Friend WithEvents Output07 As System.Windows.Forms.Label
    Friend WithEvents Output06 As System.Windows.Forms.Label
    Friend WithEvents Output05 As System.Windows.Forms.Label
    Friend WithEvents Output04 As System.Windows.Forms.Label
    Friend WithEvents FunOut07 As ComboBox
End Class
