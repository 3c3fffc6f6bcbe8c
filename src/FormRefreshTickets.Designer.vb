Option Explicit On 
Option Strict On

Partial Class FormRefreshTickets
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
    Friend WithEvents Label_Operation As System.Windows.Forms.Label

    Friend WithEvents Label2 As System.Windows.Forms.Label

    Friend WithEvents theProgressBar As System.Windows.Forms.ProgressBar

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label_Operation = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.theProgressBar = New System.Windows.Forms.ProgressBar
        Me.SuspendLayout()
        '
        'Label_Operation
        '
        Me.Label_Operation.BackColor = System.Drawing.Color.SteelBlue
        Me.Label_Operation.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label_Operation.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Operation.ForeColor = System.Drawing.Color.LemonChiffon
        Me.Label_Operation.Location = New System.Drawing.Point(0, 0)
        Me.Label_Operation.Name = "Label_Operation"
        Me.Label_Operation.Size = New System.Drawing.Size(322, 32)
        Me.Label_Operation.TabIndex = 14
        Me.Label_Operation.Text = "Loading Tickets into View"
        Me.Label_Operation.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(29, 87)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(264, 24)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "One Moment, Please ..."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'theProgressBar
        '
        Me.theProgressBar.Location = New System.Drawing.Point(21, 48)
        Me.theProgressBar.Name = "theProgressBar"
        Me.theProgressBar.Size = New System.Drawing.Size(280, 16)
        Me.theProgressBar.Step = 1
        Me.theProgressBar.TabIndex = 15
        '
        'FormRefreshTickets
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(322, 120)
        Me.ControlBox = False
        Me.Controls.Add(Me.theProgressBar)
        Me.Controls.Add(Me.Label_Operation)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FormRefreshTickets"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Loading Tickets"
        Me.ResumeLayout(False)

    End Sub

End Class
