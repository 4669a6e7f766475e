Public Class FlightCompanymaster
    Inherits System.Web.UI.UserControl
End Class
