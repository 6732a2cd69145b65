Namespace Cylaza.Mediware.CAS.Domain

    Public Class PharmacyStoreBLL

        ''' <summary>
        ''' Returns the cancel reasons of one type sorted by description, with the columns aliased
        ''' upper-case as RS_CODE and RSC_DESC.
        ''' </summary>
        Public Function GetCancelReasonMaster(ByVal ReasonType As String) As DataTable
            Return GetTable("SELECT rs_code AS ""RS_CODE"", rsc_desc AS ""RSC_DESC"" FROM cancel_reason " &
                            "WHERE rs_type = @p0 ORDER BY rsc_desc", ReasonType)
        End Function

    End Class

End Namespace
