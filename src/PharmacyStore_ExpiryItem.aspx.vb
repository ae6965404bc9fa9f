' Lists pharmacy stock that has expired or will expire within a number of days the user enters, as
' an HTML table with a summary panel. On first load it stores the hospital's decimal precision in
' a shared field and sets the date box to today. The Show click parses that date, fetches rows
' from the pharmacy store layer for the session's hospital and store, and builds all the markup in
' one StringBuilder. It then counts the rows whose ITD_EXPDATE falls on, before or after the
' selected date and puts the whole result into DivContent.
Imports System.Data.SqlClient
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza
Imports System.Web.Profile
Imports System.Text


Partial Class PharmacyStore_ExpiryItem
    Inherits System.Web.UI.Page

    Private PharmacyStoreBLL As New Cylaza.Mediware.CAS.Domain.PharmacyStoreBLL
    Private genfunc As New GenFunction
    ''' <summary>
    ''' Shared, so there is one value for the whole application rather than one per page or user;
    ''' each first load overwrites it, and until then it is 2. It sets the number of digits that
    ''' FormatNumber shows after it is converted to Int32.
    ''' </summary>
    Public Shared decimalCount As Decimal = 2
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim HoDto As HospitalDto
            Dim HoBLL As New HospitalBLL
            Dim Crit As New Criteria
            ' Takes the first hospital record returned for an empty Criteria;
            ' ElementAtOrDefault(0) gives Nothing when no record comes back.
            HoDto = HoBLL.Retrieve(Crit).ElementAtOrDefault(0)
            decimalCount = HoDto.HospitalDecimal
            ' Invariant culture keeps the separator as "/" whatever the server culture, so the
            ' text matches the dd/MM/yyyy pattern that the Show click parses.
            txtSelectedDate.Value = Date.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        End If
    End Sub

    Protected Sub btnShow_ServerClick(sender As Object, e As EventArgs) Handles btnShow.ServerClick
        ' The report is built only when the days box has text; an empty box leads to the
        ' client-side warning at the end of this method.
        If txtdays.Value <> "" Then
            Dim dtDate As New DateTime
            ' dtDate starts as DateTime.MinValue and is passed with the selected text and the same
            ' dd/MM/yyyy pattern that Page_Load writes.
            genfunc.ConvertToDate(txtSelectedDate.Value, dtDate, "dd/MM/yyyy")

            ' The days text goes to the business layer unconverted, and the hospital and store
            ' come from session values set elsewhere.
            Dim dt As DataTable = PharmacyStoreBLL.GetExpiryItem(txtdays.Value, ddltype.SelectedValue, Session("HoCode"), Session("StoreCounter"), dtDate)
            Dim sbdlData As New StringBuilder
            Dim slcount As Integer = 0
            sbdlData.AppendLine("<div id='DivDashBoardOP' class='LGShadow' >")
            ' The heading prints the server's current date, not the date chosen in the box.
            sbdlData.AppendLine("   <h1 style='display: flex'>Expired/Expiry item list of all stores for next " + Server.HtmlEncode(txtdays.Value) + "   days as on " + genfunc.GetDateString(Today, "dd/MM/yyyy") + "</h1>")
            sbdlData.AppendLine(" <div id='DivOutPatListPending' style='height:100%;width:auto;margin-top: 3px;padding-left: 4px;' >")
            sbdlData.AppendLine("<table width='100%' border='0' cellspacing='0' cellpadding='0' style='border-collapse: collapse;margin-top: 0px;' class='CommonTable dataTable' id='tblOpWaiting' >")
            sbdlData.AppendLine("<thead>")
            sbdlData.AppendLine("<tr>")
            sbdlData.AppendLine("<th style='width:3%;font-size:small;'>Sl#</th>")
            sbdlData.AppendLine("<th style='width:6%;font-size:small;'>Category</th>")
            sbdlData.AppendLine("<th style='width:34%;font-size:small;'>Item</th>")
            sbdlData.AppendLine("<th style='width:10%;font-size:small;'>Manufacturer </th>")
            sbdlData.AppendLine("<th style='width:8%;font-size:small;'>Batch#</th>")
            sbdlData.AppendLine("<th style='width:6%;font-size:small;'>Exp Date</th>")
            sbdlData.AppendLine("<th style='width:5%;text-align:right;padding-right:10px;font-size:small;'>Qty</th>")
            sbdlData.AppendLine("<th style='width:4%;font-size:small;'>Unit</th>")
            sbdlData.AppendLine("<th style='width:8%;text-align:right;font-size:small;'>Rate</th>")
            sbdlData.AppendLine("<th style='width:8%;text-align:right;padding-right:10px;font-size:small;'>Amount</th>")
            sbdlData.AppendLine("<th style='width:8%;font-size:small;'>Store</th>")
            sbdlData.AppendLine("</tr>")
            sbdlData.AppendLine("</thead>")
            sbdlData.AppendLine("<tbody >")
            slcount = 0
            If dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    slcount += 1
                    sbdlData.AppendLine("<tr>")
                    sbdlData.AppendLine("<td style='width:3%;'>" & slcount & "</td>")
                    sbdlData.AppendLine("<td style='width:6%;'>" & Server.HtmlEncode(Convert.ToString(row("MCC_ALIAS"))) & "</td>")
                    sbdlData.AppendLine("<td style='width:34%;max-width: 250px; text-overflow: ellipsis'>" & Server.HtmlEncode(Convert.ToString(row("ITC_DESC"))) & "</td>")
                    sbdlData.AppendLine("<td style='width:10%;'>" & Server.HtmlEncode(Convert.ToString(row("MFC_DESC"))) & " </td>")
                    ' The batch number is shown only when the category's MCC_BATCHRQD flag is "Y";
                    ' IIf evaluates both branches before choosing one.
                    sbdlData.AppendLine("<td style='width:8%;'>" & Server.HtmlEncode(Convert.ToString(IIf(row("MCC_BATCHRQD") = "Y", row("ITC_BATCHNO"), ""))) & "</td>")
                    ' The expiry date is shown only for batch-tracked categories and only when the
                    ' value is not DBNull, so a missing date leaves the cell empty.
                    sbdlData.AppendLine("<td style='width:6%;'>" & If(row("MCC_BATCHRQD") = "Y" AndAlso Not IsDBNull(row("ITD_EXPDATE")), genfunc.GetDateString(CDate(row("ITD_EXPDATE")), "dd/MM/yyyy"), "") & "</td>")
                    ' Quantities, rates and amounts all use the hospital precision; for example,
                    ' with decimalCount 3 a quantity of 12.5 is shown as 12.500.
                    sbdlData.AppendLine("<td style='width:5%;text-align:right;padding-right:10px;'>" & FormatNumber(row("ITN_QTY"), Convert.ToInt32(decimalCount)) & "</td>")
                    sbdlData.AppendLine("<td style='width:4%;'>" & Server.HtmlEncode(Convert.ToString(row("ITC_PURTYPE"))) & "</td>")
                    sbdlData.AppendLine("<td style='width:8%;text-align:right;'>" & FormatNumber(row("ITN_PRATE"), Convert.ToInt32(decimalCount)) & "</td>")
                    sbdlData.AppendLine("<td style='width:8%;text-align:right;padding-right:10px;'>" & FormatNumber(row("AMOUNT"), Convert.ToInt32(decimalCount)) & "</td>")
                    sbdlData.AppendLine("<td style='width:8%;'>" & Server.HtmlEncode(Convert.ToString(row("PSC_DESC"))) & "</td>")
                    sbdlData.AppendLine("</tr>")
                Next
            End If
            sbdlData.AppendLine("</tbody></table>")
            sbdlData.AppendLine("</div>")

            ' icount is reused for each of the three date-based counts and is reset to 0 before
            ' each one.
            Dim icount As Integer = 0
            sbdlData.AppendLine("         <div id='DivRightSummary' class='LGShadow'  style=''>                  ")
            sbdlData.AppendLine("           <div id='DivSummaryCap' style=''>                ")
            sbdlData.AppendLine("          <img id='imgSummExpand' src='../img/Hide.png' alt='' style='top: 246px; position: absolute; left: -3px;'>                ")
            sbdlData.AppendLine("           </div>                ")
            sbdlData.AppendLine(" 	<h1 style='margin-top: 0px;'>Summary Information</h1>             ")
            sbdlData.AppendLine("      <!-- Summary Values and Notes -->                               ")
            sbdlData.AppendLine("     <div class='SummaryMain' style='margin-top:20px;'>                                        ")
            If Not IsNothing(dt) Then
                If dt.Rows.Count > 0 Then

                    ' DataTable.Select parses this filter text with the selected date placed
                    ' inside quotes; rows whose expiry equals that date are counted as today's
                    ' expiries.
                    Dim expiryRows As DataRow() = dt.[Select]("ITD_EXPDATE='" & dtDate & "'")
                    icount = expiryRows.Length
                End If
            End If
            sbdlData.AppendLine("     	<div class='SummaryCount'>" & icount & "</div>")
            sbdlData.AppendLine("         <div class='SummaryNote'>Today's Expiry Medicine</div>          ")
            sbdlData.AppendLine("     </div>")

            icount = 0
            If Not IsNothing(dt) Then
                If dt.Rows.Count > 0 Then

                    ' Rows that expire before the selected date are counted as already expired.
                    Dim expiryRows As DataRow() = dt.[Select]("ITD_EXPDATE<'" & dtDate & "'")
                    icount = expiryRows.Length
                End If
            End If
            sbdlData.AppendLine("     <div class='SummaryMain'>                                        ")
            sbdlData.AppendLine("     	<div class='SummaryCount'>" & icount & "</div>")
            sbdlData.AppendLine("         <div class='SummaryNote'>Already Expired Medicine</div>        ")
            sbdlData.AppendLine("     </div>")

            icount = 0
            If Not IsNothing(dt) Then
                If dt.Rows.Count > 0 Then

                    ' Rows that expire after the selected date are counted as still available. A
                    ' row with a null ITD_EXPDATE matches none of the three comparisons, so the
                    ' three counts can add up to less than the total.
                    Dim expiryRows As DataRow() = dt.[Select]("ITD_EXPDATE>'" & dtDate & "'")
                    icount = expiryRows.Length
                End If
            End If
            sbdlData.AppendLine("     <div class='SummaryMain'>                                        ")
            sbdlData.AppendLine("     	<div class='SummaryCount'>" & icount & "</div>")
            sbdlData.AppendLine("         <div class='SummaryNote'>Available Medicine</div>        ")
            sbdlData.AppendLine("     </div>")
            sbdlData.AppendLine("     <div class='SummaryMain'>                                        ")
            ' The total counts every returned row, whatever its expiry date.
            sbdlData.AppendLine("     	<div class='SummaryCount'>" & dt.Rows.Count & "</div>")
            sbdlData.AppendLine("         <div class='SummaryNote'><b class='DocName'>Total Medicine</b></div>  ")
            sbdlData.AppendLine("     </div>")
            sbdlData.AppendLine(" </div> ")
            sbdlData.AppendLine("    </div>")
            ' Each click replaces the whole content of DivContent. Text from the database was
            ' HtmlEncoded when each cell was built.
            DivContent.InnerHtml = sbdlData.ToString


        Else
            ' Runs the page's ShowError script in the browser instead of building the report.
            genfunc.RunScript(Me, " ShowError('Warning', 'Please enter days');", False)
        End If

    End Sub


End Class
