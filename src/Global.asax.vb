''' <summary>
''' The application class. Login reads the assembly version through GetType(Inicio), and hands
''' Application("hostname") to BOSession.Hostname as the library's connection string.
''' </summary>
Public Class Inicio
    Inherits System.Web.HttpApplication

    Protected Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        Application("hostname") = System.Configuration.ConfigurationManager.AppSettings("hostname")
    End Sub

End Class
