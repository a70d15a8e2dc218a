Option Strict On
Option Explicit On


Partial Public Class Autoevaluacion

    '''<summary>
    '''frmRegistry control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmRegistry As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''guardar1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents guardar1 As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''divDetalle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divDetalle As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rec_AE_P1_1_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_1_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_1_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_1_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_1_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_1_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_1_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_1_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_2_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_2_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_2_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_2_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_2_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_2_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_2_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_2_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_3_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_3_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_3_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_3_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_3_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_3_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_3_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_3_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_4_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_4_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_4_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_4_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_4_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_4_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1_4_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_4_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rec_AE_P2_1_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_1_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_1_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_1_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_1_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_1_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_1_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_1_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_2_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_2_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_2_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_2_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_2_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_2_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_2_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_2_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_3_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_3_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_3_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_3_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_3_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_3_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_3_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_3_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_4_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_4_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_4_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_4_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_4_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_4_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2_4_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_4_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rec_AE_P3_1_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_1_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_1_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_1_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_1_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_1_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_1_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_1_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_2_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_2_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_2_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_2_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_2_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_2_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_2_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_2_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_3_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_3_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_3_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_3_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_3_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_3_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_3_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_3_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_4_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_4_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_4_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_4_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_4_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_4_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3_4_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_4_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rec_AE_P4_1_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_1_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_1_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_1_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_1_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_1_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_1_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_1_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_2_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_2_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_2_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_2_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_2_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_2_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_2_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_2_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_3_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_3_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_3_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_3_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_3_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_3_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_3_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_3_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_4_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_4_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_4_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_4_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_4_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_4_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4_4_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_4_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rec_AE_P5_1_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_1_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_1_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_1_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_1_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_1_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_1_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_1_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_2_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_2_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_2_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_2_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_2_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_2_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_2_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_2_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_3_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_3_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_3_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_3_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_3_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_3_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_3_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_3_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_4_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_4_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_4_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_4_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_4_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_4_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5_4_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_4_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rec_AE_P6_1_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_1_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_1_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_1_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_1_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_1_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_1_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_1_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_2_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_2_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_2_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_2_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_2_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_2_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_2_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_2_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_3_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_3_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_3_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_3_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_3_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_3_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_3_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_3_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_4_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_4_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_4_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_4_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_4_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_4_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6_4_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_4_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rec_AE_P7_1_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_1_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_1_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_1_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_1_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_1_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_1_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_1_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_2_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_2_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_2_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_2_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_2_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_2_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_2_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_2_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_3_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_3_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_3_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_3_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_3_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_3_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_3_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_3_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_4_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_4_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_4_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_4_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_4_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_4_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7_4_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_4_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rec_AE_P8_1_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_1_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_1_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_1_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_1_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_1_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_1_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_1_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_2_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_2_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_2_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_2_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_2_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_2_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_2_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_2_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_3_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_3_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_3_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_3_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_3_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_3_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_3_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_3_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_4_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_4_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_4_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_4_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_4_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_4_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8_4_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_4_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rec_AE_P9_1_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_1_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_1_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_1_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_1_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_1_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_1_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_1_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_2_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_2_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_2_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_2_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_2_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_2_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_2_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_2_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_3_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_3_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_3_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_3_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_3_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_3_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_3_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_3_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_4_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_4_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_4_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_4_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_4_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_4_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9_4_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_4_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P9 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rec_AE_P10_1_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_1_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_1_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_1_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_1_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_1_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_1_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_1_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_2_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_2_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_2_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_2_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_2_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_2_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_2_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_2_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_3_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_3_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_3_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_3_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_3_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_3_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_3_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_3_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_4_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_4_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_4_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_4_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_4_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_4_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10_4_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_4_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P10 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rec_AE_P11_1_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_1_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_1_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_1_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_1_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_1_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_1_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_1_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_2_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_2_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_2_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_2_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_2_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_2_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_2_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_2_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_3_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_3_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_3_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_3_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_3_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_3_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_3_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_3_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_4_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_4_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_4_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_4_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_4_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_4_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11_4_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_4_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P11 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rec_AE_P12_1_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_1_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_1_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_1_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_1_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_1_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_1_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_1_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_2_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_2_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_2_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_2_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_2_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_2_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_2_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_2_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_3_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_3_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_3_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_3_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_3_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_3_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_3_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_3_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_4_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_4_1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_4_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_4_2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_4_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_4_3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12_4_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_4_4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_P12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rec_AE_FUND_CONS_CONTEXT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_FUND_CONS_CONTEXT As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''radio_si control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents radio_si As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''radio_no control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents radio_no As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_AE_FUND_APORTE control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_FUND_APORTE As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''guardar2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents guardar2 As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''rec_ID_PERIODO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_ID_PERIODO As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_RUT_DOCENTE control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_RUT_DOCENTE As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_ID_EVALUACION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_ID_EVALUACION As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''boRegistryMode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents boRegistryMode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''ErrorMessage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''MyRowstamp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MyRowstamp As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_AE_P1_T control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P1_T As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_AE_P2_T control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P2_T As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_AE_P3_T control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P3_T As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_AE_P4_T control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P4_T As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_AE_P5_T control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P5_T As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_AE_P6_T control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P6_T As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_AE_P7_T control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P7_T As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_AE_P8_T control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P8_T As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_AE_P9_T control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P9_T As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_AE_P10_T control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P10_T As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_AE_P11_T control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P11_T As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_AE_P12_T control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_AE_P12_T As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''OpSN control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents OpSN As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''acceso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents acceso As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_NOMBRE_TABLA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_NOMBRE_TABLA As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_ID_TABLA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_ID_TABLA As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Cod_Nivel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Cod_Nivel As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''fechaAccceso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents fechaAccceso As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''datefinal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents datefinal As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
