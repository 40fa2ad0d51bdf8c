' Stand-in for the Telerik.Web.UI control suite, which no registry serves here. Only the members
' the page calls; each control renders as the plain ASP.NET control it extends, so the page makes
' full postbacks instead of AJAX requests.
Namespace Telerik.Web.UI

    Public Class RadCodeBlock
        Inherits Control
    End Class

    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    Public Class RadAjaxManager
        Inherits WebControl
    End Class

    Public Class RadAjaxPanel
        Inherits Panel
    End Class

End Namespace
