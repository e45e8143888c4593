#Region " Imports "

Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Win32

Imports Act.UI
Imports Act.UI.Core
Imports Act.Shared
Imports Act.Shared.Collections

Imports DalraRel.SybeVel6.Plugin.MenuItems

#End Region

Namespace ActPlus

    Partial Public Class ActPlusClass

#Region " MenuItem Events "


#Region " MenuItems CompanyHistory "


#End Region


#End Region ' MenuItem Events

    End Class

End Namespace
