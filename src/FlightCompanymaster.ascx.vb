' Master record header of the FlightCompanyDictionary list (~/Admin/FlightCompanymaster.ascx):
' created in code by the list page, it renders the FlightCompany row the page loaded.
Public Class FlightCompanymaster
    Inherits System.Web.UI.UserControl

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        Dim tbl As AspNetMaker9_Travel_System_Centralized.cFlightCompany = CType(Page, AspNetMaker9_Travel_System_Centralized).FlightCompany
        ' When the page has no FlightCompany table, the control writes nothing at all, not even
        ' the empty grid frame.
        If tbl Is Nothing Then Exit Sub
        writer.Write("<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable ewTableSeparate"">" & vbCrLf & "<thead><tr class=""ewTableHeader"">")
        ' The header cells and the value cells below both walk tbl.Fields in the same order, so
        ' each caption sits over its value. Captions are written as they are, while values go
        ' through ew_HtmlEncode.
        For Each fld As AspNetMaker9_Travel_System_Centralized.cField In tbl.Fields
            writer.Write("<td>" & fld.FldCaption & "</td>")
        Next
        writer.Write("</tr></thead>" & vbCrLf & "<tbody><tr>")
        For Each fld As AspNetMaker9_Travel_System_Centralized.cField In tbl.Fields
            writer.Write("<td><div>" & AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(fld.CurrentValue) & "</div></td>")
        Next
        writer.Write("</tr></tbody>" & vbCrLf & "</table>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<br />" & vbCrLf)
    End Sub
End Class
