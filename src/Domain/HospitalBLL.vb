Namespace Cylaza.Mediware.CAS.Domain

    Public Class HospitalDto
        ''' <summary>Decimal places for quantity, rate and amount.</summary>
        Public Property HospitalDecimal As Integer
    End Class

    Public Class HospitalBLL
        Public Function Retrieve(ByVal Crit As Core.Criteria) As List(Of HospitalDto)
            Dim dt As New DataTable
            ' Reads the decimal setting of every hospital, ordered by HOC_CODE, so list positions
            ' follow code order.
            Using da As New NpgsqlDataAdapter("SELECT HON_DECIMAL FROM HOSPITAL ORDER BY HOC_CODE", ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
                da.Fill(dt)
            End Using
            ' Builds one DTO per row in the same order, so an empty table gives an empty list;
            ' each value goes through Visual Basic's implicit conversion to Integer.
            Return dt.Rows.Cast(Of DataRow).Select(Function(row) New HospitalDto With {.HospitalDecimal = row("HON_DECIMAL")}).ToList
        End Function
    End Class

End Namespace
