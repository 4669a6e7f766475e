Partial Public Class FlightCompanyDictionarylist
    Inherits AspNetMaker9_Travel_System_Centralized

    Public FlightCompanyDictionary_list As cFlightCompanyDictionary_list
    Protected MasterTable_FlightCompany As FlightCompanymaster

    Public Class cFlightCompanyDictionary_list
        Inherits AspNetMakerPage
        Public DbMasterFilter As String = ""
        Public MasterRecordExists As Boolean
        Public ExportOptions As New cListOptions()
        Public ListOptions As New cListOptions()
        Public StartRec, DisplayRecs, TotalRecs, StopRec, KeyCount, RecCnt, RowCnt, EditRowCnt As Integer
        Public Recordset As SqlDataReader
        Public Pager As cPrevNextPager
        Public PageUrl As String = ""
        Public SearchWhere As String = ""
        Public AddUrl, GridAddUrl, GridEditUrl, RowAction, MultiSelectKey As String
        Public RowIndex As Object
        Public Function LoadRecordset() As SqlDataReader
            Return Nothing
        End Function
        Public Sub SetUpStartRec()
        End Sub
        Public Sub ShowPageHeader()
        End Sub
        Public Sub ShowMessage()
        End Sub
        Public Sub ShowPageFooter()
        End Sub
        Public Sub RenderListOptions()
        End Sub
        Public Sub LoadDefaultValues()
        End Sub
        Public Sub LoadRowValues(ByRef dr As SqlDataReader)
        End Sub
        Public Sub RestoreCurrentRowFormValues(ByVal idx As Object)
        End Sub
        Public Sub RenderRow()
        End Sub
        Public Function EmptyRow() As Boolean
            Return False
        End Function
    End Class
End Class
