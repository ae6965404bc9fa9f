''' <summary>
''' Gives each session the hospital and the store the page shows (an empty store counter: all stores).
''' </summary>
Public Class Global_asax
    Inherits System.Web.HttpApplication

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        Session("HoCode") = ConfigurationManager.AppSettings("HoCode")
        Session("StoreCounter") = ConfigurationManager.AppSettings("StoreCounter")
    End Sub
End Class
