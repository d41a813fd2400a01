#Region " Imports  "

Imports System
Imports ActiproSoftware.Shared
Imports ActiproSoftware.SyntaxEditor
Imports CRReplicator

Imports PelreTo


#End Region


Namespace AldaZo

    Partial Public Class EDIParser
        Inherits System.Windows.Forms.Form

#Region " Meta Start   "

#Region " Variables   "

#End Region

#Region " Windows Form Designer generated code "

#End Region

#End Region

    End Class

End Namespace
