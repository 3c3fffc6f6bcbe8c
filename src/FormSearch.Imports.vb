Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic

Partial Public Class FormSearch
    Inherits System.Windows.Forms.Form

End Class
