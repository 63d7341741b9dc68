' Stand-in for the three Telerik UI for ASP.NET AJAX controls that the page uses; no registry here
' serves that library. Only what the page calls: RadAjaxPanel's partial (AJAX) updates are not
' rebuilt, so a postback from inside it is a full postback.
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>Renders its parsed children as they are.</summary>
Public Class RadCodeBlock
    Inherits Control
End Class

Public Class RadScriptManager
    Inherits ScriptManager
End Class

''' <summary>Renders a div with its ID, style and CSS class around its children.</summary>
Public Class RadAjaxPanel
    Inherits WebControl

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub
End Class
