Option Strict Off
Option Explicit On
Imports System
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Partial Public Class frmMainDB
	Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

#End Region

End Class
