Option Strict On
Option Explicit On


Partial Public Class AplicacionesBosetToFileDownload

    '''<summary>
    '''formBosetToFileDownload control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents formBosetToFileDownload As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
