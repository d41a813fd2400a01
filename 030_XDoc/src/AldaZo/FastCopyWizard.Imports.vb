#Region "Imports..."

Option Strict On
Option Explicit On
Imports VIS.Control
Imports VIS.Classes
Imports VIS.Common
Imports VIS.Gui.Wizard
Imports VIS.SmartClass
Imports XDoc.LanraTor.ClsLDSNUser
Imports VIS.Printing

#End Region

Namespace AldaZo
Partial Public Class FastCopyWizard
    Inherits System.Windows.Forms.Form

End Class
End Namespace
