Partial Class Form1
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
    Friend WithEvents Label_SEP_3 As System.Windows.Forms.Label
    Friend WithEvents btnEmailTickets As System.Windows.Forms.Button
    Friend WithEvents btnCopyToClipboard As System.Windows.Forms.Button
	Friend WithEvents Panel_TOP As System.Windows.Forms.Panel
	Friend WithEvents Panel_BOTTOM As System.Windows.Forms.Panel
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
	Friend WithEvents ListViewTickets As System.Windows.Forms.ListView
	Friend WithEvents btnNewSearch As System.Windows.Forms.Button
	Friend WithEvents Label_SEP_2 As System.Windows.Forms.Label
	Friend WithEvents btnTicketDetails As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents LabelDataSource As System.Windows.Forms.Label
	Friend WithEvents btnPrint As System.Windows.Forms.Button
	Friend WithEvents btnDataSource As System.Windows.Forms.Button
	Friend WithEvents PrintDocumentTicketList As System.Drawing.Printing.PrintDocument
    Friend WithEvents Label_SearchDescription As System.Windows.Forms.Label
    Friend WithEvents Label_TicketCount As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.Panel_TOP = New System.Windows.Forms.Panel
        Me.btnEmailTickets = New System.Windows.Forms.Button
        Me.Label_SEP_3 = New System.Windows.Forms.Label
        Me.btnCopyToClipboard = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label_SEP_2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.LabelDataSource = New System.Windows.Forms.Label
        Me.btnDataSource = New System.Windows.Forms.Button
        Me.Label_TicketCount = New System.Windows.Forms.Label
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnTicketDetails = New System.Windows.Forms.Button
        Me.btnNewSearch = New System.Windows.Forms.Button
        Me.Panel_BOTTOM = New System.Windows.Forms.Panel
        Me.Label_SearchDescription = New System.Windows.Forms.Label
        Me.ListViewTickets = New System.Windows.Forms.ListView
        Me.PrintDocumentTicketList = New System.Drawing.Printing.PrintDocument
        Me.Panel_TOP.SuspendLayout()
        Me.Panel_BOTTOM.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_TOP
        '
        Me.Panel_TOP.BackColor = System.Drawing.Color.White
        Me.Panel_TOP.Controls.Add(Me.btnEmailTickets)
        Me.Panel_TOP.Controls.Add(Me.Label_SEP_3)
        Me.Panel_TOP.Controls.Add(Me.btnCopyToClipboard)
        Me.Panel_TOP.Controls.Add(Me.PictureBox1)
        Me.Panel_TOP.Controls.Add(Me.Label_SEP_2)
        Me.Panel_TOP.Controls.Add(Me.Label1)
        Me.Panel_TOP.Controls.Add(Me.LabelDataSource)
        Me.Panel_TOP.Controls.Add(Me.btnDataSource)
        Me.Panel_TOP.Controls.Add(Me.Label_TicketCount)
        Me.Panel_TOP.Controls.Add(Me.btnPrint)
        Me.Panel_TOP.Controls.Add(Me.btnTicketDetails)
        Me.Panel_TOP.Controls.Add(Me.btnNewSearch)
        Me.Panel_TOP.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_TOP.Location = New System.Drawing.Point(0, 0)
        Me.Panel_TOP.Name = "Panel_TOP"
        Me.Panel_TOP.Size = New System.Drawing.Size(736, 56)
        Me.Panel_TOP.TabIndex = 0
        '
        'btnEmailTickets
        '
        Me.btnEmailTickets.BackColor = System.Drawing.SystemColors.Control
        Me.btnEmailTickets.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEmailTickets.Location = New System.Drawing.Point(468, 16)
        Me.btnEmailTickets.Name = "btnEmailTickets"
        Me.btnEmailTickets.Size = New System.Drawing.Size(56, 24)
        Me.btnEmailTickets.TabIndex = 49
        Me.btnEmailTickets.Text = "&EMAIL"
        '
        'Label_SEP_3
        '
        Me.Label_SEP_3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label_SEP_3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_SEP_3.Location = New System.Drawing.Point(400, 16)
        Me.Label_SEP_3.Name = "Label_SEP_3"
        Me.Label_SEP_3.Size = New System.Drawing.Size(3, 24)
        Me.Label_SEP_3.TabIndex = 48
        '
        'btnCopyToClipboard
        '
        Me.btnCopyToClipboard.BackColor = System.Drawing.SystemColors.Control
        Me.btnCopyToClipboard.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCopyToClipboard.Location = New System.Drawing.Point(408, 16)
        Me.btnCopyToClipboard.Name = "btnCopyToClipboard"
        Me.btnCopyToClipboard.Size = New System.Drawing.Size(56, 24)
        Me.btnCopyToClipboard.TabIndex = 47
        Me.btnCopyToClipboard.Text = "&COPY"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 7)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(43, 42)
        Me.PictureBox1.TabIndex = 46
        Me.PictureBox1.TabStop = False
        '
        'Label_SEP_2
        '
        Me.Label_SEP_2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label_SEP_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_SEP_2.Location = New System.Drawing.Point(312, 16)
        Me.Label_SEP_2.Name = "Label_SEP_2"
        Me.Label_SEP_2.Size = New System.Drawing.Size(3, 24)
        Me.Label_SEP_2.TabIndex = 24
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(144, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(3, 24)
        Me.Label1.TabIndex = 23
        '
        'LabelDataSource
        '
        Me.LabelDataSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelDataSource.BackColor = System.Drawing.Color.White
        Me.LabelDataSource.Location = New System.Drawing.Point(528, 4)
        Me.LabelDataSource.Name = "LabelDataSource"
        Me.LabelDataSource.Size = New System.Drawing.Size(200, 28)
        Me.LabelDataSource.TabIndex = 21
        Me.LabelDataSource.Text = "< Data Source Description >"
        Me.LabelDataSource.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnDataSource
        '
        Me.btnDataSource.BackColor = System.Drawing.SystemColors.Control
        Me.btnDataSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDataSource.Location = New System.Drawing.Point(320, 8)
        Me.btnDataSource.Name = "btnDataSource"
        Me.btnDataSource.Size = New System.Drawing.Size(72, 40)
        Me.btnDataSource.TabIndex = 20
        Me.btnDataSource.Text = "&DATA SOURCE"
        '
        'Label_TicketCount
        '
        Me.Label_TicketCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_TicketCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_TicketCount.Location = New System.Drawing.Point(600, 34)
        Me.Label_TicketCount.Name = "Label_TicketCount"
        Me.Label_TicketCount.Size = New System.Drawing.Size(128, 16)
        Me.Label_TicketCount.TabIndex = 3
        Me.Label_TicketCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnPrint
        '
        Me.btnPrint.BackColor = System.Drawing.SystemColors.Control
        Me.btnPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrint.Location = New System.Drawing.Point(240, 16)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(64, 24)
        Me.btnPrint.TabIndex = 2
        Me.btnPrint.Text = "&PRINT"
        '
        'btnTicketDetails
        '
        Me.btnTicketDetails.BackColor = System.Drawing.SystemColors.Control
        Me.btnTicketDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTicketDetails.Location = New System.Drawing.Point(152, 16)
        Me.btnTicketDetails.Name = "btnTicketDetails"
        Me.btnTicketDetails.Size = New System.Drawing.Size(80, 24)
        Me.btnTicketDetails.TabIndex = 1
        Me.btnTicketDetails.Text = "&DETAILS"
        '
        'btnNewSearch
        '
        Me.btnNewSearch.BackColor = System.Drawing.SystemColors.Control
        Me.btnNewSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewSearch.Location = New System.Drawing.Point(64, 8)
        Me.btnNewSearch.Name = "btnNewSearch"
        Me.btnNewSearch.Size = New System.Drawing.Size(72, 40)
        Me.btnNewSearch.TabIndex = 0
        Me.btnNewSearch.Text = "&SEARCH"
        '
        'Panel_BOTTOM
        '
        Me.Panel_BOTTOM.Controls.Add(Me.Label_SearchDescription)
        Me.Panel_BOTTOM.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_BOTTOM.Location = New System.Drawing.Point(0, 478)
        Me.Panel_BOTTOM.Name = "Panel_BOTTOM"
        Me.Panel_BOTTOM.Size = New System.Drawing.Size(736, 32)
        Me.Panel_BOTTOM.TabIndex = 1
        '
        'Label_SearchDescription
        '
        Me.Label_SearchDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label_SearchDescription.Location = New System.Drawing.Point(0, 0)
        Me.Label_SearchDescription.Name = "Label_SearchDescription"
        Me.Label_SearchDescription.Size = New System.Drawing.Size(736, 32)
        Me.Label_SearchDescription.TabIndex = 0
        '
        'ListViewTickets
        '
        Me.ListViewTickets.AllowColumnReorder = True
        Me.ListViewTickets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewTickets.FullRowSelect = True
        Me.ListViewTickets.GridLines = True
        Me.ListViewTickets.HideSelection = False
        Me.ListViewTickets.Location = New System.Drawing.Point(0, 56)
        Me.ListViewTickets.Name = "ListViewTickets"
        Me.ListViewTickets.Size = New System.Drawing.Size(736, 422)
        Me.ListViewTickets.TabIndex = 2
        Me.ListViewTickets.View = System.Windows.Forms.View.Details
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(736, 510)
        Me.Controls.Add(Me.ListViewTickets)
        Me.Controls.Add(Me.Panel_BOTTOM)
        Me.Controls.Add(Me.Panel_TOP)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(744, 544)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ticket Search"
        Me.Panel_TOP.ResumeLayout(False)
        Me.Panel_BOTTOM.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
