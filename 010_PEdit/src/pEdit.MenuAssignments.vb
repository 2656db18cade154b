Option Explicit On 

#Region " Imports "

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.ToolBar

Imports System.Net.Sockets
Imports System.Web.HttpUtility

Imports SHDocVw


Imports ActiproSoftware.Shared
Imports ActiproSoftware.WinUICore
Imports ActiproSoftware.UIStudio
Imports ActiproSoftware.UIStudio.Dock
Imports ActiproSoftware.UIStudio.TabStrip

Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Addons
Imports ActiproSoftware.SyntaxEditor.Addons.Dynamic
Imports ActiproSoftware.SyntaxEditor.Addons.Pmac
'Note: the two dlls marked as copy local at edtFTPnet.dll and
'intl.dll FtpLib.dll

Imports EnhedFtp.FtpLib
Imports GPL.GPLCommInterface
Imports GPL.GPLCommConstants
Imports GPL.GPLDefines 'used for bit mask for plc status

#End Region

Partial Public Class pEdit
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ' required by Windows Form Designer



#Region "Project Menu Item Assignments"

#End Region


#Region "Web Menu Item Assignments"

#End Region

#End Region

End Class
