Option Explicit On 
Option Strict On

Partial Class FormCopyClipboard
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
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents RadioButtonExcel As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonText As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxColumnHeaders As CheckBox
    Friend WithEvents CheckBoxSelectionOnly As CheckBox
    Friend WithEvents Label_STA As Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.RadioButtonExcel = New System.Windows.Forms.RadioButton()
        Me.RadioButtonText = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBoxColumnHeaders = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSelectionOnly = New System.Windows.Forms.CheckBox()
        Me.Label_STA = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(336, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(64, 24)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(336, 36)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 24)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        '
        'RadioButtonExcel
        '
        Me.RadioButtonExcel.Location = New System.Drawing.Point(24, 56)
        Me.RadioButtonExcel.Name = "RadioButtonExcel"
        Me.RadioButtonExcel.Size = New System.Drawing.Size(296, 16)
        Me.RadioButtonExcel.TabIndex = 2
        Me.RadioButtonExcel.Text = "Compatible with Pasting into Excel Spreadsheet"
        '
        'RadioButtonText
        '
        Me.RadioButtonText.Checked = True
        Me.RadioButtonText.Location = New System.Drawing.Point(24, 32)
        Me.RadioButtonText.Name = "RadioButtonText"
        Me.RadioButtonText.Size = New System.Drawing.Size(296, 16)
        Me.RadioButtonText.TabIndex = 0
        Me.RadioButtonText.TabStop = True
        Me.RadioButtonText.Text = "Plain Text"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 24)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Text Format"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'CheckBoxColumnHeaders
        '
        Me.CheckBoxColumnHeaders.Checked = True
        Me.CheckBoxColumnHeaders.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxColumnHeaders.Location = New System.Drawing.Point(24, 96)
        Me.CheckBoxColumnHeaders.Name = "CheckBoxColumnHeaders"
        Me.CheckBoxColumnHeaders.Size = New System.Drawing.Size(296, 16)
        Me.CheckBoxColumnHeaders.TabIndex = 3
        Me.CheckBoxColumnHeaders.Text = "Include Column Headers"
        '
        'CheckBoxSelectionOnly
        '
        Me.CheckBoxSelectionOnly.Location = New System.Drawing.Point(24, 120)
        Me.CheckBoxSelectionOnly.Name = "CheckBoxSelectionOnly"
        Me.CheckBoxSelectionOnly.Size = New System.Drawing.Size(296, 16)
        Me.CheckBoxSelectionOnly.TabIndex = 4
        Me.CheckBoxSelectionOnly.Text = "Copy Selected Item(s) Only"
        '
        'Label_STA
        '
        Me.Label_STA.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label_STA.Location = New System.Drawing.Point(352, 120)
        Me.Label_STA.Name = "Label_STA"
        Me.Label_STA.Size = New System.Drawing.Size(48, 16)
        Me.Label_STA.TabIndex = 8
        Me.Label_STA.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FormCopyClipboard
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(408, 142)
        Me.Controls.Add(Me.Label_STA)
        Me.Controls.Add(Me.CheckBoxSelectionOnly)
        Me.Controls.Add(Me.CheckBoxColumnHeaders)
        Me.Controls.Add(Me.RadioButtonText)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RadioButtonExcel)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormCopyClipboard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Copy to Clipboard"
        Me.ResumeLayout(False)

    End Sub

End Class
