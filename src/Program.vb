Public Module Program
    ''' <summary>
    ''' Opens the main window with the database and FTP parameters from App.config.
    ''' </summary>
    Sub Main()
        Dim settings = Configuration.ConfigurationManager.AppSettings
        Dim mainForm As New Form1 With {
            .DbConnString = settings("DbConnString"),
            .FtpHost = settings("FtpHost"),
            .FtpPort = CInt(settings("FtpPort")),
            .FtpUser = settings("FtpUser"),
            .FtpPwd = settings("FtpPwd")
        }
        Application.Run(mainForm)
    End Sub
End Module
