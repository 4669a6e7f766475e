Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Table Company_AboutDictionary (detail of Company_About)
    Public Class cCompany_AboutDictionary
        Inherits cTable

        Public DictionaryID, AboutID, LanguageID, Title, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField
        Public DetailEdit As Boolean = True

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New("Company_AboutDictionary", "Translations")
            DictionaryID = AddField("DictionaryID", "Dictionary ID")
            KeyFields.Add(DictionaryID)
            AboutID = AddField("AboutID", "About ID")
            LanguageID = AddField("LanguageID", "Language")
            Title = AddField("Title", "Title")
            UserID_Add = AddField("UserID_Add", "Added By")
            Date_Add = AddField("Date_Add", "Date Added")
            UserID_Edit = AddField("UserID_Edit", "Edited By")
            Date_Edit = AddField("Date_Edit", "Date Edited")
        End Sub

        ' Query string for the detail grid page
        Public ReadOnly Property DetailParms() As String
            Get
                Return "showmaster=Company_About"
            End Get
        End Property
    End Class

    ' Grid page object of Company_AboutDictionarygrid.aspx
    Public Class cCompany_AboutDictionary_grid
        Inherits AspNetMakerPage

        Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
        End Sub

        Public Sub ValidateGridForm()
        End Sub

        Public Function GridUpdate() As Boolean
            Return True
        End Function

        Public Sub Dispose()
        End Sub
    End Class

End Class
