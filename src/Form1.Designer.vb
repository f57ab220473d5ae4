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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.dgvMappings = New System.Windows.Forms.DataGridView()
        Me.btnAddMapping = New System.Windows.Forms.Button()
        Me.btnRemoveMapping = New System.Windows.Forms.Button()
        Me.btnSaveMappings = New System.Windows.Forms.Button()
        Me.btnLoadMappings = New System.Windows.Forms.Button()
        Me.cmbMidiIn = New System.Windows.Forms.ComboBox()
        Me.cmbMidiOut = New System.Windows.Forms.ComboBox()
        Me.lstMidiInMonitor = New System.Windows.Forms.ListBox()
        Me.lstMidiOutMonitor = New System.Windows.Forms.ListBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.minimized1 = New System.Windows.Forms.CheckBox()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.onStartup1 = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbMidiOut2 = New System.Windows.Forms.ComboBox()
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnSaveMappingAs = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkEnableThirdOutput = New System.Windows.Forms.CheckBox()
        Me.cmbMidiOut3 = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnCopyMapping = New System.Windows.Forms.Button()
        Me.chkEnableSecondOutput = New System.Windows.Forms.CheckBox()
        Me.Monitor = New System.Windows.Forms.TabPage()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActivateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.dgvMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Monitor.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvMappings
        '
        Me.dgvMappings.AllowDrop = True
        Me.dgvMappings.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMappings.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvMappings.Location = New System.Drawing.Point(5, 5)
        Me.dgvMappings.Margin = New System.Windows.Forms.Padding(2)
        Me.dgvMappings.Name = "dgvMappings"
        Me.dgvMappings.RowHeadersWidth = 51
        Me.dgvMappings.RowTemplate.Height = 24
        Me.dgvMappings.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvMappings.Size = New System.Drawing.Size(703, 373)
        Me.dgvMappings.TabIndex = 0
        '
        'btnAddMapping
        '
        Me.btnAddMapping.Location = New System.Drawing.Point(5, 388)
        Me.btnAddMapping.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddMapping.Name = "btnAddMapping"
        Me.btnAddMapping.Size = New System.Drawing.Size(176, 26)
        Me.btnAddMapping.TabIndex = 1
        Me.btnAddMapping.Text = "Add mapping row"
        Me.btnAddMapping.UseVisualStyleBackColor = True
        '
        'btnRemoveMapping
        '
        Me.btnRemoveMapping.Location = New System.Drawing.Point(365, 388)
        Me.btnRemoveMapping.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRemoveMapping.Name = "btnRemoveMapping"
        Me.btnRemoveMapping.Size = New System.Drawing.Size(176, 26)
        Me.btnRemoveMapping.TabIndex = 2
        Me.btnRemoveMapping.Text = "Remove selected row"
        Me.btnRemoveMapping.UseVisualStyleBackColor = True
        '
        'btnSaveMappings
        '
        Me.btnSaveMappings.Location = New System.Drawing.Point(725, 291)
        Me.btnSaveMappings.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveMappings.Name = "btnSaveMappings"
        Me.btnSaveMappings.Size = New System.Drawing.Size(176, 26)
        Me.btnSaveMappings.TabIndex = 3
        Me.btnSaveMappings.Text = "Save Mapping"
        Me.btnSaveMappings.UseVisualStyleBackColor = True
        '
        'btnLoadMappings
        '
        Me.btnLoadMappings.Location = New System.Drawing.Point(725, 353)
        Me.btnLoadMappings.Margin = New System.Windows.Forms.Padding(2)
        Me.btnLoadMappings.Name = "btnLoadMappings"
        Me.btnLoadMappings.Size = New System.Drawing.Size(176, 26)
        Me.btnLoadMappings.TabIndex = 4
        Me.btnLoadMappings.Text = "Import Mapping "
        Me.btnLoadMappings.UseVisualStyleBackColor = True
        '
        'cmbMidiIn
        '
        Me.cmbMidiIn.FormattingEnabled = True
        Me.cmbMidiIn.Location = New System.Drawing.Point(807, 28)
        Me.cmbMidiIn.Margin = New System.Windows.Forms.Padding(2)
        Me.cmbMidiIn.Name = "cmbMidiIn"
        Me.cmbMidiIn.Size = New System.Drawing.Size(92, 21)
        Me.cmbMidiIn.TabIndex = 5
        '
        'cmbMidiOut
        '
        Me.cmbMidiOut.FormattingEnabled = True
        Me.cmbMidiOut.Location = New System.Drawing.Point(807, 53)
        Me.cmbMidiOut.Margin = New System.Windows.Forms.Padding(2)
        Me.cmbMidiOut.Name = "cmbMidiOut"
        Me.cmbMidiOut.Size = New System.Drawing.Size(92, 21)
        Me.cmbMidiOut.TabIndex = 6
        '
        'lstMidiInMonitor
        '
        Me.lstMidiInMonitor.FormattingEnabled = True
        Me.lstMidiInMonitor.Location = New System.Drawing.Point(8, 5)
        Me.lstMidiInMonitor.Margin = New System.Windows.Forms.Padding(2)
        Me.lstMidiInMonitor.Name = "lstMidiInMonitor"
        Me.lstMidiInMonitor.Size = New System.Drawing.Size(426, 394)
        Me.lstMidiInMonitor.TabIndex = 7
        '
        'lstMidiOutMonitor
        '
        Me.lstMidiOutMonitor.FormattingEnabled = True
        Me.lstMidiOutMonitor.Location = New System.Drawing.Point(438, 5)
        Me.lstMidiOutMonitor.Margin = New System.Windows.Forms.Padding(2)
        Me.lstMidiOutMonitor.Name = "lstMidiOutMonitor"
        Me.lstMidiOutMonitor.Size = New System.Drawing.Size(428, 394)
        Me.lstMidiOutMonitor.TabIndex = 8
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(69, 476)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(76, 20)
        Me.TextBox1.TabIndex = 9
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(371, 476)
        Me.TextBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(76, 20)
        Me.TextBox2.TabIndex = 10
        '
        'minimized1
        '
        Me.minimized1.AutoSize = True
        Me.minimized1.Location = New System.Drawing.Point(725, 204)
        Me.minimized1.Margin = New System.Windows.Forms.Padding(2)
        Me.minimized1.Name = "minimized1"
        Me.minimized1.Size = New System.Drawing.Size(96, 17)
        Me.minimized1.TabIndex = 11
        Me.minimized1.Text = "Start minimized"
        Me.minimized1.UseVisualStyleBackColor = True
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(722, 30)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Input Port"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(722, 56)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Output Port 1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 298)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Midi in monitor"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(343, 298)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Midi out monitor"
        '
        'onStartup1
        '
        Me.onStartup1.AutoSize = True
        Me.onStartup1.Location = New System.Drawing.Point(725, 225)
        Me.onStartup1.Margin = New System.Windows.Forms.Padding(2)
        Me.onStartup1.Name = "onStartup1"
        Me.onStartup1.Size = New System.Drawing.Size(114, 17)
        Me.onStartup1.TabIndex = 16
        Me.onStartup1.Text = "Start with windows"
        Me.onStartup1.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(722, 81)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 13)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Output Port 2"
        '
        'cmbMidiOut2
        '
        Me.cmbMidiOut2.FormattingEnabled = True
        Me.cmbMidiOut2.Location = New System.Drawing.Point(807, 78)
        Me.cmbMidiOut2.Margin = New System.Windows.Forms.Padding(2)
        Me.cmbMidiOut2.Name = "cmbMidiOut2"
        Me.cmbMidiOut2.Size = New System.Drawing.Size(92, 21)
        Me.cmbMidiOut2.TabIndex = 17
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.TabPage2)
        Me.TabControl.Controls.Add(Me.Monitor)
        Me.TabControl.Location = New System.Drawing.Point(12, 51)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(911, 445)
        Me.TabControl.TabIndex = 19
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.btnSaveMappingAs)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.chkEnableThirdOutput)
        Me.TabPage2.Controls.Add(Me.cmbMidiOut3)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.btnCopyMapping)
        Me.TabPage2.Controls.Add(Me.chkEnableSecondOutput)
        Me.TabPage2.Controls.Add(Me.btnAddMapping)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.cmbMidiOut2)
        Me.TabPage2.Controls.Add(Me.btnRemoveMapping)
        Me.TabPage2.Controls.Add(Me.onStartup1)
        Me.TabPage2.Controls.Add(Me.btnSaveMappings)
        Me.TabPage2.Controls.Add(Me.btnLoadMappings)
        Me.TabPage2.Controls.Add(Me.dgvMappings)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.cmbMidiIn)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.cmbMidiOut)
        Me.TabPage2.Controls.Add(Me.minimized1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(903, 419)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Settings"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(722, 265)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(74, 15)
        Me.Label9.TabIndex = 27
        Me.Label9.Text = "Load/Save"
        '
        'btnSaveMappingAs
        '
        Me.btnSaveMappingAs.Location = New System.Drawing.Point(725, 322)
        Me.btnSaveMappingAs.Name = "btnSaveMappingAs"
        Me.btnSaveMappingAs.Size = New System.Drawing.Size(176, 26)
        Me.btnSaveMappingAs.TabIndex = 26
        Me.btnSaveMappingAs.Text = "Save mapping as"
        Me.btnSaveMappingAs.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(722, 133)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(151, 15)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "Setting (Save & Restart)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(722, 6)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(67, 13)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "MIDI Ports"
        '
        'chkEnableThirdOutput
        '
        Me.chkEnableThirdOutput.AutoSize = True
        Me.chkEnableThirdOutput.Location = New System.Drawing.Point(725, 181)
        Me.chkEnableThirdOutput.Name = "chkEnableThirdOutput"
        Me.chkEnableThirdOutput.Size = New System.Drawing.Size(125, 17)
        Me.chkEnableThirdOutput.TabIndex = 23
        Me.chkEnableThirdOutput.Text = "Enable Midi Output 3"
        Me.chkEnableThirdOutput.UseVisualStyleBackColor = True
        '
        'cmbMidiOut3
        '
        Me.cmbMidiOut3.FormattingEnabled = True
        Me.cmbMidiOut3.Location = New System.Drawing.Point(807, 103)
        Me.cmbMidiOut3.Name = "cmbMidiOut3"
        Me.cmbMidiOut3.Size = New System.Drawing.Size(92, 21)
        Me.cmbMidiOut3.TabIndex = 22
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(722, 106)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "Output Port 3"
        '
        'btnCopyMapping
        '
        Me.btnCopyMapping.Location = New System.Drawing.Point(185, 388)
        Me.btnCopyMapping.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCopyMapping.Name = "btnCopyMapping"
        Me.btnCopyMapping.Size = New System.Drawing.Size(176, 26)
        Me.btnCopyMapping.TabIndex = 20
        Me.btnCopyMapping.Text = "Copy selected row"
        Me.btnCopyMapping.UseVisualStyleBackColor = True
        '
        'chkEnableSecondOutput
        '
        Me.chkEnableSecondOutput.AutoSize = True
        Me.chkEnableSecondOutput.Checked = True
        Me.chkEnableSecondOutput.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEnableSecondOutput.Location = New System.Drawing.Point(725, 157)
        Me.chkEnableSecondOutput.Name = "chkEnableSecondOutput"
        Me.chkEnableSecondOutput.Size = New System.Drawing.Size(125, 17)
        Me.chkEnableSecondOutput.TabIndex = 19
        Me.chkEnableSecondOutput.Text = "Enable Midi Output 2"
        Me.chkEnableSecondOutput.UseVisualStyleBackColor = True
        '
        'Monitor
        '
        Me.Monitor.Controls.Add(Me.lstMidiInMonitor)
        Me.Monitor.Controls.Add(Me.lstMidiOutMonitor)
        Me.Monitor.Location = New System.Drawing.Point(4, 22)
        Me.Monitor.Name = "Monitor"
        Me.Monitor.Padding = New System.Windows.Forms.Padding(3)
        Me.Monitor.Size = New System.Drawing.Size(903, 419)
        Me.Monitor.TabIndex = 0
        Me.Monitor.Text = "Monitor"
        Me.Monitor.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(935, 24)
        Me.MenuStrip1.TabIndex = 20
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActivateToolStripMenuItem})
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'ActivateToolStripMenuItem
        '
        Me.ActivateToolStripMenuItem.Name = "ActivateToolStripMenuItem"
        Me.ActivateToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ActivateToolStripMenuItem.Text = "Activate"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(935, 497)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "OnAir Midi Hub"
        CType(Me.dgvMappings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.Monitor.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgvMappings As DataGridView
    Friend WithEvents btnAddMapping As Button
    Friend WithEvents btnRemoveMapping As Button
    Friend WithEvents btnSaveMappings As Button
    Friend WithEvents btnLoadMappings As Button
    Friend WithEvents cmbMidiIn As ComboBox
    Friend WithEvents cmbMidiOut As ComboBox
    Friend WithEvents lstMidiInMonitor As ListBox
    Friend WithEvents lstMidiOutMonitor As ListBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents minimized1 As CheckBox
    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents onStartup1 As CheckBox
    Friend WithEvents Label5 As Label
    Friend WithEvents cmbMidiOut2 As ComboBox
    Friend WithEvents TabControl As TabControl
    Friend WithEvents Monitor As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents chkEnableSecondOutput As CheckBox
    Friend WithEvents btnCopyMapping As Button
    Friend WithEvents chkEnableThirdOutput As CheckBox
    Friend WithEvents cmbMidiOut3 As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents btnSaveMappingAs As Button
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents AboutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ActivateToolStripMenuItem As ToolStripMenuItem
End Class
