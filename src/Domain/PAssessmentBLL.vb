Namespace Cylaza.Mediware.CAS.Domain

    Public Class PAssessmentBLL

        ' "Y" when the hospital's cancel remark is picked from the reason master, else "N".
        Public Function GetRemarkPram(ByVal HoCode As Object) As String
            Dim dt As DataTable = GetTable("SELECT remark_param FROM hospital_setting WHERE ho_code = @p0", HoCode)
            If dt.Rows.Count > 0 AndAlso CStr(dt.Rows(0)("remark_param")) = "Y" Then Return "Y"
            Return "N"
        End Function

        ' True only when an assessment of this hospital that was not yet cancelled is now cancelled.
        Public Function CancelAssessment(ByVal AssessNo As String, ByVal Remark As String, ByVal HoCode As Object) As Boolean
            Return Execute("UPDATE assessment SET cancelled = TRUE, cancel_remark = @p1, cancelled_at = now() " &
                           "WHERE assess_no = @p0 AND ho_code = @p2 AND NOT cancelled", AssessNo, Remark, HoCode) > 0
        End Function

    End Class

End Namespace
