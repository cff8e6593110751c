' Sets up the main form's events, the empty in-memory tables, logger and refresh flag, and its
' construction and disposal; with Option Strict Off, late-bound calls compile here.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports KeyControl
Imports Microsoft.Office.Interop
Imports MWSched
Imports System.IO
Imports OutLook = Microsoft.Office.Interop.Outlook
Imports System.Collections.Generic

Partial Public Class frmMainDB
    Inherits System.Windows.Forms.Form

    Public Event Done As DoneEventHandler
    Public Event ReqKWFunctStart As ReqKWFunctStartEventHandler

    ''' <summary>
    ''' These tables are created empty by field initializers, which VB runs right after MyBase.New
    ''' and before InitializeComponent.
    ''' </summary>
    Dim UserTable As DataTable = New DataTable
    Dim KeyTable As DataTable = New DataTable
    Dim GrpTable As DataTable = New DataTable
    Dim TZTable As DataTable = New DataTable
    Dim TDTable As DataTable = New DataTable
    Dim oLogger As New Logger ' log file object.
    Dim RefreshFlag As Boolean = False

#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Designer components are released only on an explicit Dispose, not from the finalizer;
        ' the base class is always disposed.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

#End Region
End Class
