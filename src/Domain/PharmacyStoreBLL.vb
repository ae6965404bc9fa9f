Namespace Cylaza.Mediware.CAS.Domain

    Public Class PharmacyStoreBLL
        ''' <summary>
        ''' Stock rows of hospital hoCode (of store storeCounter alone, where it is not empty), by expiry
        ''' date: "Expired" before dtDate, "Expiry" from dtDate through dtDate plus the days, any other
        ''' type up to dtDate plus the days, and those with no expiry date.
        ''' </summary>
        Public Function GetExpiryItem(ByVal days As String, ByVal type As String, ByVal hoCode As String, ByVal storeCounter As String, ByVal dtDate As Date) As DataTable
            Dim sql As String = "SELECT MCC_ALIAS, ITC_DESC, MFC_DESC, MCC_BATCHRQD, ITC_BATCHNO, ITD_EXPDATE, ITN_QTY, ITC_PURTYPE, ITN_PRATE, ITN_QTY * ITN_PRATE AS AMOUNT, PSC_DESC" &
                " FROM ITEM JOIN MEDICINECATEGORY ON MCC_CODE = ITC_MCCCODE JOIN MANUFACTURER ON MFC_CODE = ITC_MFCCODE JOIN PHARMACYSTORE ON PSC_CODE = ITC_PSCCODE" &
                " WHERE PSC_HOCODE = @hoCode"
            If storeCounter <> "" Then sql &= " AND PSC_CODE = @storeCounter"
            Select Case type
                Case "Expired" : sql &= " AND ITD_EXPDATE < @date"
                Case "Expiry" : sql &= " AND ITD_EXPDATE BETWEEN @date AND @toDate"
                Case Else : sql &= " AND (ITD_EXPDATE <= @toDate OR ITD_EXPDATE IS NULL)"
            End Select
            Dim dt As New DataTable
            Using da As New NpgsqlDataAdapter(sql & " ORDER BY ITD_EXPDATE", ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
                da.SelectCommand.Parameters.AddWithValue("hoCode", hoCode)
                da.SelectCommand.Parameters.AddWithValue("storeCounter", storeCounter)
                da.SelectCommand.Parameters.AddWithValue("date", NpgsqlDbType.Date, dtDate)
                da.SelectCommand.Parameters.AddWithValue("toDate", NpgsqlDbType.Date, dtDate.AddDays(CInt(days)))
                da.Fill(dt)
            End Using
            Return dt
        End Function
    End Class

End Namespace
