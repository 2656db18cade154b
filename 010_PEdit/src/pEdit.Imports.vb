Imports System.Web.HttpUtility
Imports System.Resources
Imports System.Security.Cryptography

Imports System.Net.Sockets

Imports ActiproSoftware.DockableWindow
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.TabStripPanel

Imports SHDocVw

Imports PEdit.TCP
Imports PEdit.pXML

Partial Public Class pEdit
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

End Class
