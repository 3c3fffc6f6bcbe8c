<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDataSource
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
    Friend WithEvents txtFilename As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents RadioButton_LANLETRA As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_MDB As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_LTS As System.Windows.Forms.RadioButton
    Friend WithEvents txtAccountLTS As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtPasswordLTS As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormDataSource))
        Me.RadioButton_LANLETRA = New System.Windows.Forms.RadioButton
        Me.RadioButton_MDB = New System.Windows.Forms.RadioButton
        Me.txtFilename = New System.Windows.Forms.TextBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.RadioButton_LTS = New System.Windows.Forms.RadioButton
        Me.txtAccountLTS = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtPasswordLTS = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'RadioButton_LANLETRA
        '
        Me.RadioButton_LANLETRA.Location = New System.Drawing.Point(32, 72)
        Me.RadioButton_LANLETRA.Name = "RadioButton_LANLETRA"
        Me.RadioButton_LANLETRA.Size = New System.Drawing.Size(320, 24)
        Me.RadioButton_LANLETRA.TabIndex = 0
        Me.RadioButton_LANLETRA.Text = "Active Server"
        '
        'RadioButton_MDB
        '
        Me.RadioButton_MDB.Location = New System.Drawing.Point(32, 192)
        Me.RadioButton_MDB.Name = "RadioButton_MDB"
        Me.RadioButton_MDB.Size = New System.Drawing.Size(264, 24)
        Me.RadioButton_MDB.TabIndex = 2
        Me.RadioButton_MDB.Text = "Archive Database File"
        '
        'txtFilename
        '
        Me.txtFilename.Location = New System.Drawing.Point(48, 216)
        Me.txtFilename.Name = "txtFilename"
        Me.txtFilename.Size = New System.Drawing.Size(352, 20)
        Me.txtFilename.TabIndex = 3
        Me.txtFilename.Text = ""
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(352, 40)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 24)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(352, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(64, 24)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "&OK"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(320, 240)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(80, 24)
        Me.btnBrowse.TabIndex = 4
        Me.btnBrowse.Text = "&Browse ..."
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(72, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(264, 32)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Select the data source for ticket searches."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RadioButton_LTS
        '
        Me.RadioButton_LTS.Location = New System.Drawing.Point(32, 104)
        Me.RadioButton_LTS.Name = "RadioButton_LTS"
        Me.RadioButton_LTS.Size = New System.Drawing.Size(320, 24)
        Me.RadioButton_LTS.TabIndex = 1
        Me.RadioButton_LTS.Text = "Long-Term Storage Server"
        '
        'txtAccountLTS
        '
        Me.txtAccountLTS.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtAccountLTS.Location = New System.Drawing.Point(120, 136)
        Me.txtAccountLTS.Name = "txtAccountLTS"
        Me.txtAccountLTS.Size = New System.Drawing.Size(92, 20)
        Me.txtAccountLTS.TabIndex = 8
        Me.txtAccountLTS.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(40, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 20)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Account"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 160)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 20)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Password"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPasswordLTS
        '
        Me.txtPasswordLTS.Location = New System.Drawing.Point(120, 160)
        Me.txtPasswordLTS.Name = "txtPasswordLTS"
        Me.txtPasswordLTS.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPasswordLTS.Size = New System.Drawing.Size(92, 20)
        Me.txtPasswordLTS.TabIndex = 10
        Me.txtPasswordLTS.Text = ""
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(16, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 12
        Me.PictureBox1.TabStop = False
        '
        'FormDataSource
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(424, 272)
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtPasswordLTS)
        Me.Controls.Add(Me.txtAccountLTS)
        Me.Controls.Add(Me.txtFilename)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.RadioButton_LTS)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.RadioButton_MDB)
        Me.Controls.Add(Me.RadioButton_LANLETRA)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormDataSource"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Data Source"
        Me.ResumeLayout(False)

    End Sub

End Class
