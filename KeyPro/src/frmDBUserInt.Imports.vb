Option Strict Off
Option Explicit On 
Imports KeyPro.KEYPROSITE
Imports ADODB
Imports System.Data.SqlClient

Partial Public Class frmDBUserInt
	Inherits System.Windows.Forms.Form
End Class
