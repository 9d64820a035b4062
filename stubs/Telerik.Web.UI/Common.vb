' Stand-in for Telerik's controls (Telerik.Web.UI): the script manager, the code block and the
' skin resource look-up that bulkimport.aspx uses, written from the page's use.
Namespace Telerik.Web

    Public Class SkinRegistrar
        Public Shared Function GetWebResourceUrl(page As Page, type As Type, name As String) As String
            Return page.ClientScript.GetWebResourceUrl(type, name)
        End Function
    End Class

End Namespace

Namespace Telerik.Web.UI

    ''' <summary>ASP.NET's own ScriptManager under Telerik's name.</summary>
    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    ''' <summary>A plain container, so that the code blocks in it render.</summary>
    Public Class RadCodeBlock
        Inherits Control
    End Class

End Namespace
