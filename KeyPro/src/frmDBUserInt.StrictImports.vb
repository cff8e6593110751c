#Region " Options & Imports "

Option Explicit On
Option Strict On
Imports System.Data.SqlClient

#End Region

Partial Public Class frmDBUserInt
    Inherits System.Windows.Forms.Form

#Region " Controls To Interface"

#End Region

End Class
