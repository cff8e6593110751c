Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports KeyControl.clsUserControl
Imports KeyControl.clsCustomer
Imports KeyControl.clsLocation
Imports KeyControl.clsKey
Imports KeyControl.clsUser
Imports KeyControl.clsHistory

Partial Public Class frmReportMain
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

#End Region

End Class
