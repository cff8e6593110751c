''' <summary>
''' Asks the user to place a finger on the reader and shows the reader's prompts and results.
''' </summary>
Public Class frmPlaceFinger
    Inherits System.Windows.Forms.Form

End Class
