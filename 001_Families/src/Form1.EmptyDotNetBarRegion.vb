Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports TXTextControl
Imports TXTextControl.DocumentServer
Imports System.Drawing.Printing
Imports DevComponents.Editors
Imports DevComponents.Editors.DateTimeAdv
Imports DevComponents.DotNetBar.Schedule
Imports System.Security.Principal
Imports DevComponents.DotNetBar
Imports DevComponents.Schedule
Imports DevComponents.DotNetBar.WinCalendar
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " DotNetBar Code "

#End Region

End Class
