' Plain carrier for one report print line, its line count, and flags telling which kind of report
' output it is; it has no behavior.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileSystem
Public Class RptDetailPrintPack
	Public RptDetailPrintLine As String
	Public RptDetailLineCoount As Integer
	Public RptDetailDetail As Boolean
	Public RptDetailHeader As Boolean
	Public RptRecordStart As Boolean
	Public RptSubHeader As Boolean
	Public RptSubHeaderLine As Boolean
	Public RptMainRecord As Boolean
End Class
