Namespace ASP

    ''' <summary>
    ''' Page class for the ~/Admin list of FlightCompanyDictionary records, derived from
    ''' Global.FlightCompanyDictionarylist. The constructor fills shared values once, and
    ''' FrameworkInitialize attaches them and builds the control tree. That tree is a master page
    ''' whose Content template holds a FlightCompanymaster control. __RenderContent produces the
    ''' template's output by writing straight to the HtmlTextWriter, and it reads and changes paging
    ''' and row state on FlightCompanyDictionary and FlightCompanyDictionary_list as it goes.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class FlightCompanyDictionarylist
        Inherits Global.FlightCompanyDictionarylist

        ''' <summary>
        ''' These shared fields are filled by the first instance and reused by every later instance
        ''' of the page.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' Holds the page's string resource as returned by ReadStringResource. FrameworkInitialize
        ''' hands it to SetStringResourcePointer for every instance, and each
        ''' WriteUTF8ResourceString call in __RenderContent copies a range of it into the output.
        ''' </summary>
        Private Shared __stringResource As Object

        ''' <summary>
        ''' Holds the wrapped form of the dependency path list built in the constructor.
        ''' FrameworkInitialize passes this same object to AddWrappedFileDependencies on each
        ''' instance, so the list is built once and then shared.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' Every page instance sets its virtual path here. The resource read and the dependency
        ''' list run only while __initialized is False, which in the normal case means only for the
        ''' first instance.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            ' Relative addresses written during rendering, such as "FlightCompanylist.aspx" and
            ' the aspximages/ image paths, resolve in the browser against the ~/Admin folder of
            ' this path.
            Me.AppRelativeVirtualPath = "~/Admin/FlightCompanyDictionarylist.aspx"
            If Not __initialized Then
                ' ReadStringResource returns the resource object for this page type. It is kept in
                ' a shared field, so later instances skip the read.
                __stringResource = Me.ReadStringResource()
                Dim dependencies() As String
                ' ReDim with bound 7 makes eight slots, 0 to 7. Adding a dependency means raising
                ' the bound.
                ReDim dependencies(7)
                ' The eight entries are the page markup, the master page, the menu control and the
                ' FlightCompanymaster control, each paired with its code file.
                dependencies(0) = "~/Admin/FlightCompanyDictionarylist.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/FlightCompanyDictionarylist.aspx.vb"
                dependencies(6) = "~/Admin/FlightCompanymaster.ascx"
                dependencies(7) = "~/Admin/FlightCompanymaster.ascx.vb"
                ' A change to any file listed above invalidates this page.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' The flag is raised only after both shared values are assigned. If
                ' ReadStringResource or GetWrappedFileDependencies throws first, the flag stays
                ' False and the next instance repeats the whole block.
                __initialized = True
            End If
            ' ScriptTimeout is in seconds, so 30,000,000 is about 347 days.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Creates the FlightCompanymaster child and returns it to __BuildControlContent, its only
        ''' caller. The field MasterTable_FlightCompany is set before InitializeAsUserControl runs
        ''' and before the ID is assigned. Page code that reads the field therefore sees the same
        ''' instance that ends up in the content container's Controls collection.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlMasterTable_FlightCompany() As FlightCompanymaster
            Dim __ctrl As FlightCompanymaster
            __ctrl = New FlightCompanymaster()
            ' The control is stored in MasterTable_FlightCompany so page code can reach it by
            ' field.
            Me.MasterTable_FlightCompany = __ctrl
            ' InitializeAsUserControl ties a user control created with New to this page. A user
            ' control created that way does not get this on its own.
            __ctrl.InitializeAsUserControl(Me.Page)
            ' The ID matches the field name, and the control keeps it inside the content
            ' container.
            __ctrl.ID = "MasterTable_FlightCompany"
            Return __ctrl
        End Function

        ''' <summary>
        ''' Builds the container for the Content template that the master page places. __ctrl is the
        ''' container the framework passes in. It gets one child, the FlightCompanymaster control,
        ''' and then a render delegate. Once the delegate is set, the container's output is what
        ''' __RenderContent writes, and the child appears only where __RenderContent renders it
        ''' explicitly.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
            Dim __ctrl1 As FlightCompanymaster
            __ctrl1 = Me.__BuildControlMasterTable_FlightCompany()
            ' The child is added through IParserAccessor, the same way parsed markup adds a
            ' control.
            Dim __parser As System.Web.UI.IParserAccessor = __ctrl
            __parser.AddParsedSubObject(__ctrl1)
            ' From here on the container renders by calling __RenderContent with itself as
            ' parameterContainer. That is why __RenderContent can reach the FlightCompanymaster
            ' control as parameterContainer.Controls(0).
            __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the whole list page into __w in one pass, in a fixed order: client validation
        ''' script, optional parent-company header, paging setup, table title and messages, upper
        ''' panel, grid form with header row, data rows and template row, hidden grid-action fields,
        ''' recordset release, lower panel and closing script. The paging and row counters StartRec,
        ''' StopRec, DisplayRecs, TotalRecs, RecCnt, RowCnt, RowIndex and KeyCount live on
        ''' FlightCompanyDictionary_list and change along the way. Moving a block can change what
        ''' later blocks see.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
            __w.Write(vbCrLf)
            ' The validation script is written only for the normal screen view, not for exports.
            ' It checks in the browser that LanguageID is an integer, and hidden fields are
            ' skipped.
            If AspNetMaker9_Travel_System_Centralized.ew_Empty(FlightCompanyDictionary.Export) Then
                ' Static text from the page resource and dynamic values are written in turn. Each
                ' dynamic piece sits inside the surrounding static text, so these calls must stay
                ' in exactly this order.
                Me.WriteUTF8ResourceString(__w, 7482, 1214, True)
                ' ew_JsEncode2 is applied because the caption and the error message are placed
                ' inside a JavaScript string literal.
                __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(FlightCompanyDictionary.LanguageID.FldCaption))
                ' The element is looked up as "x" + infix + "_LanguageID", the same pattern as the
                ' x<RowIndex>_LanguageID inputs written for the grid rows below. Renaming the
                ' field on one side breaks the check on the other. This write ends inside an open
                ' string argument to ew_OnError, which the next write fills.
                __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_LanguageID""];" & vbCrLf & vbTab & vbTab & "if (elm && elm.type != ""hidden"" && !ew_CheckInteger(elm.value)) // skip hidden field" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, """)
                ' The error message becomes the third argument of ew_OnError. It is encoded for
                ' the same string context as the caption.
                __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(FlightCompanyDictionary.LanguageID.FldErrMsg))
                Me.WriteUTF8ResourceString(__w, 8696, 1449, True)
                ' The client object named here is the same FlightCompanyDictionary_list that the
                ' grid insert and save links pass to ew_SubmitForm.
                __w.Write(vbCrLf & "FlightCompanyDictionary_list.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
                Me.WriteUTF8ResourceString(__w, 10145, 450, True)
            End If
            ' The parent-company header appears on screen and in print view, and only when a
            ' FlightCompany master filter is active and its record exists.
            If AspNetMaker9_Travel_System_Centralized.ew_Empty(FlightCompanyDictionary.Export) OrElse FlightCompanyDictionary.Export = "print" Then
                ' The return URL is assigned fresh on every screen or print render, before the
                ' master checks, and the back link below writes it as its href.
                AspNetMaker9_Travel_System_Centralized.gsMasterReturnUrl = "FlightCompanylist.aspx"
                ' The parent header needs both a non-empty DbMasterFilter and CurrentMasterTable
                ' equal to "FlightCompany". Either condition alone shows nothing here.
                If FlightCompanyDictionary_list.DbMasterFilter <> "" AndAlso FlightCompanyDictionary.CurrentMasterTable = "FlightCompany" Then
                    ' When MasterRecordExists is False, the caption, back link and
                    ' FlightCompanymaster control are all left out, even though the filter is
                    ' active.
                    If FlightCompanyDictionary_list.MasterRecordExists Then
                        If FlightCompanyDictionary.CurrentMasterTable = FlightCompanyDictionary.TableVar Then AspNetMaker9_Travel_System_Centralized.gsMasterReturnUrl &= "?showmaster="
                        __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
                        ' The MasterRecord phrase is followed directly by the FlightCompany table
                        ' caption, with no separator written between them.
                        __w.Write(Language.Phrase("MasterRecord"))
                        __w.Write(FlightCompany.TableCaption)
                        __w.Write(vbCrLf & "&nbsp;&nbsp;")
                        ' Export options are written here, next to the parent caption. The table
                        ' title further down shows them only when CurrentMasterTable is empty, so
                        ' in master mode this is the only place they can appear.
                        FlightCompanyDictionary_list.ExportOptions.Render("body")
                        __w.Write(vbCrLf & "</p>" & vbCrLf)
                        ' The "back to master" link is written only on screen, not in print view.
                        If AspNetMaker9_Travel_System_Centralized.ew_Empty(FlightCompanyDictionary.Export) Then
                            __w.Write(vbCrLf & "<p class=""aspnetmaker""><a href=""")
                            __w.Write(AspNetMaker9_Travel_System_Centralized.gsMasterReturnUrl)
                            __w.Write(""">")
                            __w.Write(Language.Phrase("BackToMasterPage"))
                            __w.Write("</a></p>" & vbCrLf)
                        End If
                        ' Controls(0) is the FlightCompanymaster control, the only child added in
                        ' __BuildControlContent. If more children are added there, this index must
                        ' still point at it.
                        parameterContainer.Controls(0).RenderControl(__w)
                        __w.Write(vbCrLf)
                    End If
                End If
            End If
            ' Grid add loads no recordset and pretends there are GridAddRowCount records. This
            ' keeps the `TotalRecs > 0` checks below true, and the blank rows render. With a
            ' GridAddRowCount of 0, TotalRecs is 0 and no table is written at all.
            If FlightCompanyDictionary.CurrentAction = "gridadd" Then
                ' Example: with GridAddRowCount 5, this sets StartRec 1, DisplayRecs 5, TotalRecs
                ' 5 and StopRec 5. The StopRec step further down then tests 5 > 1 + 5 - 1, which
                ' is false, and keeps StopRec at 5.
                FlightCompanyDictionary_list.StartRec = 1
                FlightCompanyDictionary_list.DisplayRecs = FlightCompanyDictionary.GridAddRowCount
                FlightCompanyDictionary_list.TotalRecs = FlightCompanyDictionary_list.DisplayRecs
                FlightCompanyDictionary_list.StopRec = FlightCompanyDictionary_list.DisplayRecs
            Else
                ' Outside grid add, the recordset is loaded here. Nothing in this branch assigns
                ' TotalRecs, so the paging steps below use whatever value it holds after
                ' LoadRecordset.
                FlightCompanyDictionary_list.Recordset = FlightCompanyDictionary_list.LoadRecordset()
                ' SetUpStartRec below may move StartRec away from 1. Example: with DisplayRecs 0
                ' and TotalRecs 55, the next line sets DisplayRecs to 55, and StopRec later works
                ' out as 1 + 55 - 1 = 55, so all 55 rows land on one page.
                FlightCompanyDictionary_list.StartRec = 1
                ' A page size of zero or less means one page holding every record.
                If FlightCompanyDictionary_list.DisplayRecs <= 0 Then FlightCompanyDictionary_list.DisplayRecs = FlightCompanyDictionary_list.TotalRecs
                ' SetUpStartRec is skipped only for a full export, so that export starts at record
                ' 1 regardless of the page the user was on.
                If Not (FlightCompanyDictionary.ExportAll AndAlso AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(FlightCompanyDictionary.Export)) Then FlightCompanyDictionary_list.SetUpStartRec()
            End If
            ' The title is the TblTypeTABLE phrase followed by the table caption. The nowrap style
            ' keeps it on one line together with any export options written after it.
            __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(FlightCompanyDictionary.TableCaption)
            __w.Write(vbCrLf)
            ' Export options join the title only when no master table is set. In master mode they
            ' go into the parent header instead, and only when that header is shown.
            If AspNetMaker9_Travel_System_Centralized.ew_Empty(FlightCompanyDictionary.CurrentMasterTable) Then
                __w.Write(vbCrLf & "&nbsp;&nbsp;")
                FlightCompanyDictionary_list.ExportOptions.Render("body")
            End If
            __w.Write(vbCrLf & "</p>" & vbCrLf)
            FlightCompanyDictionary_list.ShowPageHeader()
            FlightCompanyDictionary_list.ShowMessage()
            ' This outer grid table is opened in every mode, exports included. It is closed only
            ' after the lower panel, near the end of the method.
            __w.Write(vbCrLf & "<br />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf)
            ' The upper panel, with its pager, page-size list and action links, is written only in
            ' the normal screen view.
            If AspNetMaker9_Travel_System_Centralized.ew_Empty(FlightCompanyDictionary.Export) Then
                __w.Write(vbCrLf & "<div class=""ewGridUpperPanel"">" & vbCrLf)
                ' Paging links are left out during gridadd and gridedit. Only the rows written
                ' into the grid form are posted.
                If FlightCompanyDictionary.CurrentAction <> "gridadd" AndAlso FlightCompanyDictionary.CurrentAction <> "gridedit" Then
                    ' The pager form has no method or action attribute. By HTML rules it therefore
                    ' submits with GET to the current address, carrying pageno and RecPerPage.
                    __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                    ' When no pager exists yet, one is built from StartRec, DisplayRecs and
                    ' TotalRecs as they stand at this point. The lower panel checks Pager again
                    ' before building its own, so both panels normally show this same instance.
                    If FlightCompanyDictionary_list.Pager Is Nothing Then FlightCompanyDictionary_list.Pager = New AspNetMaker9_Travel_System_Centralized.cPrevNextPager(FlightCompanyDictionary_list.StartRec, FlightCompanyDictionary_list.DisplayRecs, FlightCompanyDictionary_list.TotalRecs)
                    ' A RecordCount of 0 replaces the whole pager with a single message, chosen by
                    ' permission and search state.
                    If FlightCompanyDictionary_list.Pager.RecordCount > 0 Then
                        __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Page"))
                        __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                        ' Each of the four buttons is written as a link to the button's Start when
                        ' enabled. When disabled, it is a greyed image with no link.
                        If FlightCompanyDictionary_list.Pager.FirstButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            ' Parameters are appended straight after PageUrl, so PageUrl must
                            ' already end with "?" or "&".
                            __w.Write(FlightCompanyDictionary_list.PageUrl)
                            ' Example: if PageUrl is "FlightCompanyDictionarylist.aspx?" and
                            ' FirstButton.Start is 1, the link becomes
                            ' "FlightCompanyDictionarylist.aspx?start=1".
                            __w.Write("start=")
                            __w.Write(FlightCompanyDictionary_list.Pager.FirstButton.Start)
                            __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                        If FlightCompanyDictionary_list.Pager.PrevButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(FlightCompanyDictionary_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(FlightCompanyDictionary_list.Pager.PrevButton.Start)
                            __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                        __w.Write("pageno")
                        __w.Write(""" id=""")
                        __w.Write("pageno")
                        __w.Write(""" value=""")
                        ' The current page number goes into a plain text box named pageno, and the
                        ' pager form sends it whenever it is submitted.
                        __w.Write(FlightCompanyDictionary_list.Pager.CurrentPage)
                        __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                        If FlightCompanyDictionary_list.Pager.NextButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(FlightCompanyDictionary_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(FlightCompanyDictionary_list.Pager.NextButton.Start)
                            __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                        If FlightCompanyDictionary_list.Pager.LastButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(FlightCompanyDictionary_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(FlightCompanyDictionary_list.Pager.LastButton.Start)
                            __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerLast"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerLast"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        ' PageCount, FromIndex, ToIndex and RecordCount are all read from the
                        ' pager, not from this method's own counters.
                        __w.Write(FlightCompanyDictionary_list.Pager.PageCount)
                        __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Record"))
                        __w.Write("&nbsp;")
                        __w.Write(FlightCompanyDictionary_list.Pager.FromIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("To"))
                        __w.Write("&nbsp;")
                        __w.Write(FlightCompanyDictionary_list.Pager.ToIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(FlightCompanyDictionary_list.Pager.RecordCount)
                        __w.Write("</span>" & vbCrLf)
                    Else
                        ' Security.CanList decides between the search or no-record message and the
                        ' permission message.
                        If Security.CanList Then
                            ' "0=101" is a WHERE clause that never matches. When the search filter
                            ' equals it, the page asks for search criteria instead of reporting
                            ' that no records exist.
                            If FlightCompanyDictionary_list.SearchWhere = "0=101" Then
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("EnterSearchCriteria"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("NoRecord"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            End If
                        Else
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("NoPermission"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        End If
                    End If
                    __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    ' The page-size selector is left out when there are no records.
                    If FlightCompanyDictionary_list.TotalRecs > 0 Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                        __w.Write(Language.Phrase("RecordsPerPage"))
                        ' The hidden t field names the table, so the page-size submit is applied
                        ' to this list.
                        __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""FlightCompanyDictionary"" />" & vbCrLf & "<select name=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" id=""")
                        __w.Write("RecPerPage")
                        ' Choosing a size submits the pager form at once. Only 20, 50 and 100 are
                        ' offered. If DisplayRecs holds any other value, such as 55 after the
                        ' one-page-for-all case above, no option is marked selected and the
                        ' browser shows the first one, 20.
                        __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                        If FlightCompanyDictionary_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                        __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                        If FlightCompanyDictionary_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                        __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                        If FlightCompanyDictionary_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                        __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    End If
                    ' Closes the row, table and form opened before the pager.
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                End If
                ' This block holds the action links shown under the pager.
                __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                ' Add and grid-edit links appear only outside the grid modes, and each one depends
                ' on its own permission.
                If FlightCompanyDictionary.CurrentAction <> "gridadd" AndAlso FlightCompanyDictionary.CurrentAction <> "gridedit" Then
                    ' One CanAdd check controls both the single-record add link and the grid add
                    ' link.
                    If Security.CanAdd Then
                        __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                        __w.Write(FlightCompanyDictionary_list.AddUrl)
                        __w.Write(""">")
                        __w.Write(Language.Phrase("AddLink"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "<a class=""ewGridLink"" href=""")
                        __w.Write(FlightCompanyDictionary_list.GridAddUrl)
                        __w.Write(""">")
                        __w.Write(Language.Phrase("GridAddLink"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                    End If
                    If Security.CanEdit Then
                        ' Grid edit is offered only when there is at least one record to edit.
                        If FlightCompanyDictionary_list.TotalRecs > 0 Then
                            __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                            __w.Write(FlightCompanyDictionary_list.GridEditUrl)
                            __w.Write(""">")
                            __w.Write(Language.Phrase("GridEditLink"))
                            __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                        End If
                    End If
                Else
                    ' In grid add, the blank-row link depends only on AllowAddDeleteRow. In grid
                    ' edit it also needs Security.CanAdd.
                    If FlightCompanyDictionary.CurrentAction = "gridadd" Then
                        If FlightCompanyDictionary.AllowAddDeleteRow Then
                            __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""javascript:void(0);"" onclick=""ew_AddGridRow(this);"">")
                            __w.Write(Language.Phrase("AddBlankRow"))
                            __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                        End If
                        ' The link's href is empty. Returning false from onclick cancels the
                        ' navigation, so the page is left only when ew_SubmitForm allows it.
                        __w.Write(vbCrLf & "<a class=""ewGridLink"" href="""" onclick=""return ew_SubmitForm(FlightCompanyDictionary_list, ew_GetForm('fFlightCompanyDictionarylist'));"">")
                        __w.Write(Language.Phrase("GridInsertLink"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "<a class=""ewGridLink"" href=""")
                        ' Example: if PageUrl is "FlightCompanyDictionarylist.aspx?", the cancel
                        ' link becomes "FlightCompanyDictionarylist.aspx?a=cancel".
                        __w.Write(FlightCompanyDictionary_list.PageUrl)
                        ' "a=cancel" leaves grid add without saving any row.
                        __w.Write("a=cancel"">")
                        __w.Write(Language.Phrase("GridCancelLink"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                    End If
                    ' Grid edit offers the same set of links, with Save in place of Insert.
                    ' ew_SubmitForm receives the same client object and the same form.
                    If FlightCompanyDictionary.CurrentAction = "gridedit" Then
                        If FlightCompanyDictionary.AllowAddDeleteRow Then
                            If Security.CanAdd Then
                                __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""javascript:void(0);"" onclick=""ew_AddGridRow(this);"">")
                                __w.Write(Language.Phrase("AddBlankRow"))
                                __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                            End If
                        End If
                        __w.Write(vbCrLf & "<a class=""ewGridLink"" href="""" onclick=""return ew_SubmitForm(FlightCompanyDictionary_list, ew_GetForm('fFlightCompanyDictionarylist'));"">")
                        __w.Write(Language.Phrase("GridSaveLink"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "<a class=""ewGridLink"" href=""")
                        __w.Write(FlightCompanyDictionary_list.PageUrl)
                        __w.Write("a=cancel"">")
                        __w.Write(Language.Phrase("GridCancelLink"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                    End If
                End If
                ' Closes both the link area and the upper panel.
                __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
            End If
            ' The grid form posts back to the current address. Its id is the one the insert and
            ' save links look up with ew_GetForm('fFlightCompanyDictionarylist'), so the two must
            ' change together. The form is written even when no table follows, so the hidden
            ' grid-action fields after the table always sit inside it.
            __w.Write(vbCrLf & "<form name=""fFlightCompanyDictionarylist"" id=""fFlightCompanyDictionarylist"" class=""ewForm"" method=""post"">" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""FlightCompanyDictionary"" />" & vbCrLf & "<div id=""gmp_FlightCompanyDictionary"" class=""ewGridMiddlePanel"">" & vbCrLf)
            ' The header row, data rows and template row are all inside this test. With no
            ' records, only the empty form and its hidden fields are written.
            If FlightCompanyDictionary_list.TotalRecs > 0 Then
                ' The data-row*class attributes name the CSS classes the row scripts apply.
                ' ewTableEditRow is also the class given to edit rows further down.
                __w.Write(vbCrLf & "<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf)
                ' TableCustomInnerHtml is written without encoding, directly after the opening
                ' table tag.
                __w.Write(FlightCompanyDictionary.TableCustomInnerHtml)
                __w.Write(vbCrLf & "<thead><!-- Table header -->" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf)
                ' RenderListOptions runs before ListOptions.Render, so the option header cells are
                ' ready. It runs again for each row, after that row's RenderRow.
                FlightCompanyDictionary_list.RenderListOptions()
                ' Header cells follow a fixed order: left options, FlightCompanyID, LanguageID,
                ' zName, UserID_Add, Date_Add, UserID_Edit, Date_Edit, right options. The data
                ' rows and the template row repeat this order with the same Visible tests. Adding
                ' or moving a column means changing all three places, or cells shift under the
                ' wrong headers.
                FlightCompanyDictionary_list.ListOptions.Render("header", "left")
                ' Each column header follows one pattern. It is skipped when the field is not
                ' Visible, shows a plain caption when SortUrl is empty, and otherwise shows a
                ' clickable sort button.
                If FlightCompanyDictionary.FlightCompanyID.Visible Then
                    ' An empty SortUrl means the column cannot be sorted, and a plain caption is
                    ' written instead of a sort button.
                    If FlightCompanyDictionary.SortUrl(FlightCompanyDictionary.FlightCompanyID) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(FlightCompanyDictionary.FlightCompanyID.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        ' On mouse down, ew_Sort receives the event, the field's sort URL and 1.
                        ' SortUrl is called twice for each sortable column, once for the test and
                        ' once for the output.
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(FlightCompanyDictionary.SortUrl(FlightCompanyDictionary.FlightCompanyID))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(FlightCompanyDictionary.FlightCompanyID.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        ' Only "ASC" and "DESC" draw an arrow. Any other Sort value leaves the
                        ' indicator cell empty.
                        If FlightCompanyDictionary.FlightCompanyID.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf FlightCompanyDictionary.FlightCompanyID.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                If FlightCompanyDictionary.LanguageID.Visible Then
                    If FlightCompanyDictionary.SortUrl(FlightCompanyDictionary.LanguageID) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(FlightCompanyDictionary.LanguageID.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(FlightCompanyDictionary.SortUrl(FlightCompanyDictionary.LanguageID))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(FlightCompanyDictionary.LanguageID.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If FlightCompanyDictionary.LanguageID.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf FlightCompanyDictionary.LanguageID.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                If FlightCompanyDictionary.zName.Visible Then
                    If FlightCompanyDictionary.SortUrl(FlightCompanyDictionary.zName) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(FlightCompanyDictionary.zName.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(FlightCompanyDictionary.SortUrl(FlightCompanyDictionary.zName))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(FlightCompanyDictionary.zName.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If FlightCompanyDictionary.zName.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf FlightCompanyDictionary.zName.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' The four audit columns get sortable headers like the other columns, even though
                ' their cells below hold no inputs.
                If FlightCompanyDictionary.UserID_Add.Visible Then
                    If FlightCompanyDictionary.SortUrl(FlightCompanyDictionary.UserID_Add) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(FlightCompanyDictionary.UserID_Add.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(FlightCompanyDictionary.SortUrl(FlightCompanyDictionary.UserID_Add))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(FlightCompanyDictionary.UserID_Add.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If FlightCompanyDictionary.UserID_Add.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf FlightCompanyDictionary.UserID_Add.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                If FlightCompanyDictionary.Date_Add.Visible Then
                    If FlightCompanyDictionary.SortUrl(FlightCompanyDictionary.Date_Add) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(FlightCompanyDictionary.Date_Add.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(FlightCompanyDictionary.SortUrl(FlightCompanyDictionary.Date_Add))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(FlightCompanyDictionary.Date_Add.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If FlightCompanyDictionary.Date_Add.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf FlightCompanyDictionary.Date_Add.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                If FlightCompanyDictionary.UserID_Edit.Visible Then
                    If FlightCompanyDictionary.SortUrl(FlightCompanyDictionary.UserID_Edit) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(FlightCompanyDictionary.UserID_Edit.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(FlightCompanyDictionary.SortUrl(FlightCompanyDictionary.UserID_Edit))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(FlightCompanyDictionary.UserID_Edit.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If FlightCompanyDictionary.UserID_Edit.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf FlightCompanyDictionary.UserID_Edit.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                If FlightCompanyDictionary.Date_Edit.Visible Then
                    If FlightCompanyDictionary.SortUrl(FlightCompanyDictionary.Date_Edit) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(FlightCompanyDictionary.Date_Edit.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(FlightCompanyDictionary.SortUrl(FlightCompanyDictionary.Date_Edit))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(FlightCompanyDictionary.Date_Edit.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If FlightCompanyDictionary.Date_Edit.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf FlightCompanyDictionary.Date_Edit.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' The right-hand option headers close the header row, matching the right-hand
                ' options written at the end of each body row.
                FlightCompanyDictionary_list.ListOptions.Render("header", "right")
                __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody><!-- Table body -->" & vbCrLf)
                ' Exporting everything ignores paging and runs to the last record.
                If FlightCompanyDictionary.ExportAll AndAlso AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(FlightCompanyDictionary.Export) Then
                    ' Example: with ExportAll on, Export set and TotalRecs 55, StopRec becomes 55
                    ' even when DisplayRecs is 20. StartRec stayed 1 because SetUpStartRec was
                    ' skipped, so all 55 rows are written.
                    FlightCompanyDictionary_list.StopRec = FlightCompanyDictionary_list.TotalRecs
                Else
                    ' StopRec is the last record number on this page, capped at TotalRecs. For
                    ' example, StartRec 21 with DisplayRecs 20 gives 40 when TotalRecs is 55, and
                    ' 30 when TotalRecs is 30.
                    If FlightCompanyDictionary_list.TotalRecs > FlightCompanyDictionary_list.StartRec + FlightCompanyDictionary_list.DisplayRecs - 1 Then
                        FlightCompanyDictionary_list.StopRec = FlightCompanyDictionary_list.StartRec + FlightCompanyDictionary_list.DisplayRecs - 1
                    Else
                        FlightCompanyDictionary_list.StopRec = FlightCompanyDictionary_list.TotalRecs
                    End If
                End If
                If ObjForm IsNot Nothing Then
                    ' ObjForm.Index is reset to 0 before key_count is read. Inside the loop it is
                    ' moved to each row's number.
                    ObjForm.Index = 0
                    ' On a postback in gridadd, gridedit or "F" mode, the posted key_count
                    ' replaces StopRec. This lets the grid render as many rows as the form sent,
                    ' including rows added in the browser. For example, a key_count of 7 renders
                    ' rows 1 to 7 whatever the page size is.
                    If ObjForm.HasValue("key_count") AndAlso (FlightCompanyDictionary.CurrentAction = "gridadd" OrElse FlightCompanyDictionary.CurrentAction = "gridedit" OrElse FlightCompanyDictionary.CurrentAction = "F") Then
                        ' ew_ConvertToInt turns the posted text into an integer before it becomes
                        ' the loop's stop count.
                        FlightCompanyDictionary_list.KeyCount = AspNetMaker9_Travel_System_Centralized.ew_ConvertToInt(ObjForm.GetValue("key_count"))
                        FlightCompanyDictionary_list.StopRec = FlightCompanyDictionary_list.KeyCount
                    End If
                End If
                Dim recordsetEof As Boolean
                ' The skip step runs only when a recordset with rows exists. In grid add this
                ' method loads no recordset, and the rows there come from defaults instead of
                ' reads.
                If FlightCompanyDictionary_list.Recordset IsNot Nothing AndAlso FlightCompanyDictionary_list.Recordset.HasRows Then
                    ' Rows before StartRec are read and thrown away. RecCnt counts them so that
                    ' the `RecCnt >= StartRec` test in the loop starts output at the right record.
                    ' For example, StartRec 41 skips 40 reads.
                    For skipIndex As Integer = 1 To FlightCompanyDictionary_list.StartRec - 1
                        ' If the recordset holds fewer rows than StartRec - 1, Read returns False
                        ' and RecCnt stops at the row count. Example: with 30 rows, TotalRecs 30
                        ' and StartRec 41, RecCnt ends at 30 and StopRec is 30, so the main loop
                        ' writes nothing.
                        If FlightCompanyDictionary_list.Recordset.Read() Then
                            FlightCompanyDictionary_list.RecCnt += 1
                        End If
                    Next
                ElseIf Not FlightCompanyDictionary.AllowAddDeleteRow AndAlso FlightCompanyDictionary_list.StopRec = 0 Then
                    FlightCompanyDictionary_list.StopRec = FlightCompanyDictionary.GridAddRowCount
                End If
                ' ResetAttrs clears attributes left from earlier rendering before this RenderRow
                ' call with EW_ROWTYPE_AGGREGATEINIT runs.
                FlightCompanyDictionary.RowType = EW_ROWTYPE_AGGREGATEINIT
                FlightCompanyDictionary.ResetAttrs()
                ' RenderRow runs once with EW_ROWTYPE_AGGREGATEINIT before any data row. Each row
                ' below calls it again with its own RowType.
                FlightCompanyDictionary_list.RenderRow()
                ' RowCnt counts rows written on this page and numbers the `_row_N` anchors.
                ' RowIndex numbers the form fields.
                FlightCompanyDictionary_list.RowCnt = 0
                ' RowIndex starts at 0 and is raised before each row is rendered, so the first
                ' grid row is 1. Form fields are named per row as `x1_zName`, `o1_zName` and so
                ' on.
                If FlightCompanyDictionary.CurrentAction = "gridadd" Then FlightCompanyDictionary_list.RowIndex = 0
                If FlightCompanyDictionary.CurrentAction = "gridedit" Then FlightCompanyDictionary_list.RowIndex = 0
                recordsetEof = False
                ' Example: with StartRec 21, StopRec 40 and RecCnt 20 after skipping, the loop
                ' makes 20 passes. RowCnt runs from 1 to 20 while records 21 to 40 are written.
                While FlightCompanyDictionary_list.RecCnt < FlightCompanyDictionary_list.StopRec
                    ' Grid add never reads. In the other modes, once Read returns False the flag
                    ' stays True and no further Read is tried, but the loop still runs until
                    ' RecCnt reaches StopRec. This happens in grid edit when the posted key_count
                    ' is larger than the number of rows read, for instance after rows were added
                    ' in the browser.
                    If FlightCompanyDictionary.CurrentAction <> "gridadd" AndAlso Not recordsetEof Then
                        recordsetEof = Not FlightCompanyDictionary_list.Recordset.Read()
                    End If
                    ' RecCnt rises on every pass, including passes whose row is dropped further
                    ' down. That is what ends the loop.
                    FlightCompanyDictionary_list.RecCnt += 1
                    ' Rows are written only from StartRec onward. Skipped records raise RecCnt but
                    ' not RowCnt.
                    If FlightCompanyDictionary_list.RecCnt >= FlightCompanyDictionary_list.StartRec Then
                        FlightCompanyDictionary_list.RowCnt += 1
                        ' Row numbers and posted row actions are used only in grid add, grid edit
                        ' and "F" mode. Other modes leave RowIndex and RowAction as they were.
                        If FlightCompanyDictionary.CurrentAction = "gridadd" OrElse FlightCompanyDictionary.CurrentAction = "gridedit" OrElse FlightCompanyDictionary.CurrentAction = "F" Then
                            ' RowIndex may hold a non-numeric value, which is why it goes through
                            ' ew_ConvertToInt. ObjForm.Index is pointed at the same number, so
                            ' GetValue and HasValue read that row's posted fields.
                            FlightCompanyDictionary_list.RowIndex = AspNetMaker9_Travel_System_Centralized.ew_ConvertToInt(FlightCompanyDictionary_list.RowIndex) + 1
                            ObjForm.Index = AspNetMaker9_Travel_System_Centralized.ew_ConvertToInt(FlightCompanyDictionary_list.RowIndex)
                            ' A posted k_action for the row takes priority. Without one, gridadd
                            ' rows default to "insert" and other modes default to an empty action.
                            If ObjForm.HasValue("k_action") Then
                                FlightCompanyDictionary_list.RowAction = CStr(ObjForm.GetValue("k_action"))
                            ElseIf FlightCompanyDictionary.CurrentAction = "gridadd" Then
                                FlightCompanyDictionary_list.RowAction = "insert"
                            Else
                                FlightCompanyDictionary_list.RowAction = ""
                            End If
                        End If
                        ' In the grid modes KeyCount follows RowIndex on each pass, so after the
                        ' loop it holds the last row number. Example: five grid-add rows leave
                        ' KeyCount at 5, which is written into key_count after the table. The
                        ' template row later sets RowIndex to "$rowindex$" but leaves KeyCount
                        ' alone.
                        FlightCompanyDictionary_list.KeyCount = AspNetMaker9_Travel_System_Centralized.ew_ConvertToInt(FlightCompanyDictionary_list.RowIndex)
                        ' Attributes and the CSS class are cleared for each row, so settings from
                        ' the previous row do not carry over.
                        FlightCompanyDictionary.ResetAttrs()
                        FlightCompanyDictionary.CssClass = ""
                        If FlightCompanyDictionary.CurrentAction = "gridadd" Then
                            ' Grid add rows start from default values. Every other mode loads the
                            ' recordset's current record, which the Read above moved to.
                            FlightCompanyDictionary_list.LoadDefaultValues()
                        Else
                            FlightCompanyDictionary_list.LoadRowValues(FlightCompanyDictionary_list.Recordset)
                        End If
                        ' A view row renders each cell read-only through ListViewValue. An add row
                        ' renders insert inputs with `o` old-value fields, and an edit row renders
                        ' edit inputs.
                        FlightCompanyDictionary.RowType = EW_ROWTYPE_VIEW
                        If FlightCompanyDictionary.CurrentAction = "gridadd" Then FlightCompanyDictionary.RowType = EW_ROWTYPE_ADD
                        ' Posted values are put back only when the insert was cancelled and the
                        ' row is not marked as blank. This way a failed grid insert shows what the
                        ' user typed.
                        If FlightCompanyDictionary.CurrentAction = "gridadd" AndAlso FlightCompanyDictionary.EventCancelled AndAlso Not ObjForm.HasValue("k_blankrow") Then
                            ' RestoreCurrentRowFormValues receives RowIndex, so it puts back the
                            ' posted fields of this row number.
                            FlightCompanyDictionary_list.RestoreCurrentRowFormValues(FlightCompanyDictionary_list.RowIndex)
                        End If
                        If FlightCompanyDictionary.CurrentAction = "gridedit" Then
                            ' Grid edit restores posted values whenever the event was cancelled,
                            ' whether or not the row is marked blank.
                            If FlightCompanyDictionary.EventCancelled Then FlightCompanyDictionary_list.RestoreCurrentRowFormValues(FlightCompanyDictionary_list.RowIndex)
                            ' Inside gridedit, rows whose action is "insert" are rendered as new
                            ' rows (EW_ROWTYPE_ADD). Every other row is rendered as an edit row
                            ' (EW_ROWTYPE_EDIT).
                            If FlightCompanyDictionary_list.RowAction = "insert" Then
                                FlightCompanyDictionary.RowType = EW_ROWTYPE_ADD
                            Else
                                FlightCompanyDictionary.RowType = EW_ROWTYPE_EDIT
                            End If
                        End If
                        If FlightCompanyDictionary.CurrentAction = "gridedit" Then
                            If FlightCompanyDictionary.RowType = EW_ROWTYPE_EDIT OrElse FlightCompanyDictionary.RowType = EW_ROWTYPE_ADD Then
                                If FlightCompanyDictionary.EventCancelled Then FlightCompanyDictionary_list.RestoreCurrentRowFormValues(FlightCompanyDictionary_list.RowIndex)
                            End If
                        End If
                        ' EditRowCnt counts only rows rendered for editing (EW_ROWTYPE_EDIT).
                        If FlightCompanyDictionary.RowType = EW_ROWTYPE_EDIT Then
                            FlightCompanyDictionary_list.EditRowCnt += 1
                        End If
                        If FlightCompanyDictionary.RowType = EW_ROWTYPE_ADD OrElse FlightCompanyDictionary.RowType = EW_ROWTYPE_EDIT Then
                            ' For an inline "edit" action the row is flagged with `this.edit=true`
                            ' and given the edit-row class. Other input rows get the plain mouse
                            ' handlers.
                            If FlightCompanyDictionary.CurrentAction = "edit" Then
                                AspNetMaker9_Travel_System_Centralized.ew_SetAttr(FlightCompanyDictionary.RowAttrs, New String(,) {{"onmouseover", "this.edit=true;ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                                FlightCompanyDictionary.CssClass = "ewTableEditRow"
                            Else
                                AspNetMaker9_Travel_System_Centralized.ew_SetAttr(FlightCompanyDictionary.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                            End If
                            ' data-rowindex and an id of the form `r<n>_FlightCompanyDictionary`
                            ' are set only when RowIndex has a value, which is the case in the
                            ' grid modes.
                            If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(FlightCompanyDictionary_list.RowIndex) Then
                                ' Example: row 3 gets data-rowindex 3 and the id
                                ' "r3_FlightCompanyDictionary".
                                FlightCompanyDictionary.RowAttrs("data-rowindex") = FlightCompanyDictionary_list.RowIndex
                                FlightCompanyDictionary.RowAttrs("id") = "r" & FlightCompanyDictionary_list.RowIndex & "_FlightCompanyDictionary"
                            End If
                        Else
                            AspNetMaker9_Travel_System_Centralized.ew_SetAttr(FlightCompanyDictionary.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                        End If
                        ' Order matters here. RenderRow runs after the row values are loaded or
                        ' restored and after RowType and the row attributes are set, and the cell
                        ' writes below read EditValue, ListViewValue and the attribute strings
                        ' afterwards. RenderListOptions follows it, so the option cells match this
                        ' row.
                        FlightCompanyDictionary_list.RenderRow()
                        FlightCompanyDictionary_list.RenderListOptions()
                        ' Rows marked "delete" or "insertdelete" are not written. Because RecCnt
                        ' was already advanced, the loop still moves on and terminates.
                        If FlightCompanyDictionary_list.RowAction <> "delete" AndAlso FlightCompanyDictionary_list.RowAction <> "insertdelete" Then
                            ' In "F" mode an insert row with no entered values is dropped from the
                            ' output.
                            If FlightCompanyDictionary_list.RowAction = "insert" AndAlso FlightCompanyDictionary.CurrentAction = "F" AndAlso FlightCompanyDictionary_list.EmptyRow() Then
                                ' Continue While drops only this row's output. RecCnt, RowCnt and
                                ' KeyCount already count it, so its number leaves a gap in the row
                                ' anchors.
                                Continue While
                            End If
                            __w.Write(vbCrLf & vbTab & "<tr")
                            ' RowAttributes is written straight after "<tr", so it carries the
                            ' row's attributes, including any id and class set above.
                            __w.Write(FlightCompanyDictionary.RowAttributes)
                            __w.Write(">" & vbCrLf)
                            ' Left option cells come first, in the same order as the header.
                            FlightCompanyDictionary_list.ListOptions.Render("body", "left")
                            If FlightCompanyDictionary.FlightCompanyID.Visible Then
                                __w.Write(vbCrLf & vbTab & vbTab & "<td")
                                __w.Write(FlightCompanyDictionary.FlightCompanyID.CellAttributes)
                                __w.Write(">" & vbCrLf)
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_ADD Then
                                    ' A non-empty SessionValue means the list is limited to one
                                    ' parent company. New rows then take that company's id from a
                                    ' hidden field instead of a text box.
                                    If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(FlightCompanyDictionary.FlightCompanyID.SessionValue) Then
                                        __w.Write(vbCrLf & "<input type=""hidden"" id=""x")
                                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                                        __w.Write("_FlightCompanyID"" name=""x")
                                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                                        __w.Write("_FlightCompanyID"" value=""")
                                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.FlightCompanyID.CurrentValue))
                                        __w.Write(""">" & vbCrLf)
                                    Else
                                        __w.Write(vbCrLf & "<input type=""text"" name=""x")
                                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                                        __w.Write("_FlightCompanyID"" id=""x")
                                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                                        __w.Write("_FlightCompanyID"" size=""30"" value=""")
                                        __w.Write(FlightCompanyDictionary.FlightCompanyID.EditValue)
                                        __w.Write("""")
                                        __w.Write(FlightCompanyDictionary.FlightCompanyID.EditAttributes)
                                        __w.Write(" />" & vbCrLf)
                                    End If
                                    ' The `o`-prefixed hidden fields post the value the row
                                    ' started with, next to the `x`-prefixed current value.
                                    __w.Write(vbCrLf & "<input type=""hidden"" name=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_FlightCompanyID"" id=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_FlightCompanyID"" value=""")
                                    __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.FlightCompanyID.OldValue))
                                    __w.Write(""" />" & vbCrLf)
                                End If
                                ' In edit rows FlightCompanyID is hidden in both branches, so the
                                ' parent company cannot be changed from this grid. Only insert
                                ' rows without a session value get a text box for it.
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_EDIT Then
                                    If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(FlightCompanyDictionary.FlightCompanyID.SessionValue) Then
                                        __w.Write(vbCrLf & "<input type=""hidden"" id=""x")
                                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                                        __w.Write("_FlightCompanyID"" name=""x")
                                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                                        __w.Write("_FlightCompanyID"" value=""")
                                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.FlightCompanyID.CurrentValue))
                                        __w.Write(""">" & vbCrLf)
                                    Else
                                        __w.Write(vbCrLf & "<input type=""hidden"" name=""x")
                                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                                        __w.Write("_FlightCompanyID"" id=""x")
                                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                                        __w.Write("_FlightCompanyID"" value=""")
                                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.FlightCompanyID.CurrentValue))
                                        __w.Write(""" />" & vbCrLf)
                                    End If
                                End If
                                ' View rows show ListViewValue inside a div that carries the
                                ' field's ViewAttributes. Every column repeats this pattern.
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_VIEW Then
                                    __w.Write(vbCrLf & "<div")
                                    __w.Write(FlightCompanyDictionary.FlightCompanyID.ViewAttributes)
                                    __w.Write(">")
                                    __w.Write(FlightCompanyDictionary.FlightCompanyID.ListViewValue)
                                    __w.Write("</div>" & vbCrLf)
                                End If
                                ' The anchor and the DictionaryID key inputs below are written
                                ' only inside the FlightCompanyID cell. If FlightCompanyID.Visible
                                ' is False, the rows get no `_row_N` anchor, insert rows post no
                                ' `o<n>_DictionaryID` and edit rows post no `x<n>_DictionaryID`.
                                __w.Write(vbCrLf & "<a name=""")
                                ' The anchor name is PageObjName, then "_row_", then RowCnt.
                                ' RowCnt counts every row from StartRec onward, dropped rows
                                ' included. So if row 2 is marked "delete", the anchors written
                                ' are _row_1 and _row_3.
                                __w.Write(FlightCompanyDictionary_list.PageObjName & "_row_" & FlightCompanyDictionary_list.RowCnt)
                                __w.Write(""" id=""")
                                __w.Write(FlightCompanyDictionary_list.PageObjName & "_row_" & FlightCompanyDictionary_list.RowCnt)
                                __w.Write("""></a>" & vbCrLf)
                                ' Insert rows post only the old key, in o<n>_DictionaryID. Edit
                                ' rows post the current DictionaryID in x<n>_DictionaryID, so each
                                ' posted edit row carries its record's key.
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_ADD Then
                                    __w.Write(vbCrLf & "<input type=""hidden"" name=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_DictionaryID"" id=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_DictionaryID"" value=""")
                                    __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.DictionaryID.OldValue))
                                    __w.Write(""" />" & vbCrLf)
                                End If
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_EDIT Then
                                    __w.Write(vbCrLf & "<input type=""hidden"" name=""x")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_DictionaryID"" id=""x")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_DictionaryID"" value=""")
                                    __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.DictionaryID.CurrentValue))
                                    __w.Write(""" />" & vbCrLf)
                                End If
                                __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                            End If
                            If FlightCompanyDictionary.LanguageID.Visible Then
                                __w.Write(vbCrLf & vbTab & vbTab & "<td")
                                __w.Write(FlightCompanyDictionary.LanguageID.CellAttributes)
                                __w.Write(">" & vbCrLf)
                                ' LanguageID gets a text box 30 wide in both insert and edit rows.
                                ' The input name x<n>_LanguageID is what the client validation
                                ' script looks up.
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_ADD Then
                                    __w.Write(vbCrLf & "<input type=""text"" name=""x")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_LanguageID"" id=""x")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_LanguageID"" size=""30"" value=""")
                                    __w.Write(FlightCompanyDictionary.LanguageID.EditValue)
                                    __w.Write("""")
                                    __w.Write(FlightCompanyDictionary.LanguageID.EditAttributes)
                                    __w.Write(" />" & vbCrLf & "<input type=""hidden"" name=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_LanguageID"" id=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_LanguageID"" value=""")
                                    __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.LanguageID.OldValue))
                                    __w.Write(""" />" & vbCrLf)
                                End If
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_EDIT Then
                                    __w.Write(vbCrLf & "<input type=""text"" name=""x")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_LanguageID"" id=""x")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_LanguageID"" size=""30"" value=""")
                                    __w.Write(FlightCompanyDictionary.LanguageID.EditValue)
                                    __w.Write("""")
                                    __w.Write(FlightCompanyDictionary.LanguageID.EditAttributes)
                                    __w.Write(" />" & vbCrLf)
                                End If
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_VIEW Then
                                    __w.Write(vbCrLf & "<div")
                                    __w.Write(FlightCompanyDictionary.LanguageID.ViewAttributes)
                                    __w.Write(">")
                                    __w.Write(FlightCompanyDictionary.LanguageID.ListViewValue)
                                    __w.Write("</div>" & vbCrLf)
                                End If
                                __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                            End If
                            If FlightCompanyDictionary.zName.Visible Then
                                __w.Write(vbCrLf & vbTab & vbTab & "<td")
                                __w.Write(FlightCompanyDictionary.zName.CellAttributes)
                                __w.Write(">" & vbCrLf)
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_ADD Then
                                    ' zName is edited in a 35×4 textarea. Its old value travels in
                                    ' a hidden input, so ew_HtmlEncode is applied to it there.
                                    __w.Write(vbCrLf & "<textarea name=""x")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_zName"" id=""x")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_zName"" cols=""35"" rows=""4""")
                                    __w.Write(FlightCompanyDictionary.zName.EditAttributes)
                                    __w.Write(">")
                                    __w.Write(FlightCompanyDictionary.zName.EditValue)
                                    __w.Write("</textarea>" & vbCrLf & "<input type=""hidden"" name=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_zName"" id=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_zName"" value=""")
                                    __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.zName.OldValue))
                                    __w.Write(""" />" & vbCrLf)
                                End If
                                ' Edit rows get the same textarea as insert rows, but no "o"
                                ' field.
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_EDIT Then
                                    __w.Write(vbCrLf & "<textarea name=""x")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_zName"" id=""x")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_zName"" cols=""35"" rows=""4""")
                                    __w.Write(FlightCompanyDictionary.zName.EditAttributes)
                                    __w.Write(">")
                                    __w.Write(FlightCompanyDictionary.zName.EditValue)
                                    __w.Write("</textarea>" & vbCrLf)
                                End If
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_VIEW Then
                                    __w.Write(vbCrLf & "<div")
                                    __w.Write(FlightCompanyDictionary.zName.ViewAttributes)
                                    __w.Write(">")
                                    __w.Write(FlightCompanyDictionary.zName.ListViewValue)
                                    __w.Write("</div>" & vbCrLf)
                                End If
                                __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                            End If
                            If FlightCompanyDictionary.UserID_Add.Visible Then
                                __w.Write(vbCrLf & vbTab & vbTab & "<td")
                                __w.Write(FlightCompanyDictionary.UserID_Add.CellAttributes)
                                __w.Write(">" & vbCrLf)
                                ' The audit columns UserID_Add, Date_Add, UserID_Edit and
                                ' Date_Edit have no input in insert or edit rows. Insert rows post
                                ' only their old values back.
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_ADD Then
                                    __w.Write(vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_UserID_Add"" id=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_UserID_Add"" value=""")
                                    __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.UserID_Add.OldValue))
                                    __w.Write(""" />" & vbCrLf)
                                End If
                                ' In edit rows each audit cell holds only a non-breaking space, so
                                ' none of these columns is posted for them.
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_EDIT Then __w.Write(vbCrLf & "&nbsp;" & vbCrLf)
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_VIEW Then
                                    __w.Write(vbCrLf & "<div")
                                    __w.Write(FlightCompanyDictionary.UserID_Add.ViewAttributes)
                                    __w.Write(">")
                                    __w.Write(FlightCompanyDictionary.UserID_Add.ListViewValue)
                                    __w.Write("</div>" & vbCrLf)
                                End If
                                __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                            End If
                            If FlightCompanyDictionary.Date_Add.Visible Then
                                __w.Write(vbCrLf & vbTab & vbTab & "<td")
                                __w.Write(FlightCompanyDictionary.Date_Add.CellAttributes)
                                __w.Write(">" & vbCrLf)
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_ADD Then
                                    ' `fo` holds the old date formatted with ew_FormatDateTime,
                                    ' next to the raw old value in `o`.
                                    __w.Write(vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""fo")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_Date_Add"" id=""fo")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_Date_Add"" value=""")
                                    __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(AspNetMaker9_Travel_System_Centralized.ew_FormatDateTime(FlightCompanyDictionary.Date_Add.OldValue, 11)))
                                    __w.Write(""" />" & vbCrLf & "<input type=""hidden"" name=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_Date_Add"" id=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_Date_Add"" value=""")
                                    __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.Date_Add.OldValue))
                                    __w.Write(""" />" & vbCrLf)
                                End If
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_EDIT Then __w.Write(vbCrLf & "&nbsp;" & vbCrLf)
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_VIEW Then
                                    __w.Write(vbCrLf & "<div")
                                    __w.Write(FlightCompanyDictionary.Date_Add.ViewAttributes)
                                    __w.Write(">")
                                    __w.Write(FlightCompanyDictionary.Date_Add.ListViewValue)
                                    __w.Write("</div>" & vbCrLf)
                                End If
                                __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                            End If
                            If FlightCompanyDictionary.UserID_Edit.Visible Then
                                __w.Write(vbCrLf & vbTab & vbTab & "<td")
                                __w.Write(FlightCompanyDictionary.UserID_Edit.CellAttributes)
                                __w.Write(">" & vbCrLf)
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_ADD Then
                                    __w.Write(vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_UserID_Edit"" id=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_UserID_Edit"" value=""")
                                    __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.UserID_Edit.OldValue))
                                    __w.Write(""" />" & vbCrLf)
                                End If
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_EDIT Then __w.Write(vbCrLf & "&nbsp;" & vbCrLf)
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_VIEW Then
                                    __w.Write(vbCrLf & "<div")
                                    __w.Write(FlightCompanyDictionary.UserID_Edit.ViewAttributes)
                                    __w.Write(">")
                                    __w.Write(FlightCompanyDictionary.UserID_Edit.ListViewValue)
                                    __w.Write("</div>" & vbCrLf)
                                End If
                                __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                            End If
                            If FlightCompanyDictionary.Date_Edit.Visible Then
                                __w.Write(vbCrLf & vbTab & vbTab & "<td")
                                __w.Write(FlightCompanyDictionary.Date_Edit.CellAttributes)
                                __w.Write(">" & vbCrLf)
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_ADD Then
                                    __w.Write(vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""fo")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_Date_Edit"" id=""fo")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_Date_Edit"" value=""")
                                    __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(AspNetMaker9_Travel_System_Centralized.ew_FormatDateTime(FlightCompanyDictionary.Date_Edit.OldValue, 11)))
                                    __w.Write(""" />" & vbCrLf & "<input type=""hidden"" name=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_Date_Edit"" id=""o")
                                    __w.Write(FlightCompanyDictionary_list.RowIndex)
                                    __w.Write("_Date_Edit"" value=""")
                                    __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.Date_Edit.OldValue))
                                    __w.Write(""" />" & vbCrLf)
                                End If
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_EDIT Then __w.Write(vbCrLf & "&nbsp;" & vbCrLf)
                                If FlightCompanyDictionary.RowType = EW_ROWTYPE_VIEW Then
                                    __w.Write(vbCrLf & "<div")
                                    __w.Write(FlightCompanyDictionary.Date_Edit.ViewAttributes)
                                    __w.Write(">")
                                    __w.Write(FlightCompanyDictionary.Date_Edit.ListViewValue)
                                    __w.Write("</div>" & vbCrLf)
                                End If
                                __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                            End If
                            ' Right option cells close the row, mirroring the header.
                            FlightCompanyDictionary_list.ListOptions.Render("body", "right")
                            __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
                        End If
                    End If
                End While
                ' A single template row follows the data rows in both grid modes. It has default
                ' values and input fields for every visible column.
                If FlightCompanyDictionary.CurrentAction = "gridadd" OrElse FlightCompanyDictionary.CurrentAction = "gridedit" Then
                    ' From here RowIndex holds the literal text "$rowindex$" instead of a number.
                    ' Every name and id in the template row carries that token, for example
                    ' `x$rowindex$_LanguageID`.
                    FlightCompanyDictionary_list.RowIndex = "$rowindex$"
                    ' The template row is filled from defaults, not from a record.
                    FlightCompanyDictionary_list.LoadDefaultValues()
                    ' The template row starts from cleared attributes and an empty style, so
                    ' nothing from the last data row carries into it.
                    FlightCompanyDictionary.ResetAttrs()
                    AspNetMaker9_Travel_System_Centralized.ew_SetAttr(FlightCompanyDictionary.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                    FlightCompanyDictionary.CssStyle = ""
                    AspNetMaker9_Travel_System_Centralized.ew_SetAttr(FlightCompanyDictionary.RowAttrs, New String(,) {{"onmouseover", "this.edit=true;ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                    ' RowIndex holds the token here, so data-rowindex becomes "$rowindex$" and the
                    ' id "r$rowindex$_FlightCompanyDictionary". The id is overwritten after
                    ' RenderRow.
                    If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(FlightCompanyDictionary_list.RowIndex) Then
                        FlightCompanyDictionary.RowAttrs("data-rowindex") = FlightCompanyDictionary_list.RowIndex
                        FlightCompanyDictionary.RowAttrs("id") = "r" & FlightCompanyDictionary_list.RowIndex & "_FlightCompanyDictionary"
                    End If
                    ' The template is always rendered as an insert row.
                    FlightCompanyDictionary.RowType = EW_ROWTYPE_ADD
                    ' RenderRow and RenderListOptions run with the add row type and default
                    ' values, just as for an insert row.
                    FlightCompanyDictionary_list.RenderRow()
                    FlightCompanyDictionary_list.RenderListOptions()
                    ' The id is set last, after RenderRow, so the template row ends up with
                    ' "r0_FlightCompanyDictionary" whatever was set before. Real rows are numbered
                    ' from 1, so 0 cannot clash with them.
                    FlightCompanyDictionary.RowAttrs("id") = "r0_FlightCompanyDictionary"
                    ' ewTemplate is appended to any existing class, not written over it, so
                    ' classes set by RenderRow stay on the template row.
                    FlightCompanyDictionary.RowAttrs("class") = AspNetMaker9_Travel_System_Centralized.ew_AppendClass(Convert.ToString(FlightCompanyDictionary.RowAttrs("class")), "ewTemplate")
                    __w.Write(vbCrLf & vbTab & "<tr")
                    __w.Write(FlightCompanyDictionary.RowAttributes)
                    __w.Write(">" & vbCrLf)
                    FlightCompanyDictionary_list.ListOptions.Render("body", "left")
                    ' Template cells are opened with a plain <td>, without the CellAttributes that
                    ' data rows use.
                    If FlightCompanyDictionary.FlightCompanyID.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                        If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(FlightCompanyDictionary.FlightCompanyID.SessionValue) Then
                            __w.Write(vbCrLf & "<input type=""hidden"" id=""x")
                            __w.Write(FlightCompanyDictionary_list.RowIndex)
                            __w.Write("_FlightCompanyID"" name=""x")
                            __w.Write(FlightCompanyDictionary_list.RowIndex)
                            __w.Write("_FlightCompanyID"" value=""")
                            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.FlightCompanyID.CurrentValue))
                            __w.Write(""">" & vbCrLf)
                        Else
                            __w.Write(vbCrLf & "<input type=""text"" name=""x")
                            __w.Write(FlightCompanyDictionary_list.RowIndex)
                            __w.Write("_FlightCompanyID"" id=""x")
                            __w.Write(FlightCompanyDictionary_list.RowIndex)
                            __w.Write("_FlightCompanyID"" size=""30"" value=""")
                            __w.Write(FlightCompanyDictionary.FlightCompanyID.EditValue)
                            __w.Write("""")
                            __w.Write(FlightCompanyDictionary.FlightCompanyID.EditAttributes)
                            __w.Write(" />" & vbCrLf)
                        End If
                        __w.Write(vbCrLf & "<input type=""hidden"" name=""o")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_FlightCompanyID"" id=""o")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_FlightCompanyID"" value=""")
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.FlightCompanyID.OldValue))
                        __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    If FlightCompanyDictionary.LanguageID.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "<input type=""text"" name=""x")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_LanguageID"" id=""x")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_LanguageID"" size=""30"" value=""")
                        __w.Write(FlightCompanyDictionary.LanguageID.EditValue)
                        __w.Write("""")
                        __w.Write(FlightCompanyDictionary.LanguageID.EditAttributes)
                        __w.Write(" />" & vbCrLf & "<input type=""hidden"" name=""o")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_LanguageID"" id=""o")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_LanguageID"" value=""")
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.LanguageID.OldValue))
                        __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    If FlightCompanyDictionary.zName.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "<textarea name=""x")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_zName"" id=""x")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_zName"" cols=""35"" rows=""4""")
                        __w.Write(FlightCompanyDictionary.zName.EditAttributes)
                        __w.Write(">")
                        __w.Write(FlightCompanyDictionary.zName.EditValue)
                        __w.Write("</textarea>" & vbCrLf & "<input type=""hidden"" name=""o")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_zName"" id=""o")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_zName"" value=""")
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.zName.OldValue))
                        __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    ' In the template, each audit column holds only a space and its "o" field.
                    If FlightCompanyDictionary.UserID_Add.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""o")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_UserID_Add"" id=""o")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_UserID_Add"" value=""")
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.UserID_Add.OldValue))
                        __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    If FlightCompanyDictionary.Date_Add.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""o")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_Date_Add"" id=""o")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_Date_Add"" value=""")
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.Date_Add.OldValue))
                        __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    If FlightCompanyDictionary.UserID_Edit.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""o")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_UserID_Edit"" id=""o")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_UserID_Edit"" value=""")
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.UserID_Edit.OldValue))
                        __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    If FlightCompanyDictionary.Date_Edit.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""o")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_Date_Edit"" id=""o")
                        __w.Write(FlightCompanyDictionary_list.RowIndex)
                        __w.Write("_Date_Edit"" value=""")
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(FlightCompanyDictionary.Date_Edit.OldValue))
                        __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    FlightCompanyDictionary_list.ListOptions.Render("body", "right")
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
                End If
                ' Closes the body and the grid table opened under the TotalRecs test.
                __w.Write(vbCrLf & "</tbody>" & vbCrLf & "</table>" & vbCrLf)
            End If
            If FlightCompanyDictionary.CurrentAction = "gridadd" Then
                ' a_list tells the postback to insert the grid rows. key_count tells it how many
                ' row indexes to read from the form.
                __w.Write(vbCrLf & "<input type=""hidden"" name=""a_list"" id=""a_list"" value=""gridinsert"" />" & vbCrLf & "<input type=""hidden"" name=""key_count"" id=""key_count"" value=""")
                ' On the next post, key_count is read before the loop and becomes StopRec, so the
                ' grid renders the same number of rows again.
                __w.Write(FlightCompanyDictionary_list.KeyCount)
                __w.Write(""" />" & vbCrLf)
                ' MultiSelectKey is written as it is, right after the hidden fields.
                __w.Write(FlightCompanyDictionary_list.MultiSelectKey)
                __w.Write(vbCrLf)
            End If
            If FlightCompanyDictionary.CurrentAction = "gridedit" Then
                ' Same as grid add, but the posted rows are applied as updates.
                __w.Write(vbCrLf & "<input type=""hidden"" name=""a_list"" id=""a_list"" value=""gridupdate"" />" & vbCrLf & "<input type=""hidden"" name=""key_count"" id=""key_count"" value=""")
                __w.Write(FlightCompanyDictionary_list.KeyCount)
                __w.Write(""" />" & vbCrLf)
                __w.Write(FlightCompanyDictionary_list.MultiSelectKey)
                __w.Write(vbCrLf)
            End If
            ' Closes the gmp_FlightCompanyDictionary panel and the grid form.
            __w.Write(vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf)
            ' The recordset is released once the rows are written. The lower panel that follows
            ' uses only counts held on FlightCompanyDictionary_list.
            If FlightCompanyDictionary_list.Recordset IsNot Nothing Then
                ' The recordset is closed first and then disposed.
                FlightCompanyDictionary_list.Recordset.Close()
                FlightCompanyDictionary_list.Recordset.Dispose()
            End If
            ' The lower panel repeats the pager and links and is written only when there are
            ' records and the page is not being exported.
            If FlightCompanyDictionary_list.TotalRecs > 0 Then
                If AspNetMaker9_Travel_System_Centralized.ew_Empty(FlightCompanyDictionary.Export) Then
                    __w.Write(vbCrLf & "<div class=""ewGridLowerPanel"">" & vbCrLf)
                    ' The lower panel mirrors the upper one: the pager appears only outside the
                    ' grid modes, and the link rules are the same. A change to either panel's
                    ' conditions usually belongs in both.
                    If FlightCompanyDictionary.CurrentAction <> "gridadd" AndAlso FlightCompanyDictionary.CurrentAction <> "gridedit" Then
                        __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                        ' This normally finds the pager built in the upper panel, since both
                        ' panels need an empty Export and a non-grid action. A new pager is built
                        ' only when none exists yet.
                        If FlightCompanyDictionary_list.Pager Is Nothing Then FlightCompanyDictionary_list.Pager = New AspNetMaker9_Travel_System_Centralized.cPrevNextPager(FlightCompanyDictionary_list.StartRec, FlightCompanyDictionary_list.DisplayRecs, FlightCompanyDictionary_list.TotalRecs)
                        If FlightCompanyDictionary_list.Pager.RecordCount > 0 Then
                            __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("Page"))
                            __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                            If FlightCompanyDictionary_list.Pager.FirstButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(FlightCompanyDictionary_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(FlightCompanyDictionary_list.Pager.FirstButton.Start)
                                __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerFirst"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerFirst"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                            If FlightCompanyDictionary_list.Pager.PrevButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(FlightCompanyDictionary_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(FlightCompanyDictionary_list.Pager.PrevButton.Start)
                                __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerPrevious"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerPrevious"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                            __w.Write("pageno")
                            __w.Write(""" id=""")
                            __w.Write("pageno")
                            __w.Write(""" value=""")
                            __w.Write(FlightCompanyDictionary_list.Pager.CurrentPage)
                            __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                            If FlightCompanyDictionary_list.Pager.NextButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(FlightCompanyDictionary_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(FlightCompanyDictionary_list.Pager.NextButton.Start)
                                __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerNext"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerNext"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                            If FlightCompanyDictionary_list.Pager.LastButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(FlightCompanyDictionary_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(FlightCompanyDictionary_list.Pager.LastButton.Start)
                                __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerLast"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerLast"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                            __w.Write(Language.Phrase("Of"))
                            __w.Write("&nbsp;")
                            __w.Write(FlightCompanyDictionary_list.Pager.PageCount)
                            __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("Record"))
                            __w.Write("&nbsp;")
                            __w.Write(FlightCompanyDictionary_list.Pager.FromIndex)
                            __w.Write("&nbsp;")
                            __w.Write(Language.Phrase("To"))
                            __w.Write("&nbsp;")
                            __w.Write(FlightCompanyDictionary_list.Pager.ToIndex)
                            __w.Write("&nbsp;")
                            __w.Write(Language.Phrase("Of"))
                            __w.Write("&nbsp;")
                            __w.Write(FlightCompanyDictionary_list.Pager.RecordCount)
                            __w.Write("</span>" & vbCrLf)
                        Else
                            If Security.CanList Then
                                If FlightCompanyDictionary_list.SearchWhere = "0=101" Then
                                    __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                    __w.Write(Language.Phrase("EnterSearchCriteria"))
                                    __w.Write("</span>" & vbCrLf & vbTab)
                                Else
                                    __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                    __w.Write(Language.Phrase("NoRecord"))
                                    __w.Write("</span>" & vbCrLf & vbTab)
                                End If
                            Else
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("NoPermission"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            End If
                        End If
                        __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                        If FlightCompanyDictionary_list.TotalRecs > 0 Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                            __w.Write(Language.Phrase("RecordsPerPage"))
                            __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""FlightCompanyDictionary"" />" & vbCrLf & "<select name=""")
                            __w.Write("RecPerPage")
                            __w.Write(""" id=""")
                            __w.Write("RecPerPage")
                            __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                            If FlightCompanyDictionary_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                            __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                            If FlightCompanyDictionary_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                            __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                            If FlightCompanyDictionary_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                            __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                        End If
                        __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                    ' The same link rules as in the upper panel apply here: Add and Grid Add need
                    ' CanAdd, Grid Edit needs CanEdit and at least one record.
                    If FlightCompanyDictionary.CurrentAction <> "gridadd" AndAlso FlightCompanyDictionary.CurrentAction <> "gridedit" Then
                        If Security.CanAdd Then
                            __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                            __w.Write(FlightCompanyDictionary_list.AddUrl)
                            __w.Write(""">")
                            __w.Write(Language.Phrase("AddLink"))
                            __w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "<a class=""ewGridLink"" href=""")
                            __w.Write(FlightCompanyDictionary_list.GridAddUrl)
                            __w.Write(""">")
                            __w.Write(Language.Phrase("GridAddLink"))
                            __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                        End If
                        If Security.CanEdit Then
                            If FlightCompanyDictionary_list.TotalRecs > 0 Then
                                __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                                __w.Write(FlightCompanyDictionary_list.GridEditUrl)
                                __w.Write(""">")
                                __w.Write(Language.Phrase("GridEditLink"))
                                __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                            End If
                        End If
                    Else
                        If FlightCompanyDictionary.CurrentAction = "gridadd" Then
                            If FlightCompanyDictionary.AllowAddDeleteRow Then
                                __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""javascript:void(0);"" onclick=""ew_AddGridRow(this);"">")
                                __w.Write(Language.Phrase("AddBlankRow"))
                                __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                            End If
                            __w.Write(vbCrLf & "<a class=""ewGridLink"" href="""" onclick=""return ew_SubmitForm(FlightCompanyDictionary_list, ew_GetForm('fFlightCompanyDictionarylist'));"">")
                            __w.Write(Language.Phrase("GridInsertLink"))
                            __w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "<a class=""ewGridLink"" href=""")
                            __w.Write(FlightCompanyDictionary_list.PageUrl)
                            __w.Write("a=cancel"">")
                            __w.Write(Language.Phrase("GridCancelLink"))
                            __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                        End If
                        If FlightCompanyDictionary.CurrentAction = "gridedit" Then
                            If FlightCompanyDictionary.AllowAddDeleteRow Then
                                If Security.CanAdd Then
                                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""javascript:void(0);"" onclick=""ew_AddGridRow(this);"">")
                                    __w.Write(Language.Phrase("AddBlankRow"))
                                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                                End If
                            End If
                            __w.Write(vbCrLf & "<a class=""ewGridLink"" href="""" onclick=""return ew_SubmitForm(FlightCompanyDictionary_list, ew_GetForm('fFlightCompanyDictionarylist'));"">")
                            __w.Write(Language.Phrase("GridSaveLink"))
                            __w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "<a class=""ewGridLink"" href=""")
                            __w.Write(FlightCompanyDictionary_list.PageUrl)
                            __w.Write("a=cancel"">")
                            __w.Write(Language.Phrase("GridCancelLink"))
                            __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                        End If
                    End If
                    __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
                End If
            End If
            ' Closes the outer grid table opened before the upper panel. It is written in every
            ' mode, exports included.
            __w.Write(vbCrLf & "</td></tr></table>" & vbCrLf)
            ' ShowPageFooter runs after the grid table is closed.
            FlightCompanyDictionary_list.ShowPageFooter()
            ' The startup script block is written only on screen, and its body holds only
            ' comments.
            If AspNetMaker9_Travel_System_Centralized.ew_Empty(FlightCompanyDictionary.Export) Then
                __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
            End If
        End Sub

        ''' <summary>
        ''' Called from FrameworkInitialize with the page itself as __ctrl. It sets the code page
        ''' and master page, initializes the culture, registers the Content template, and adds one
        ''' literal line break as a direct child of the page.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As FlightCompanyDictionarylist)
            ' 65001 is the UTF-8 code page, which matches the WriteUTF8ResourceString calls used
            ' for output.
            __ctrl.CodePage = 65001
            ' masterpage.master is a relative path and matches the ~/Admin/masterpage.master entry
            ' in the dependency list.
            __ctrl.MasterPageFile = "masterpage.master"
            ' InitializeCulture runs after the code page and master page are set and before the
            ' content template is registered.
            Me.InitializeCulture()
            ' The Content template fills the master page placeholder of the same name, and
            ' __BuildControlContent builds it.
            Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent)))
            Dim __parser As System.Web.UI.IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        ''' <summary>
        ''' Runs for every instance in this order: base setup, the shared string resource, the
        ''' control tree, then the shared file dependencies. The shared values come from the
        ''' constructor, which runs before this method on the same instance.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The string resource must be attached before anything is rendered, because the
            ' WriteUTF8ResourceString calls read ranges from it.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            ' Uses the wrapped list built once in the constructor, so every instance depends on
            ' the same eight files.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' This value identifies the page type to the framework, which uses it in view state
            ' checks, so it must stay the same for a given page.
            Return 1711603386
        End Function

        ''' <summary>
        ''' Only forwards to the base class. The page lifecycle, including FrameworkInitialize and
        ''' the render delegate set in __BuildControlContent, runs inside that call.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
