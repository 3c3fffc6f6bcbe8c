Partial Public Class FormPrintTicket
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

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents CheckBox_Ticket As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_TicketDetails As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Map As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxComments As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_MemberContacts As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_MemberDeliveries As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.CheckBox_Ticket = New System.Windows.Forms.CheckBox
        Me.CheckBox_TicketDetails = New System.Windows.Forms.CheckBox
        Me.CheckBox_Map = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.CheckBoxComments = New System.Windows.Forms.CheckBox
        Me.CheckBox_MemberContacts = New System.Windows.Forms.CheckBox
        Me.CheckBox_MemberDeliveries = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(248, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(64, 24)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(248, 40)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 24)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        '
        'CheckBox_Ticket
        '
        Me.CheckBox_Ticket.Checked = True
        Me.CheckBox_Ticket.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Ticket.Location = New System.Drawing.Point(24, 40)
        Me.CheckBox_Ticket.Name = "CheckBox_Ticket"
        Me.CheckBox_Ticket.Size = New System.Drawing.Size(200, 24)
        Me.CheckBox_Ticket.TabIndex = 1
        Me.CheckBox_Ticket.Text = "Print Ticket"
        '
        'CheckBox_TicketDetails
        '
        Me.CheckBox_TicketDetails.Location = New System.Drawing.Point(40, 64)
        Me.CheckBox_TicketDetails.Name = "CheckBox_TicketDetails"
        Me.CheckBox_TicketDetails.Size = New System.Drawing.Size(112, 24)
        Me.CheckBox_TicketDetails.TabIndex = 2
        Me.CheckBox_TicketDetails.Text = "Include Details"
        '
        'CheckBox_Map
        '
        Me.CheckBox_Map.Location = New System.Drawing.Point(24, 112)
        Me.CheckBox_Map.Name = "CheckBox_Map"
        Me.CheckBox_Map.Size = New System.Drawing.Size(200, 24)
        Me.CheckBox_Map.TabIndex = 4
        Me.CheckBox_Map.Text = "Print Map"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(208, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Please select printing options."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBoxComments
        '
        Me.CheckBoxComments.Location = New System.Drawing.Point(176, 64)
        Me.CheckBoxComments.Name = "CheckBoxComments"
        Me.CheckBoxComments.Size = New System.Drawing.Size(88, 24)
        Me.CheckBoxComments.TabIndex = 3
        Me.CheckBoxComments.Text = "Comments"
        '
        'CheckBox_MemberContacts
        '
        Me.CheckBox_MemberContacts.Location = New System.Drawing.Point(176, 88)
        Me.CheckBox_MemberContacts.Name = "CheckBox_MemberContacts"
        Me.CheckBox_MemberContacts.Size = New System.Drawing.Size(128, 24)
        Me.CheckBox_MemberContacts.TabIndex = 7
        Me.CheckBox_MemberContacts.Text = "Member Contacts"
        '
        'CheckBox_MemberDeliveries
        '
        Me.CheckBox_MemberDeliveries.Location = New System.Drawing.Point(40, 88)
        Me.CheckBox_MemberDeliveries.Name = "CheckBox_MemberDeliveries"
        Me.CheckBox_MemberDeliveries.Size = New System.Drawing.Size(128, 24)
        Me.CheckBox_MemberDeliveries.TabIndex = 8
        Me.CheckBox_MemberDeliveries.Text = "Member Deliveries"
        '
        'FormPrintTicket
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(322, 160)
        Me.ControlBox = False
        Me.Controls.Add(Me.CheckBox_MemberDeliveries)
        Me.Controls.Add(Me.CheckBox_MemberContacts)
        Me.Controls.Add(Me.CheckBoxComments)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBox_Map)
        Me.Controls.Add(Me.CheckBox_TicketDetails)
        Me.Controls.Add(Me.CheckBox_Ticket)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPrintTicket"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Print Ticket"
        Me.ResumeLayout(False)

    End Sub

End Class
