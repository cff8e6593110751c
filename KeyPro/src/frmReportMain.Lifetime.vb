Option Strict Off
Option Explicit On 

Imports KeyWorksRO
Imports System.Web.Mail
Imports System.Security
Imports DAO = Microsoft.Office.Interop.Access.Dao
Imports Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports MSJRO      'for compact and repair

Partial Public Class frmReportMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' MyBase.New runs first, then this class's field initializers (such as oRptDBMgr), then
    ''' InitializeComponent. Controls are Nothing until InitializeComponent returns.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call; on the finalizer path
        ' disposing is False and other objects must not be touched.
        If disposing Then
            ' components stays Nothing when the designer added no non-visual components, so it is
            ' checked before use.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed on both paths, after this form's own components.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

#End Region

#Region " Form Variables Declaration "

    ''' <summary>
    ''' Declared WithEvents so this form can handle events raised by the viewer it opens.
    ''' </summary>
    Private WithEvents frmRptScreen As frmReportViewer ' the report viewer

#End Region

    ''' <summary>
    ''' One database manager per form instance, created before InitializeComponent runs.
    ''' </summary>
    Private oRptDBMgr As New KW_DB_Mgr()

End Class
