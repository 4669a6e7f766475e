Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Table Company_About
    Public Class cCompany_About
        Inherits cTable

        ''' <summary>
        ''' AddField fills these in the constructor; AboutID is the only key field.
        ''' </summary>
        Public AboutID, CompanyID, Title_Unused, Sort, Show, ApplicationIDs, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New("Company_About", "Company About")
            AboutID = AddField("AboutID", "About ID")
            KeyFields.Add(AboutID)
            CompanyID = AddField("CompanyID", "Company")
            Title_Unused = AddField("Title_Unused", "Title")
            Sort = AddField("Sort", "Sort")
            Sort.FldErrMsg = "Incorrect integer - Sort"
            Show = AddField("Show", "Show")
            ApplicationIDs = AddField("ApplicationIDs", "Applications")
            UserID_Add = AddField("UserID_Add", "Added By")
            Date_Add = AddField("Date_Add", "Date Added")
            UserID_Edit = AddField("UserID_Edit", "Edited By")
            Date_Edit = AddField("Date_Edit", "Date Edited")
        End Sub

        ' Page of the current detail table for this record
        Public ReadOnly Property DetailUrl() As String
            Get
                ' Only the translations detail table has a page here: its list gets this table's
                ' TableVar as master and the URL-encoded AboutID as key, and any other detail
                ' table falls back to ReturnUrl.
                If CurrentDetailTable = "Company_AboutDictionary" Then Return "Company_AboutDictionarylist.aspx?showmaster=" & TableVar & "&AboutID=" & ew_UrlEncode(AboutID.CurrentValue)
                Return ReturnUrl
            End Get
        End Property
    End Class

    ' Table Users
    Public Class cUsers
        Inherits cTable

        ''' <summary>
        ''' This table object declares no fields of its own.
        ''' </summary>
        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New("Users", "Users")
        End Sub
    End Class

End Class
