Option Strict Off
Option Explicit On
Partial Friend Class frmTerminal
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
#End Region 
End Class
