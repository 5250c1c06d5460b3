<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectionSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCBComport = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuConnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisconnet = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuAlwaysOnTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusConnection = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusConnectionStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.bt10nmshorter = New System.Windows.Forms.Button()
        Me.bt1nmshorter = New System.Windows.Forms.Button()
        Me.bt1nmlonger = New System.Windows.Forms.Button()
        Me.bt10nmlonger = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbWavelength = New System.Windows.Forms.TextBox()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Verlauf
        Me.PictureBox1.Location = New System.Drawing.Point(12, 30)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(232, 2)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ConnectionSettingsToolStripMenuItem, Me.OptionsToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(256, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ConnectionSettingsToolStripMenuItem
        '
        Me.ConnectionSettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCBComport, Me.ToolStripSeparator1, Me.MenuConnect, Me.MenuDisconnet})
        Me.ConnectionSettingsToolStripMenuItem.Name = "ConnectionSettingsToolStripMenuItem"
        Me.ConnectionSettingsToolStripMenuItem.Size = New System.Drawing.Size(115, 20)
        Me.ConnectionSettingsToolStripMenuItem.Text = "Connection Settings"
        '
        'MenuCBComport
        '
        Me.MenuCBComport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MenuCBComport.Items.AddRange(New Object() {"Com1", "Com2", "Com3", "Com4", "Com5", "Com6", "Com7", "Com8"})
        Me.MenuCBComport.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MenuCBComport.Name = "MenuCBComport"
        Me.MenuCBComport.Size = New System.Drawing.Size(121, 21)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(178, 6)
        '
        'MenuConnect
        '
        Me.MenuConnect.Name = "MenuConnect"
        Me.MenuConnect.Size = New System.Drawing.Size(181, 22)
        Me.MenuConnect.Text = "&Connect"
        '
        'MenuDisconnet
        '
        Me.MenuDisconnet.Name = "MenuDisconnet"
        Me.MenuDisconnet.Size = New System.Drawing.Size(181, 22)
        Me.MenuDisconnet.Text = "&Disconnet"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuAlwaysOnTop})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(56, 20)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'MenuAlwaysOnTop
        '
        Me.MenuAlwaysOnTop.Name = "MenuAlwaysOnTop"
        Me.MenuAlwaysOnTop.Size = New System.Drawing.Size(153, 22)
        Me.MenuAlwaysOnTop.Text = "Always on top"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusConnection, Me.StatusConnectionStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 134)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(256, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.Stretch = False
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusConnection
        '
        Me.StatusConnection.AutoSize = False
        Me.StatusConnection.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusConnection.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.StatusConnection.Name = "StatusConnection"
        Me.StatusConnection.Size = New System.Drawing.Size(100, 17)
        Me.StatusConnection.Text = "Connection Status"
        '
        'StatusConnectionStatus
        '
        Me.StatusConnectionStatus.AutoSize = False
        Me.StatusConnectionStatus.BackColor = System.Drawing.SystemColors.Control
        Me.StatusConnectionStatus.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusConnectionStatus.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.StatusConnectionStatus.ForeColor = System.Drawing.Color.Red
        Me.StatusConnectionStatus.Name = "StatusConnectionStatus"
        Me.StatusConnectionStatus.Size = New System.Drawing.Size(100, 17)
        Me.StatusConnectionStatus.Text = "NOT CONNECTED"
        '
        'bt10nmshorter
        '
        Me.bt10nmshorter.Location = New System.Drawing.Point(12, 39)
        Me.bt10nmshorter.Name = "bt10nmshorter"
        Me.bt10nmshorter.Size = New System.Drawing.Size(50, 30)
        Me.bt10nmshorter.TabIndex = 5
        Me.bt10nmshorter.Text = "< 10nm"
        Me.bt10nmshorter.UseVisualStyleBackColor = True
        '
        'bt1nmshorter
        '
        Me.bt1nmshorter.Location = New System.Drawing.Point(68, 39)
        Me.bt1nmshorter.Name = "bt1nmshorter"
        Me.bt1nmshorter.Size = New System.Drawing.Size(50, 30)
        Me.bt1nmshorter.TabIndex = 6
        Me.bt1nmshorter.Text = "< 1nm"
        Me.bt1nmshorter.UseVisualStyleBackColor = True
        '
        'bt1nmlonger
        '
        Me.bt1nmlonger.Location = New System.Drawing.Point(138, 39)
        Me.bt1nmlonger.Name = "bt1nmlonger"
        Me.bt1nmlonger.Size = New System.Drawing.Size(50, 30)
        Me.bt1nmlonger.TabIndex = 7
        Me.bt1nmlonger.Text = "1nm >"
        Me.bt1nmlonger.UseVisualStyleBackColor = True
        '
        'bt10nmlonger
        '
        Me.bt10nmlonger.Location = New System.Drawing.Point(194, 39)
        Me.bt10nmlonger.Name = "bt10nmlonger"
        Me.bt10nmlonger.Size = New System.Drawing.Size(50, 30)
        Me.bt10nmlonger.TabIndex = 8
        Me.bt10nmlonger.Text = "10nm >"
        Me.bt10nmlonger.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.Verlauf
        Me.PictureBox2.Location = New System.Drawing.Point(12, 75)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(232, 2)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 9
        Me.PictureBox2.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.Verlauf
        Me.PictureBox3.Location = New System.Drawing.Point(12, 117)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(232, 2)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 10
        Me.PictureBox3.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(45, 90)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Set wavelength"
        '
        'tbWavelength
        '
        Me.tbWavelength.Location = New System.Drawing.Point(158, 87)
        Me.tbWavelength.Name = "tbWavelength"
        Me.tbWavelength.Size = New System.Drawing.Size(50, 20)
        Me.tbWavelength.TabIndex = 12
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(68, 164)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(176, 20)
        Me.TextBox1.TabIndex = 13
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(256, 156)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.tbWavelength)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.bt10nmlonger)
        Me.Controls.Add(Me.bt1nmlonger)
        Me.Controls.Add(Me.bt1nmshorter)
        Me.Controls.Add(Me.bt10nmshorter)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.Text = "MonoScan-2000"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConnectionSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCBComport As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuConnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisconnet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAlwaysOnTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusConnection As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusConnectionStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents bt10nmshorter As System.Windows.Forms.Button
    Friend WithEvents bt1nmshorter As System.Windows.Forms.Button
    Friend WithEvents bt1nmlonger As System.Windows.Forms.Button
    Friend WithEvents bt10nmlonger As System.Windows.Forms.Button
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbWavelength As System.Windows.Forms.TextBox
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
End Class
