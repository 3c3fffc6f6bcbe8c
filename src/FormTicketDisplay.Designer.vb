Partial Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtImageBlue As System.Windows.Forms.TextBox
    Friend WithEvents txtImageGamma As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents tbImageTransparency As System.Windows.Forms.TrackBar
    Friend WithEvents btnImageShow As System.Windows.Forms.Button
    Friend WithEvents btnImageHide As System.Windows.Forms.Button
    Friend WithEvents Map As System.Windows.Forms.PictureBox
    Friend WithEvents btnGrids As System.Windows.Forms.Button
    Friend WithEvents btnStreet As System.Windows.Forms.Button
    Friend WithEvents btnStreets As System.Windows.Forms.Button
    Friend WithEvents btnPlace As System.Windows.Forms.Button
    Friend WithEvents btnCross As System.Windows.Forms.Button
    Friend WithEvents btnBullseye As System.Windows.Forms.Button
    Friend WithEvents btnNear As System.Windows.Forms.Button
    Friend WithEvents btnMove As System.Windows.Forms.Button
    Friend WithEvents btnPoint As System.Windows.Forms.Button
    Friend WithEvents btnDisplayLatLong As System.Windows.Forms.Button
    Friend WithEvents btnInterGet As System.Windows.Forms.Button
    Friend WithEvents btnCounty As System.Windows.Forms.Button
    Friend WithEvents btnAlt1 As System.Windows.Forms.Button
    Friend WithEvents btnAlt2 As System.Windows.Forms.Button
    Friend WithEvents btnAlt3 As System.Windows.Forms.Button
    Friend WithEvents btnAlt4 As System.Windows.Forms.Button
    Friend WithEvents btnAlt5 As System.Windows.Forms.Button
    Friend WithEvents BtnZoomIn As System.Windows.Forms.Button
    Friend WithEvents btnZoomOut As System.Windows.Forms.Button
    Friend WithEvents btnArea As System.Windows.Forms.Button
    Friend WithEvents btnGridZoom As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents btnDistance As System.Windows.Forms.Button
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnRefreshMap As System.Windows.Forms.Button
    Friend WithEvents btnPrintTicket As System.Windows.Forms.Button
    Friend WithEvents btnImageColorReset As System.Windows.Forms.Button
    Friend WithEvents PrintDocumentTicket As System.Drawing.Printing.PrintDocument
    Friend WithEvents CheckBoxShowTicketDetails As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage_RENREREL_Remarks As System.Windows.Forms.TabPage
    Friend WithEvents txtRemarksRENREREL As System.Windows.Forms.TextBox
    Friend WithEvents ListViewResponseTypes As System.Windows.Forms.ListView
    Friend WithEvents ListViewResponses As System.Windows.Forms.ListView
    Friend WithEvents CheckBoxShowMemberContacts As System.Windows.Forms.CheckBox
    Friend WithEvents btnSaveTicket As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents CheckBoxShowMemberDeliveries As System.Windows.Forms.CheckBox
    Friend WithEvents tabMembers As System.Windows.Forms.TabPage
    Friend WithEvents btnGetMembers As System.Windows.Forms.Button
    Friend WithEvents btnMemberClear As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label

End Class
