Imports System.Data.OleDb
Imports System.globalization

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Threading
Imports System.Drawing.Color
Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

End Class
