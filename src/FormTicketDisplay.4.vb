Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Imports System.Web
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Threading
Imports System.Drawing.Color
Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

End Class
