Imports ActiproSoftware.SyntaxEditor
Imports XDoc.Utilities
Imports Infragistics.Win.UltraWinListBar
Imports Infragistics.Win
Imports XDoc.Utilities.Process
Imports XDoc.Utilities.GUI
Imports XDoc.Utilities.Parsing
Imports XDoc.Utilities.Schema
Imports StickyNotes
Imports XDoc.Utilities.Security
Imports XDoc.Utilities.DebugMode
Imports XDocDispositions

Namespace AldaZo
    Partial Class EDIParser
        Inherits System.Windows.Forms.Form

        Friend WithEvents btnHelp5 As System.Windows.Forms.Label
        Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
        Friend WithEvents tpRawTextOutput As System.Windows.Forms.TabPage
        Friend WithEvents tpFormattedTextOutput As System.Windows.Forms.TabPage
        Friend WithEvents grdTextOutput As System.Windows.Forms.DataGrid
        Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
        Friend WithEvents cmnuMoveUp As System.Windows.Forms.MenuItem
        Friend WithEvents cmnuMoveDown As System.Windows.Forms.MenuItem
        Friend WithEvents Label4 As System.Windows.Forms.Label

    End Class
End Namespace
