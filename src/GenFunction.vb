Namespace Cylaza

    Public Class GenFunction
        ''' <summary>Parses text, exactly in format, into dtDate.</summary>
        Public Sub ConvertToDate(ByVal text As String, ByRef dtDate As Date, ByVal format As String)
            dtDate = Date.ParseExact(text, format, CultureInfo.InvariantCulture)
        End Sub

        Public Function GetDateString(ByVal dtDate As Date, ByVal format As String) As String
            Return dtDate.ToString(format, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Runs script in the browser after a full or a partial (UpdatePanel) postback: as a startup
        ''' script where startup is True, else as a client script block.
        ''' </summary>
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal startup As Boolean)
            If startup Then
                ScriptManager.RegisterStartupScript(page, page.GetType, "RunScript", script, True)
            Else
                ScriptManager.RegisterClientScriptBlock(page, page.GetType, "RunScript", script, True)
            End If
        End Sub
    End Class

End Namespace
