Partial Class admin_remotesessions_installgateway 
    Inherits System.Web.UI.Page
     

End Class 
