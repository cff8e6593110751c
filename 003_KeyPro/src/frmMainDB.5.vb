Option Explicit On 

Partial Public Class frmMainDB
    Inherits System.Windows.Forms.Form

End Class
