Imports System.Data.OleDb
Imports System.globalization

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols


Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

End Class
