Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Table FlightCompanyDictionary
    Public Class cFlightCompanyDictionary
        Inherits cTable

        Public DictionaryID, FlightCompanyID, LanguageID, zName, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField
        Public GridAddRowCount As Integer = 5
        Public AllowAddDeleteRow As Boolean = True
        Public TableCustomInnerHtml As String = ""

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New("FlightCompanyDictionary", "Flight Company Names")
            DictionaryID = AddField("DictionaryID", "Dictionary ID")
            KeyFields.Add(DictionaryID)
            FlightCompanyID = AddField("FlightCompanyID", "Flight Company")
            LanguageID = AddField("LanguageID", "Language")
            zName = AddField("Name", "Name", "zName")
            UserID_Add = AddField("UserID_Add", "Added By")
            Date_Add = AddField("Date_Add", "Date Added")
            UserID_Edit = AddField("UserID_Edit", "Edited By")
            Date_Edit = AddField("Date_Edit", "Date Edited")
        End Sub

        Public Function SortUrl(ByVal fld As cField) As String
            Return ""
        End Function
    End Class

    ' Table FlightCompany
    Public Class cFlightCompany
        Inherits cTable

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New("FlightCompany", "Flight Company")
        End Sub
    End Class

End Class
