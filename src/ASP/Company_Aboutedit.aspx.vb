Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI

Namespace ASP
<CompilerGlobalScope()> _
Public Class Company_Aboutedit
    Inherits Global.Company_Aboutedit

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()> _
    Public Sub New()
        ' Every instance sets its own app-relative path before anything else. The shared fields
        ' below are filled only by the first instance to reach the check, and later instances
        ' reuse them.
        Me.AppRelativeVirtualPath = "~/Admin/Company_Aboutedit.aspx"
        ' Only the first construction reads the string resource and builds the dependency list.
        ' FrameworkInitialize relies on both shared fields already being set when it runs.
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' Dim dependencies(5) declares six slots, indexes 0 through 5, one for each path
            ' assigned below.
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/Company_Aboutedit.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/Company_Aboutedit.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' The script timeout is counted in seconds and is reapplied on every construction, not
        ' only on the first.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlContent(ByVal __ctrl As Control)
        ' Registers __RenderContent as the render delegate, so the content placeholder's output
        ' comes from that method's direct writes rather than from child controls.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
    End Sub

    Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        ' Writes a slice of the shared string resource, given as an offset and a length. The
        ' slices follow each other without gaps: 4617+842=5459, 5459+1114=6573 and 6573+461=7034.
        ' The literal writes in between are inserted at those boundaries.
        Me.WriteUTF8ResourceString(__w, 4617, 842, True)
        __w.Write(ew_JsEncode2(Company_About.CompanyID.FldCaption))
        ' This write closes the JavaScript string left open by the caption write above it. It then
        ' opens a new string that ends with " - ", which the next caption completes. Each caption
        ' goes through ew_JsEncode2 because it lands inside a script literal.
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Title_Unused""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
        __w.Write(ew_JsEncode2(Company_About.Title_Unused.FldCaption))
        ' The Sort check is skipped when the element is a hidden input. Only a visible Sort box is
        ' tested with ew_CheckInteger and reported with the field's error message.
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Sort""];" & vbCrLf & vbTab & vbTab & "if (elm && elm.type != ""hidden"" && !ew_CheckInteger(elm.value)) // skip hidden field" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, """)
        __w.Write(ew_JsEncode2(Company_About.Sort.FldErrMsg))
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_ApplicationIDs""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
        __w.Write(ew_JsEncode2(Company_About.ApplicationIDs.FldCaption))
        Me.WriteUTF8ResourceString(__w, 5459, 1114, True)
        ' Sets the client-side ValidateRequired flag between two resource slices, so the script
        ' built above actually runs on submit.
        __w.Write(vbCrLf & "Company_About_edit.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
        Me.WriteUTF8ResourceString(__w, 6573, 461, True)
        __w.Write(Language.Phrase("Edit"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(Company_About.TableCaption)
        ' The back link uses the table's ReturnUrl exactly as written, with no encoding here.
        __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        __w.Write(Company_About.ReturnUrl)
        __w.Write(""">")
        __w.Write(Language.Phrase("GoBack"))
        __w.Write("</a></p>" & vbCrLf)
        ' ShowPageHeader and ShowMessage are called between writes without being given the writer.
        Company_About_edit.ShowPageHeader()
        Company_About_edit.ShowMessage()
        Me.WriteUTF8ResourceString(__w, 7034, 448, True)
        Dim i, j, k As Integer
        Dim detailQuery As String
        ' Each field row is emitted only when that field's Visible flag is set. Rows keep a fixed
        ' order: CompanyID, Title_Unused, Sort, Show, ApplicationIDs.
        If Company_About.CompanyID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_CompanyID""")
            __w.Write(Company_About.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company_About.CompanyID.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company_About.CompanyID.CellAttributes)
            __w.Write("><span id=""el_CompanyID"">" & vbCrLf & "<select id=""x_CompanyID"" name=""x_CompanyID""")
            __w.Write(Company_About.CompanyID.EditAttributes)
            __w.Write(">" & vbCrLf)
            ' emptywrk starts True and turns False once any option matches the current value.
            emptywrk = True
            ' Options are written only when EditValue is an array list; otherwise the select is
            ' left empty. In each row, element 0 is the option value and element 1 is its display
            ' text.
            If ew_IsArrayList(Company_About.CompanyID.EditValue) Then
                alwrk = Company_About.CompanyID.EditValue
                For i = 0 To alwrk.Count - 1
                    odwrk = alwrk(i)
                    ' Every option whose key matches CurrentValue under ew_SameStr gets selected.
                    ' With keys 3, 7, 9 and current value 7, only the second option is marked.
                    If ew_SameStr(odwrk(0), Company_About.CompanyID.CurrentValue) Then
                        selwrk = " selected=""selected"""
                        emptywrk = False
                    Else
                        selwrk = ""
                    End If
                    __w.Write(vbCrLf & "<option value=""")
                    __w.Write(ew_HtmlEncode(odwrk(0)))
                    __w.Write("""")
                    __w.Write(selwrk)
                    __w.Write(">" & vbCrLf)
                    __w.Write(odwrk(1))
                    __w.Write(vbCrLf & "</option>" & vbCrLf)
                Next
            End If
            __w.Write(vbCrLf & "</select>" & vbCrLf & "</span>")
            __w.Write(Company_About.CompanyID.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company_About.Title_Unused.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Title_Unused""")
            __w.Write(Company_About.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company_About.Title_Unused.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company_About.Title_Unused.CellAttributes)
            ' The text box is capped at 500 characters through maxlength. EditValue is written
            ' straight into the value attribute.
            __w.Write("><span id=""el_Title_Unused"">" & vbCrLf & "<input type=""text"" name=""x_Title_Unused"" id=""x_Title_Unused"" size=""30"" maxlength=""500"" value=""")
            __w.Write(Company_About.Title_Unused.EditValue)
            __w.Write("""")
            __w.Write(Company_About.Title_Unused.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company_About.Title_Unused.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company_About.Sort.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Sort""")
            __w.Write(Company_About.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company_About.Sort.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company_About.Sort.CellAttributes)
            __w.Write("><span id=""el_Sort"">" & vbCrLf & "<input type=""text"" name=""x_Sort"" id=""x_Sort"" size=""30"" value=""")
            __w.Write(Company_About.Sort.EditValue)
            __w.Write("""")
            __w.Write(Company_About.Sort.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company_About.Sort.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company_About.Show.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Show""")
            __w.Write(Company_About.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company_About.Show.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company_About.Show.CellAttributes)
            __w.Write("><span id=""el_Show"">" & vbCrLf)
            ' The box is checked only when CurrentValue compares equal to "1". Because its value
            ' is fixed at "1", a checked box posts 1 and an unchecked box posts nothing.
            If ew_SameStr(Company_About.Show.CurrentValue, "1") Then
                selwrk = " checked=""checked"""
            Else
                selwrk = ""
            End If
            __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Show"" id=""x_Show"" value=""1""")
            __w.Write(selwrk)
            __w.Write(Company_About.Show.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company_About.Show.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company_About.ApplicationIDs.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_ApplicationIDs""")
            __w.Write(Company_About.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company_About.ApplicationIDs.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company_About.ApplicationIDs.CellAttributes)
            __w.Write("><span id=""el_ApplicationIDs"">" & vbCrLf & "<div id=""tp_x_ApplicationIDs"" class=""")
            __w.Write("ewTemplate")
            ' This hidden-style template div holds a checkbox whose value is the literal
            ' placeholder {value}. It is separate from the real item list written below.
            __w.Write("""><input type=""checkbox"" name=""x_ApplicationIDs"" id=""x_ApplicationIDs"" value=""{value}""")
            __w.Write(Company_About.ApplicationIDs.EditAttributes)
            __w.Write(" /></div>" & vbCrLf & "<div id=""dsl_x_ApplicationIDs"" data-repeatcolumn=""8"" class=""ewItemList"">" & vbCrLf)
            emptywrk = True
            If ew_IsArrayList(Company_About.ApplicationIDs.EditValue) Then
                alwrk = Company_About.ApplicationIDs.EditValue
                ' The stored value is converted to a string and split on commas. "2,5" becomes
                ' {"2","5"}, so options keyed 2 and 5 are checked. A Nothing value converts to an
                ' empty string and yields a single empty element.
                armultiwrk = Convert.ToString(Company_About.ApplicationIDs.CurrentValue).Split(New Char() {","c})
                For j = 0 To alwrk.Count - 1
                    odwrk = alwrk(j)
                    selwrk = ""
                    ' The scan stops at the first matching element, so duplicates in the stored
                    ' list check an option only once.
                    For k = 0 To armultiwrk.GetUpperBound(0)
                        If ew_SameStr(odwrk(0), armultiwrk(k)) Then
                            selwrk = " checked=""checked"""
                            emptywrk = False
                            Exit For
                        End If
                    Next
                    ' ew_RepeatColumnTable is called before and after each item with the last
                    ' index, the current index and 8 columns. The 8 matches data-repeatcolumn, and
                    ' the two calls differ only in their final argument, 1 or 2.
                    __w.Write(ew_RepeatColumnTable(alwrk.Count - 1, j, 8, 1))
                    __w.Write(vbCrLf & "<label><input type=""checkbox"" name=""x_ApplicationIDs"" id=""x_ApplicationIDs"" value=""")
                    __w.Write(ew_HtmlEncode(odwrk(0)))
                    __w.Write("""")
                    __w.Write(selwrk)
                    __w.Write(Company_About.ApplicationIDs.EditAttributes)
                    __w.Write(" />")
                    __w.Write(odwrk(1))
                    __w.Write("</label>" & vbCrLf)
                    __w.Write(ew_RepeatColumnTable(alwrk.Count - 1, j, 8, 2))
                    __w.Write(vbCrLf)
                Next
            End If
            __w.Write(vbCrLf & "</div>" & vbCrLf & "</span>")
            __w.Write(Company_About.ApplicationIDs.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' The hidden x_AboutID field carries the key of the record being edited. This is the only
        ' place AboutID appears in the form.
        __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<input type=""hidden"" name=""x_AboutID"" id=""x_AboutID"" value=""")
        __w.Write(ew_HtmlEncode(Company_About.AboutID.CurrentValue))
        __w.Write(""" />" & vbCrLf & "<p />" & vbCrLf)
        ' The detail grid is embedded only when the current detail table is
        ' Company_AboutDictionary and its DetailEdit flag is set.
        If Company_About.CurrentDetailTable = "Company_AboutDictionary" AndAlso Company_AboutDictionary.DetailEdit Then
            __w.Write(vbCrLf & "<br />" & vbCrLf)
            detailQuery = Company_AboutDictionary.DetailParms
            ' The query is built from DetailParms, the detail's AboutID and the master's cancel
            ' state. With AboutID 7 and no cancellation, it ends
            ' "&AboutID=7&mastereventcancelled=0".
            detailQuery &= "&AboutID=" & ew_UrlEncode(Company_AboutDictionary.AboutID.CurrentValue)
            detailQuery &= "&mastereventcancelled=" & IIf(Company_About.EventCancelled, "1", "0")
            ' Server.Execute runs the grid page within the same request, passing the assembled
            ' query string.
            Me.Server.Execute("Company_AboutDictionarygrid.aspx?" & detailQuery)
            __w.Write(vbCrLf & "<br />" & vbCrLf)
        End If
        __w.Write(vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
        __w.Write(ew_BtnCaption(Language.Phrase("EditBtn")))
        __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        ' ShowPageFooter is called before the closing script block, after the form has been
        ' closed.
        Company_About_edit.ShowPageFooter()
        __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As Company_Aboutedit)
        ' Code page 65001 is UTF-8, matching the UTF-8 resource slices written during rendering.
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' The "Content" template is supplied to the master page and built through
        ' __BuildControlContent, which installs the render delegate.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(AddressOf __BuildControlContent))
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' The resource pointer has to be set before the control tree is built, because
        ' WriteUTF8ResourceString reads from it while rendering.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        ' Adds the file dependencies gathered once in the constructor to this instance.
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        ' Returns a constant, so every instance reports the same type hash.
        Return -1336952861
    End Function

    <DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        ' Passes the request to the base page handler unchanged.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
