Namespace AldaZo
Partial Class CreateTableWizard
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblOtherConnectStringParams As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents ddFavs As ScrewTurn.DropDownPanel
    Friend WithEvents Dbf As DBFavoritesBookshelf.DBFavorites
    Friend WithEvents lblDBType As System.Windows.Forms.Label
End Class
End Namespace
