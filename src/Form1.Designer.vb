<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
      Me.components = New System.ComponentModel.Container
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
      Me.ListBox1 = New System.Windows.Forms.ListBox
      Me.ButtonStart = New System.Windows.Forms.Button
      Me.ButtonStop = New System.Windows.Forms.Button
      Me.ButtonClear = New System.Windows.Forms.Button
      Me.TimerMove = New System.Windows.Forms.Timer(Me.components)
      Me.TextBoxIP = New System.Windows.Forms.TextBox
      Me.ButtonLocal = New System.Windows.Forms.Button
      Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
      Me.ButtonSetLocal = New System.Windows.Forms.Button
      Me.ButtonNetwork = New System.Windows.Forms.Button
      Me.ComboBoxLocalIP = New System.Windows.Forms.ComboBox
      Me.CheckBoxPwr = New System.Windows.Forms.CheckBox
      Me.TextBoxPort = New System.Windows.Forms.TextBox
      Me.Label1 = New System.Windows.Forms.Label
      Me.Label2 = New System.Windows.Forms.Label
      Me.SuspendLayout()
      '
      'ListBox1
      '
      Me.ListBox1.Anchor = CType(((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                  Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
      Me.ListBox1.FormattingEnabled = True
      Me.ListBox1.Location = New System.Drawing.Point(5, 5)
      Me.ListBox1.Name = "ListBox1"
      Me.ListBox1.Size = New System.Drawing.Size(315, 186)
      Me.ListBox1.TabIndex = 0
      '
      'ButtonStart
      '
      Me.ButtonStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.ButtonStart.Location = New System.Drawing.Point(12, 199)
      Me.ButtonStart.Name = "ButtonStart"
      Me.ButtonStart.Size = New System.Drawing.Size(57, 27)
      Me.ButtonStart.TabIndex = 1
      Me.ButtonStart.Text = "Start"
      Me.ButtonStart.UseVisualStyleBackColor = True
      '
      'ButtonStop
      '
      Me.ButtonStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.ButtonStop.Enabled = False
      Me.ButtonStop.Location = New System.Drawing.Point(12, 232)
      Me.ButtonStop.Name = "ButtonStop"
      Me.ButtonStop.Size = New System.Drawing.Size(57, 27)
      Me.ButtonStop.TabIndex = 2
      Me.ButtonStop.Text = "Stop"
      Me.ButtonStop.UseVisualStyleBackColor = True
      '
      'ButtonClear
      '
      Me.ButtonClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.ButtonClear.Location = New System.Drawing.Point(12, 265)
      Me.ButtonClear.Name = "ButtonClear"
      Me.ButtonClear.Size = New System.Drawing.Size(57, 23)
      Me.ButtonClear.TabIndex = 3
      Me.ButtonClear.Text = "Clear"
      Me.ButtonClear.UseVisualStyleBackColor = True
      '
      'TimerMove
      '
      Me.TimerMove.Interval = 2000
      '
      'TextBoxIP
      '
      Me.TextBoxIP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.TextBoxIP.Location = New System.Drawing.Point(210, 220)
      Me.TextBoxIP.Name = "TextBoxIP"
      Me.TextBoxIP.Size = New System.Drawing.Size(110, 21)
      Me.TextBoxIP.TabIndex = 4
      Me.TextBoxIP.Text = "192.168.0.127"
      Me.ToolTip1.SetToolTip(Me.TextBoxIP, "TCP address for port 7777")
      '
      'ButtonLocal
      '
      Me.ButtonLocal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.ButtonLocal.Location = New System.Drawing.Point(84, 227)
      Me.ButtonLocal.Name = "ButtonLocal"
      Me.ButtonLocal.Size = New System.Drawing.Size(112, 27)
      Me.ButtonLocal.TabIndex = 5
      Me.ButtonLocal.Text = "Set TCP"
      Me.ToolTip1.SetToolTip(Me.ButtonLocal, "Set TCP IP address and" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "UDP mask to text box values")
      Me.ButtonLocal.UseVisualStyleBackColor = True
      '
      'ButtonSetLocal
      '
      Me.ButtonSetLocal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.ButtonSetLocal.Location = New System.Drawing.Point(84, 260)
      Me.ButtonSetLocal.Name = "ButtonSetLocal"
      Me.ButtonSetLocal.Size = New System.Drawing.Size(44, 27)
      Me.ButtonSetLocal.TabIndex = 9
      Me.ButtonSetLocal.Text = "Local"
      Me.ToolTip1.SetToolTip(Me.ButtonSetLocal, "Set addresses for local machine")
      Me.ButtonSetLocal.UseVisualStyleBackColor = True
      '
      'ButtonNetwork
      '
      Me.ButtonNetwork.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.ButtonNetwork.Location = New System.Drawing.Point(134, 260)
      Me.ButtonNetwork.Name = "ButtonNetwork"
      Me.ButtonNetwork.Size = New System.Drawing.Size(62, 27)
      Me.ButtonNetwork.TabIndex = 10
      Me.ButtonNetwork.Text = "Network"
      Me.ToolTip1.SetToolTip(Me.ButtonNetwork, ("Set addresses for network interface" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "TCP IP Address to local machine" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "UDP" & _
              " Mask to broadcast"))
      Me.ButtonNetwork.UseVisualStyleBackColor = True
      '
      'ComboBoxLocalIP
      '
      Me.ComboBoxLocalIP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.ComboBoxLocalIP.FormattingEnabled = True
      Me.ComboBoxLocalIP.Location = New System.Drawing.Point(84, 202)
      Me.ComboBoxLocalIP.Name = "ComboBoxLocalIP"
      Me.ComboBoxLocalIP.Size = New System.Drawing.Size(112, 21)
      Me.ComboBoxLocalIP.TabIndex = 11
      Me.ToolTip1.SetToolTip(Me.ComboBoxLocalIP, "TCP IP v4 addresses on local machine")
      '
      'CheckBoxPwr
      '
      Me.CheckBoxPwr.AutoSize = True
      Me.CheckBoxPwr.Location = New System.Drawing.Point(210, 282)
      Me.CheckBoxPwr.Name = "CheckBoxPwr"
      Me.CheckBoxPwr.Size = New System.Drawing.Size(80, 17)
      Me.CheckBoxPwr.TabIndex = 13
      Me.CheckBoxPwr.Text = "Power Up"
      Me.ToolTip1.SetToolTip(Me.CheckBoxPwr, "Send AP mount power up data")
      Me.CheckBoxPwr.UseVisualStyleBackColor = True
      '
      'TextBoxPort
      '
      Me.TextBoxPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.TextBoxPort.Location = New System.Drawing.Point(246, 244)
      Me.TextBoxPort.Name = "TextBoxPort"
      Me.TextBoxPort.Size = New System.Drawing.Size(44, 21)
      Me.TextBoxPort.TabIndex = 14
      Me.TextBoxPort.Text = "7775"
      Me.ToolTip1.SetToolTip(Me.TextBoxPort, "TCP IP Port number" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Use 7775 for testing CP3" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Must use 23 for CP4")
      '
      'Label1
      '
      Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.Label1.AutoSize = True
      Me.Label1.Location = New System.Drawing.Point(210, 204)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(96, 13)
      Me.Label1.TabIndex = 7
      Me.Label1.Text = "TCP IP Address"
      '
      'Label2
      '
      Me.Label2.AutoSize = True
      Me.Label2.Location = New System.Drawing.Point(210, 247)
      Me.Label2.Name = "Label2"
      Me.Label2.Size = New System.Drawing.Size(30, 13)
      Me.Label2.TabIndex = 12
      Me.Label2.Text = "Port"
      '
      'Form1
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(326, 311)
      Me.Controls.Add(Me.TextBoxPort)
      Me.Controls.Add(Me.CheckBoxPwr)
      Me.Controls.Add(Me.Label2)
      Me.Controls.Add(Me.ComboBoxLocalIP)
      Me.Controls.Add(Me.ButtonNetwork)
      Me.Controls.Add(Me.ButtonSetLocal)
      Me.Controls.Add(Me.Label1)
      Me.Controls.Add(Me.ButtonLocal)
      Me.Controls.Add(Me.TextBoxIP)
      Me.Controls.Add(Me.ButtonClear)
      Me.Controls.Add(Me.ButtonStop)
      Me.Controls.Add(Me.ButtonStart)
      Me.Controls.Add(Me.ListBox1)
      Me.DataBindings.Add(New System.Windows.Forms.Binding("Location", My.MySettings.Default, "MainPos", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
      Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.Location = My.MySettings.Default.MainPos
      Me.Name = "Form1"
      Me.Text = "GARVITOR Network Emulator v2.1"
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub
   Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
   Friend WithEvents ButtonStart As System.Windows.Forms.Button
   Friend WithEvents ButtonStop As System.Windows.Forms.Button
   Friend WithEvents ButtonClear As System.Windows.Forms.Button
   Friend WithEvents TimerMove As System.Windows.Forms.Timer
   Friend WithEvents TextBoxIP As System.Windows.Forms.TextBox
   Friend WithEvents ButtonLocal As System.Windows.Forms.Button
   Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
   Friend WithEvents Label1 As System.Windows.Forms.Label
   Friend WithEvents ButtonSetLocal As System.Windows.Forms.Button
   Friend WithEvents ButtonNetwork As System.Windows.Forms.Button
   Friend WithEvents ComboBoxLocalIP As System.Windows.Forms.ComboBox
   Friend WithEvents Label2 As System.Windows.Forms.Label
   Friend WithEvents CheckBoxPwr As System.Windows.Forms.CheckBox
   Friend WithEvents TextBoxPort As System.Windows.Forms.TextBox

End Class
