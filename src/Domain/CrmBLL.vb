Namespace Cylaza.Mediware.CAS.Domain

    Public Class CrmBLL

        Public Function GetCrmStatus() As DataTable
            Return GetTable("SELECT TSC_ID, TSC_STATUS FROM CRMSTATUS ORDER BY TSC_ID")
        End Function

        ''' <summary>The tickets of the agent (every ticket for an empty userCode), narrowed by the SQL filter that
        ''' follows the WHERE clause as given (it names CRMTICKETS' columns), newest first.</summary>
        Public Function GetTicketDetails(ByVal userCode As String, ByVal ticketNo As String, ByVal filter As String) As DataTable
            Return GetTable("SELECT CRMTICKETS.CT_SLNO, CRMTICKETS.TSD_DATE, CRMTICKETS.TSC_ID, CRMSTATUS.TSC_STATUS, CRMTICKETS.TSC_SUBJECT," &
                            " CRMGROUPS.GRC_DESC, CRMSUBGROUPS.SGC_DESC, CRMTKTTYPES.PFC_OPTION, CRMPRIORITY.CPC_PRIORITY," &
                            " CRMTICKETS.CTC_NAME, CRMTICKETS.CTC_GENDER, CRMTICKETS.CTN_YEARAGE, CRMTICKETS.CTN_MONTHAGE, CRMTICKETS.CTN_DAYAGE," &
                            " CRMTICKETS.CTC_MOBILE, CRMTICKETS.PT_NO, CRMTICKETS.CTC_AGENTUSCODE, CRMUSERS.US_NAME AS AGENTNAME" &
                            " FROM CRMTICKETS JOIN CRMSTATUS ON CRMSTATUS.TSC_ID = CRMTICKETS.TSC_ID" &
                            " LEFT JOIN CRMGROUPS ON CRMGROUPS.GRC_CODE = CRMTICKETS.GRC_CODE" &
                            " LEFT JOIN CRMSUBGROUPS ON CRMSUBGROUPS.SGC_CODE = CRMTICKETS.SGC_CODE" &
                            " LEFT JOIN CRMTKTTYPES ON CRMTKTTYPES.PFC_CODE = CRMTICKETS.PFC_CODE" &
                            " LEFT JOIN CRMPRIORITY ON CRMPRIORITY.CPC_CODE = CRMTICKETS.CPC_CODE" &
                            " LEFT JOIN CRMUSERS ON CRMUSERS.US_CODE = CRMTICKETS.CTC_AGENTUSCODE" &
                            " WHERE (@p0 = '' OR CRMTICKETS.CTC_AGENTUSCODE = @p0) " & filter &
                            " ORDER BY CRMTICKETS.TSD_DATE DESC", userCode)
        End Function

        ''' <summary>The IP number of the patient's current admission, "" when the patient is not admitted.</summary>
        Public Function GetIPPatient(ByVal ptNo As String) As String
            Dim dt As DataTable = GetTable("SELECT IP_NO FROM IPADMISSIONS WHERE PT_NO = @p0 AND DISCHARGE_DATE IS NULL", ptNo)
            Return If(dt.Rows.Count > 0, dt.Rows(0).Item("IP_NO").ToString(), "")
        End Function

        ''' <summary>The key of the patient's latest outpatient visit, "" when there is none.</summary>
        Public Function GetVisitKey(ByVal ptNo As String, ByVal visitDate As Object) As String
            Dim dt As DataTable = GetTable("SELECT VISIT_KEY FROM OPVISITS WHERE PT_NO = @p0 ORDER BY VISIT_DATE DESC LIMIT 1", ptNo)
            Return If(dt.Rows.Count > 0, dt.Rows(0).Item("VISIT_KEY").ToString(), "")
        End Function

    End Class

End Namespace
