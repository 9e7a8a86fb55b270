<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ConnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisconnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BaudrateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectComportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.BaudrateInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ComportInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.BackgroundWorkerUpdate = New System.ComponentModel.BackgroundWorker()
        Me.TimerComport = New System.Windows.Forms.Timer(Me.components)
        Me.TextBoxTerminal = New System.Windows.Forms.TextBox()
        Me.ButtonServoOffset = New System.Windows.Forms.Button()
        Me.ButtonExit = New System.Windows.Forms.Button()
        Me.ButtonPlus = New System.Windows.Forms.Button()
        Me.ButtonMinus = New System.Windows.Forms.Button()
        Me.ButtonYes = New System.Windows.Forms.Button()
        Me.ButtonLeg1 = New System.Windows.Forms.Button()
        Me.ButtonLeg2 = New System.Windows.Forms.Button()
        Me.ButtonClrTerminal = New System.Windows.Forms.Button()
        Me.ButtonLeg3 = New System.Windows.Forms.Button()
        Me.ButtonLeg4 = New System.Windows.Forms.Button()
        Me.ButtonLeg5 = New System.Windows.Forms.Button()
        Me.ButtonLeg6 = New System.Windows.Forms.Button()
        Me.ButtonNo = New System.Windows.Forms.Button()
        Me.ButtonNext = New System.Windows.Forms.Button()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConnectToolStripMenuItem, Me.DisconnectToolStripMenuItem, Me.ResetToolStripMenuItem, Me.BaudrateToolStripMenuItem, Me.SelectComportToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(503, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ConnectToolStripMenuItem
        '
        Me.ConnectToolStripMenuItem.Name = "ConnectToolStripMenuItem"
        Me.ConnectToolStripMenuItem.Size = New System.Drawing.Size(64, 20)
        Me.ConnectToolStripMenuItem.Text = "Connect"
        '
        'DisconnectToolStripMenuItem
        '
        Me.DisconnectToolStripMenuItem.Name = "DisconnectToolStripMenuItem"
        Me.DisconnectToolStripMenuItem.Size = New System.Drawing.Size(78, 20)
        Me.DisconnectToolStripMenuItem.Text = "Disconnect"
        '
        'ResetToolStripMenuItem
        '
        Me.ResetToolStripMenuItem.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.ResetToolStripMenuItem.Name = "ResetToolStripMenuItem"
        Me.ResetToolStripMenuItem.Size = New System.Drawing.Size(47, 20)
        Me.ResetToolStripMenuItem.Text = "Reset"
        '
        'BaudrateToolStripMenuItem
        '
        Me.BaudrateToolStripMenuItem.CheckOnClick = True
        Me.BaudrateToolStripMenuItem.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.BaudrateToolStripMenuItem.Name = "BaudrateToolStripMenuItem"
        Me.BaudrateToolStripMenuItem.Size = New System.Drawing.Size(66, 20)
        Me.BaudrateToolStripMenuItem.Text = "Baudrate"
        '
        'SelectComportToolStripMenuItem
        '
        Me.SelectComportToolStripMenuItem.CheckOnClick = True
        Me.SelectComportToolStripMenuItem.Name = "SelectComportToolStripMenuItem"
        Me.SelectComportToolStripMenuItem.Size = New System.Drawing.Size(75, 20)
        Me.SelectComportToolStripMenuItem.Text = "Select Port"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BaudrateInfo, Me.ComportInfo})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 474)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(503, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 7
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'BaudrateInfo
        '
        Me.BaudrateInfo.Margin = New System.Windows.Forms.Padding(3, 3, 0, 2)
        Me.BaudrateInfo.Name = "BaudrateInfo"
        Me.BaudrateInfo.Size = New System.Drawing.Size(37, 17)
        Me.BaudrateInfo.Text = "Baud:"
        '
        'ComportInfo
        '
        Me.ComportInfo.Margin = New System.Windows.Forms.Padding(20, 3, 0, 2)
        Me.ComportInfo.Name = "ComportInfo"
        Me.ComportInfo.Size = New System.Drawing.Size(58, 17)
        Me.ComportInfo.Text = "Comport:"
        '
        'TextBoxTerminal
        '
        Me.TextBoxTerminal.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TextBoxTerminal.Location = New System.Drawing.Point(12, 120)
        Me.TextBoxTerminal.Multiline = True
        Me.TextBoxTerminal.Name = "TextBoxTerminal"
        Me.TextBoxTerminal.ReadOnly = True
        Me.TextBoxTerminal.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxTerminal.Size = New System.Drawing.Size(480, 295)
        Me.TextBoxTerminal.TabIndex = 8
        '
        'ButtonServoOffset
        '
        Me.ButtonServoOffset.Location = New System.Drawing.Point(12, 43)
        Me.ButtonServoOffset.Name = "ButtonServoOffset"
        Me.ButtonServoOffset.Size = New System.Drawing.Size(156, 23)
        Me.ButtonServoOffset.TabIndex = 12
        Me.ButtonServoOffset.Text = "Servo offset mode"
        Me.ButtonServoOffset.UseVisualStyleBackColor = True
        '
        'ButtonExit
        '
        Me.ButtonExit.Location = New System.Drawing.Point(12, 434)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(75, 23)
        Me.ButtonExit.TabIndex = 13
        Me.ButtonExit.Text = "Exit"
        Me.ButtonExit.UseVisualStyleBackColor = True
        '
        'ButtonPlus
        '
        Me.ButtonPlus.Location = New System.Drawing.Point(366, 434)
        Me.ButtonPlus.Name = "ButtonPlus"
        Me.ButtonPlus.Size = New System.Drawing.Size(60, 23)
        Me.ButtonPlus.TabIndex = 14
        Me.ButtonPlus.Text = "+"
        Me.ButtonPlus.UseVisualStyleBackColor = True
        '
        'ButtonMinus
        '
        Me.ButtonMinus.Location = New System.Drawing.Point(432, 434)
        Me.ButtonMinus.Name = "ButtonMinus"
        Me.ButtonMinus.Size = New System.Drawing.Size(60, 23)
        Me.ButtonMinus.TabIndex = 15
        Me.ButtonMinus.Text = "-"
        Me.ButtonMinus.UseVisualStyleBackColor = True
        '
        'ButtonYes
        '
        Me.ButtonYes.Location = New System.Drawing.Point(93, 434)
        Me.ButtonYes.Name = "ButtonYes"
        Me.ButtonYes.Size = New System.Drawing.Size(75, 23)
        Me.ButtonYes.TabIndex = 16
        Me.ButtonYes.Text = "Yes"
        Me.ButtonYes.UseVisualStyleBackColor = True
        '
        'ButtonLeg1
        '
        Me.ButtonLeg1.Location = New System.Drawing.Point(12, 82)
        Me.ButtonLeg1.Name = "ButtonLeg1"
        Me.ButtonLeg1.Size = New System.Drawing.Size(75, 23)
        Me.ButtonLeg1.TabIndex = 17
        Me.ButtonLeg1.Text = "Leg RR"
        Me.ButtonLeg1.UseVisualStyleBackColor = True
        '
        'ButtonLeg2
        '
        Me.ButtonLeg2.Location = New System.Drawing.Point(93, 82)
        Me.ButtonLeg2.Name = "ButtonLeg2"
        Me.ButtonLeg2.Size = New System.Drawing.Size(75, 23)
        Me.ButtonLeg2.TabIndex = 18
        Me.ButtonLeg2.Text = "Leg RM"
        Me.ButtonLeg2.UseVisualStyleBackColor = True
        '
        'ButtonClrTerminal
        '
        Me.ButtonClrTerminal.Location = New System.Drawing.Point(336, 43)
        Me.ButtonClrTerminal.Name = "ButtonClrTerminal"
        Me.ButtonClrTerminal.Size = New System.Drawing.Size(156, 23)
        Me.ButtonClrTerminal.TabIndex = 19
        Me.ButtonClrTerminal.Text = "Clear Terminal"
        Me.ButtonClrTerminal.UseVisualStyleBackColor = True
        '
        'ButtonLeg3
        '
        Me.ButtonLeg3.Location = New System.Drawing.Point(174, 82)
        Me.ButtonLeg3.Name = "ButtonLeg3"
        Me.ButtonLeg3.Size = New System.Drawing.Size(75, 23)
        Me.ButtonLeg3.TabIndex = 20
        Me.ButtonLeg3.Text = "Leg RF"
        Me.ButtonLeg3.UseVisualStyleBackColor = True
        '
        'ButtonLeg4
        '
        Me.ButtonLeg4.Location = New System.Drawing.Point(255, 82)
        Me.ButtonLeg4.Name = "ButtonLeg4"
        Me.ButtonLeg4.Size = New System.Drawing.Size(75, 23)
        Me.ButtonLeg4.TabIndex = 21
        Me.ButtonLeg4.Text = "Leg LR"
        Me.ButtonLeg4.UseVisualStyleBackColor = True
        '
        'ButtonLeg5
        '
        Me.ButtonLeg5.Location = New System.Drawing.Point(336, 82)
        Me.ButtonLeg5.Name = "ButtonLeg5"
        Me.ButtonLeg5.Size = New System.Drawing.Size(75, 23)
        Me.ButtonLeg5.TabIndex = 22
        Me.ButtonLeg5.Text = "Leg LM"
        Me.ButtonLeg5.UseVisualStyleBackColor = True
        '
        'ButtonLeg6
        '
        Me.ButtonLeg6.Location = New System.Drawing.Point(417, 82)
        Me.ButtonLeg6.Name = "ButtonLeg6"
        Me.ButtonLeg6.Size = New System.Drawing.Size(75, 23)
        Me.ButtonLeg6.TabIndex = 23
        Me.ButtonLeg6.Text = "Leg LF"
        Me.ButtonLeg6.UseVisualStyleBackColor = True
        '
        'ButtonNo
        '
        Me.ButtonNo.Location = New System.Drawing.Point(174, 434)
        Me.ButtonNo.Name = "ButtonNo"
        Me.ButtonNo.Size = New System.Drawing.Size(75, 23)
        Me.ButtonNo.TabIndex = 25
        Me.ButtonNo.Text = "No"
        Me.ButtonNo.UseVisualStyleBackColor = True
        '
        'ButtonNext
        '
        Me.ButtonNext.Location = New System.Drawing.Point(255, 434)
        Me.ButtonNext.Name = "ButtonNext"
        Me.ButtonNext.Size = New System.Drawing.Size(75, 23)
        Me.ButtonNext.TabIndex = 26
        Me.ButtonNext.Text = "Next"
        Me.ButtonNext.UseVisualStyleBackColor = True
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(503, 496)
        Me.Controls.Add(Me.ButtonNext)
        Me.Controls.Add(Me.ButtonNo)
        Me.Controls.Add(Me.ButtonLeg6)
        Me.Controls.Add(Me.ButtonLeg5)
        Me.Controls.Add(Me.ButtonLeg4)
        Me.Controls.Add(Me.ButtonLeg3)
        Me.Controls.Add(Me.ButtonClrTerminal)
        Me.Controls.Add(Me.ButtonLeg2)
        Me.Controls.Add(Me.ButtonLeg1)
        Me.Controls.Add(Me.ButtonYes)
        Me.Controls.Add(Me.ButtonMinus)
        Me.Controls.Add(Me.ButtonPlus)
        Me.Controls.Add(Me.ButtonExit)
        Me.Controls.Add(Me.ButtonServoOffset)
        Me.Controls.Add(Me.TextBoxTerminal)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(519, 534)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(519, 534)
        Me.Name = "FormMain"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "C-Control Hexapod Terminal"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents SelectComportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents BackgroundWorkerUpdate As System.ComponentModel.BackgroundWorker
    Friend WithEvents TimerComport As System.Windows.Forms.Timer
    Friend WithEvents ConnectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisconnectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextBoxTerminal As System.Windows.Forms.TextBox
    Friend WithEvents ButtonServoOffset As System.Windows.Forms.Button
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents ButtonPlus As System.Windows.Forms.Button
    Friend WithEvents ButtonMinus As System.Windows.Forms.Button
    Friend WithEvents ButtonYes As System.Windows.Forms.Button
    Friend WithEvents ButtonLeg1 As System.Windows.Forms.Button
    Friend WithEvents ButtonLeg2 As System.Windows.Forms.Button
    Friend WithEvents BaudrateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComportInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents BaudrateInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ButtonClrTerminal As System.Windows.Forms.Button
    Friend WithEvents ButtonLeg3 As System.Windows.Forms.Button
    Friend WithEvents ButtonLeg4 As System.Windows.Forms.Button
    Friend WithEvents ButtonLeg5 As System.Windows.Forms.Button
    Friend WithEvents ButtonLeg6 As System.Windows.Forms.Button
    Friend WithEvents ButtonNo As System.Windows.Forms.Button
    Friend WithEvents ButtonNext As System.Windows.Forms.Button
End Class
