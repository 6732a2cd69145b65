Partial Public Class PatientAssessment_PAssessmentHome

    '''<summary>
    '''txtCancelRemark control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCancelRemark As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''cmbRemark control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmbRemark As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''hidRemarkParam control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidRemarkParam As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
