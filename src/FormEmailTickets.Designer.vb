Partial Class FormEmailTickets
Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents RadioButtonALL As System.Windows.Forms.RadioButton
	Friend WithEvents RadioButtonSELECTED As System.Windows.Forms.RadioButton
	Friend WithEvents ComboBoxEMAIL As System.Windows.Forms.ComboBox
    Friend WithEvents LinkLabelEditCache As System.Windows.Forms.LinkLabel

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.btnCancel = New System.Windows.Forms.Button
		Me.btnOK = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.RadioButtonALL = New System.Windows.Forms.RadioButton
		Me.RadioButtonSELECTED = New System.Windows.Forms.RadioButton
		Me.ComboBoxEMAIL = New System.Windows.Forms.ComboBox
		Me.LinkLabelEditCache = New System.Windows.Forms.LinkLabel
		Me.SuspendLayout()
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(360, 36)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(64, 24)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Text = "&Cancel"
		'
		'btnOK
		'
		Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnOK.Location = New System.Drawing.Point(360, 8)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(64, 24)
		Me.btnOK.TabIndex = 1
		Me.btnOK.Text = "&SEND"
		'
		'Label1
		'
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(16, 88)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(88, 20)
		Me.Label1.TabIndex = 6
		Me.Label1.Text = "E-Mail Address"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
		'
		'Label2
		'
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(16, 8)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(328, 16)
		Me.Label2.TabIndex = 3
		Me.Label2.Text = "Tickets to Deliver"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
		'
		'RadioButtonALL
		'
		Me.RadioButtonALL.Location = New System.Drawing.Point(32, 40)
		Me.RadioButtonALL.Name = "RadioButtonALL"
		Me.RadioButtonALL.Size = New System.Drawing.Size(184, 16)
		Me.RadioButtonALL.TabIndex = 4
		Me.RadioButtonALL.Text = "All Tickets"
		'
		'RadioButtonSELECTED
		'
		Me.RadioButtonSELECTED.Location = New System.Drawing.Point(32, 64)
		Me.RadioButtonSELECTED.Name = "RadioButtonSELECTED"
		Me.RadioButtonSELECTED.Size = New System.Drawing.Size(184, 16)
		Me.RadioButtonSELECTED.TabIndex = 5
		Me.RadioButtonSELECTED.Text = "Selected Tickets"
		'
		'ComboBoxEMAIL
		'
		Me.ComboBoxEMAIL.Location = New System.Drawing.Point(32, 120)
		Me.ComboBoxEMAIL.Name = "ComboBoxEMAIL"
		Me.ComboBoxEMAIL.Size = New System.Drawing.Size(304, 21)
		Me.ComboBoxEMAIL.TabIndex = 0
		'
		'LinkLabelEditCache
		'
		Me.LinkLabelEditCache.Location = New System.Drawing.Point(344, 122)
		Me.LinkLabelEditCache.Name = "LinkLabelEditCache"
		Me.LinkLabelEditCache.Size = New System.Drawing.Size(64, 16)
		Me.LinkLabelEditCache.TabIndex = 7
		Me.LinkLabelEditCache.TabStop = True
		Me.LinkLabelEditCache.Text = "EDIT LIST"
		'
		'FormEmailTickets
		'
		Me.AcceptButton = Me.btnOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(432, 152)
		Me.Controls.Add(Me.LinkLabelEditCache)
		Me.Controls.Add(Me.ComboBoxEMAIL)
		Me.Controls.Add(Me.RadioButtonSELECTED)
		Me.Controls.Add(Me.RadioButtonALL)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOK)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FormEmailTickets"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "E-Mail Tickets"
		Me.ResumeLayout(False)

	End Sub
End Class
