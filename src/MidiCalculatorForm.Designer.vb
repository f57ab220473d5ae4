<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MidiCalculatorForm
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
        Me.lblMessageType = New System.Windows.Forms.Label()
        Me.cmbMessageType = New System.Windows.Forms.ComboBox()
        Me.lblChannel = New System.Windows.Forms.Label()
        Me.numChannel = New System.Windows.Forms.NumericUpDown()
        Me.lblData1 = New System.Windows.Forms.Label()
        Me.numData1 = New System.Windows.Forms.NumericUpDown()
        Me.lblData2 = New System.Windows.Forms.Label()
        Me.numData2 = New System.Windows.Forms.NumericUpDown()
        Me.lblHex = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.numChannel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numData1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numData2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessageType
        '
        Me.lblMessageType.AutoSize = True
        Me.lblMessageType.Location = New System.Drawing.Point(12, 15)
        Me.lblMessageType.Name = "lblMessageType"
        Me.lblMessageType.Size = New System.Drawing.Size(73, 13)
        Me.lblMessageType.TabIndex = 0
        Me.lblMessageType.Text = "Message type"
        '
        'cmbMessageType
        '
        Me.cmbMessageType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMessageType.FormattingEnabled = True
        Me.cmbMessageType.Items.AddRange(New Object() {"Note Off (8n)", "Note On (9n)", "Poly Aftertouch (An)", "Control Change (Bn)", "Program Change (Cn)", "Channel Aftertouch (Dn)", "Pitch Bend (En)"})
        Me.cmbMessageType.Location = New System.Drawing.Point(100, 12)
        Me.cmbMessageType.Name = "cmbMessageType"
        Me.cmbMessageType.Size = New System.Drawing.Size(160, 21)
        Me.cmbMessageType.TabIndex = 1
        '
        'lblChannel
        '
        Me.lblChannel.AutoSize = True
        Me.lblChannel.Location = New System.Drawing.Point(12, 42)
        Me.lblChannel.Name = "lblChannel"
        Me.lblChannel.Size = New System.Drawing.Size(46, 13)
        Me.lblChannel.TabIndex = 2
        Me.lblChannel.Text = "Channel"
        '
        'numChannel
        '
        Me.numChannel.Location = New System.Drawing.Point(100, 40)
        Me.numChannel.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.numChannel.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numChannel.Name = "numChannel"
        Me.numChannel.Size = New System.Drawing.Size(60, 20)
        Me.numChannel.TabIndex = 3
        Me.numChannel.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblData1
        '
        Me.lblData1.AutoSize = True
        Me.lblData1.Location = New System.Drawing.Point(12, 68)
        Me.lblData1.Name = "lblData1"
        Me.lblData1.Size = New System.Drawing.Size(39, 13)
        Me.lblData1.TabIndex = 4
        Me.lblData1.Text = "Data 1"
        '
        'numData1
        '
        Me.numData1.Location = New System.Drawing.Point(100, 66)
        Me.numData1.Maximum = New Decimal(New Integer() {127, 0, 0, 0})
        Me.numData1.Name = "numData1"
        Me.numData1.Size = New System.Drawing.Size(60, 20)
        Me.numData1.TabIndex = 5
        '
        'lblData2
        '
        Me.lblData2.AutoSize = True
        Me.lblData2.Location = New System.Drawing.Point(12, 94)
        Me.lblData2.Name = "lblData2"
        Me.lblData2.Size = New System.Drawing.Size(39, 13)
        Me.lblData2.TabIndex = 6
        Me.lblData2.Text = "Data 2"
        '
        'numData2
        '
        Me.numData2.Location = New System.Drawing.Point(100, 92)
        Me.numData2.Maximum = New Decimal(New Integer() {127, 0, 0, 0})
        Me.numData2.Name = "numData2"
        Me.numData2.Size = New System.Drawing.Size(60, 20)
        Me.numData2.TabIndex = 7
        '
        'lblHex
        '
        Me.lblHex.AutoSize = True
        Me.lblHex.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHex.Location = New System.Drawing.Point(12, 124)
        Me.lblHex.Name = "lblHex"
        Me.lblHex.Size = New System.Drawing.Size(64, 15)
        Me.lblHex.TabIndex = 8
        Me.lblHex.Text = "B0 00 00"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(104, 150)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(185, 150)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'MidiCalculatorForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(272, 185)
        Me.Controls.Add(Me.lblMessageType)
        Me.Controls.Add(Me.cmbMessageType)
        Me.Controls.Add(Me.lblChannel)
        Me.Controls.Add(Me.numChannel)
        Me.Controls.Add(Me.lblData1)
        Me.Controls.Add(Me.numData1)
        Me.Controls.Add(Me.lblData2)
        Me.Controls.Add(Me.numData2)
        Me.Controls.Add(Me.lblHex)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MidiCalculatorForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MIDI Calculator"
        CType(Me.numChannel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numData1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numData2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblMessageType As Label
    Friend WithEvents cmbMessageType As ComboBox
    Friend WithEvents lblChannel As Label
    Friend WithEvents numChannel As NumericUpDown
    Friend WithEvents lblData1 As Label
    Friend WithEvents numData1 As NumericUpDown
    Friend WithEvents lblData2 As Label
    Friend WithEvents numData2 As NumericUpDown
    Friend WithEvents lblHex As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
End Class
