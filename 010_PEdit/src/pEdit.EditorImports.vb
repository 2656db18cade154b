Imports System.Threading

Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.Products.SyntaxEditor
Imports ActiproSoftware.Products.DockableWindow
Imports ActiproSoftware.TabStripPanel
Imports ActiproSoftware.SyntaxEditor.Addons
Imports System.CodeDom
Imports ActiproSoftware.SyntaxEditor.Addons.Web
Partial Public Class pEdit
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

#End Region
End Class
