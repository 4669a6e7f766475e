Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Table FlightCompanyDictionary (detail of FlightCompany)
    Public Class cFlightCompanyDictionary
        Inherits cTable

        ''' <summary>
        ''' zName holds the column Name; SetUpSort orders by FldName, so sorting it gives [Name].
        ''' </summary>
        Public DictionaryID, FlightCompanyID, LanguageID, zName, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField
        Public GridAddRowCount As Integer = 5
        Public AllowAddDeleteRow As Boolean = True
        Public TableCustomInnerHtml As String = ""

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New("FlightCompanyDictionary", "Flight Company Names")
            ExportAll = True
            DictionaryID = AddField("DictionaryID", "Dictionary ID")
            KeyFields.Add(DictionaryID)
            FlightCompanyID = AddField("FlightCompanyID", "Flight Company")
            FlightCompanyID.FldErrMsg = "Incorrect integer - Flight Company"
            LanguageID = AddField("LanguageID", "Language")
            LanguageID.FldErrMsg = "Incorrect integer - Language"
            zName = AddField("Name", "Name", "zName")
            UserID_Add = AddField("UserID_Add", "Added By")
            Date_Add = AddField("Date_Add", "Date Added")
            UserID_Edit = AddField("UserID_Edit", "Edited By")
            Date_Edit = AddField("Date_Edit", "Date Edited")
        End Sub

        ' URL that sorts by the column, ascending first, then descending ("" in grid modes and exports)
        Public Function SortUrl(ByVal fld As cField) As String
            ' No sort links while a grid action is set or an export is running.
            If ew_NotEmpty(CurrentAction) OrElse ew_NotEmpty(Export) Then Return ""
            ' Substring(2) drops the "x_" prefix that SetUpSort puts back; the link asks for DESC
            ' only when the column is ascending now, so an unsorted or descending column links to
            ' ASC.
            Return ew_CurrentPage() & "?order=" & ew_UrlEncode(fld.FldVar.Substring(2)) & "&ordertype=" & If(fld.Sort = "ASC", "DESC", "ASC")
        End Function

        ' Sort by the column named fldVar (without "x_"; other columns lose their sort), then
        ' order the SQL by the session-kept sort and the key
        Public Sub SetUpSort(ByVal fldVar As String, ByVal orderType As String)
            ' An unknown or empty name, as when no order is posted, leaves every column's Sort
            ' unchanged; any orderType other than DESC means ASC.
            If Fields.Exists(Function(f) f.FldVar = "x_" & fldVar) Then
                For Each fld As cField In Fields
                    fld.Sort = If(fld.FldVar = "x_" & fldVar, If(orderType = "DESC", "DESC", "ASC"), "")
                Next
            End If
            SqlOrderBy = ""
            For Each fld As cField In Fields
                ' With Name set to DESC the result is "[Name] DESC, [DictionaryID] ASC"; with no
                ' sorted column the order is just the key, so rows with equal values keep a fixed
                ' order across pages.
                If fld.Sort = "ASC" OrElse fld.Sort = "DESC" Then SqlOrderBy = "[" & fld.FldName & "] " & fld.Sort & ", "
            Next
            SqlOrderBy &= "[DictionaryID] ASC"
        End Sub
    End Class

    ' Table FlightCompany (master of FlightCompanyDictionary)
    Public Class cFlightCompany
        Inherits cTable

        Public FlightCompanyID, Name_Unused As cField

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New("FlightCompany", "Flight Company")
            FlightCompanyID = AddField("FlightCompanyID", "Flight Company ID")
            KeyFields.Add(FlightCompanyID)
            Name_Unused = AddField("Name_Unused", "Name")
        End Sub
    End Class

End Class
