Namespace AldaZo
    ''' <summary>
    ''' The FTP connection of a PostgreSQL copy icon: the same settings as SimpleFTPInfo (server,
    ''' path, user, password, whether to FTP at all), under the name the icon stores it by.
    ''' </summary>
    <Serializable()> Public Class FTPConnection
        Inherits SimpleFTPInfo
    End Class
End Namespace
