Imports Framework = AspNetMaker9_Travel_System_Centralized

' The connection class against the running SQL Server stand-in
Public Class DatabaseTests

    <Fact>
    Public Sub ApplicationLookupOfTheEditPage()
        Using conn As New Framework.cConnection()
            ' The query selects applications that have a CompanyApplicationServices row with
            ' IsPaid = 1, Show_About = 1 and CompanyID = 1. DISTINCT folds an application that
            ' matches through several such rows into one row, and the empty aliased columns fill
            ' the display slots of the lookup.
            Dim rows As ArrayList = conn.GetRows("SELECT DISTINCT dbo.Application.ApplicationID, dbo.Application.ApplicationName AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM dbo.Application INNER JOIN dbo.CompanyApplicationServices ON dbo.Application.ApplicationID = dbo.CompanyApplicationServices.ApplicationID WHERE (dbo.CompanyApplicationServices.IsPaid = 1) AND ([Show_About] = 1 and [CompanyID] =1)")
            ' Each row is read both by position (index 0 is ApplicationID) and by column alias.
            ' Sorting the strings makes the assertion independent of the order in which the server
            ' returns rows.
            Dim names = rows.Cast(Of OrderedDictionary)().Select(Function(r) r(0) & "=" & r("DispFld")).OrderBy(Function(s) s)
            Assert.Equal(New String() {"1=Booking", "2=Hotels"}, names)
        End Using
    End Sub

    <Fact>
    Public Sub UnicodeParameterReadsBackUnchanged()
        Using conn As New Framework.cConnection()
            Dim values As New OrderedDictionary From {{"Name_Unused", "Zürich ✓ 東京"}, {"CompanyID", 2}}
            ' The test expects Execute to return the number of updated rows, so 1 also shows that
            ' company 2 exists.
            Assert.Equal(1, conn.Execute("UPDATE [dbo].[Company] SET [Name_Unused] = @p0 WHERE [CompanyID] = @p1", values))
            ' Reading the value back checks that the accented, symbol and CJK characters survive
            ' both the parameterised write and the read.
            Assert.Equal("Zürich ✓ 東京", conn.ExecuteScalar("SELECT [Name_Unused] FROM [dbo].[Company] WHERE [CompanyID] = 2", Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub RolledBackTransactionLeavesNoChange()
        Using conn As New Framework.cConnection()
            conn.BeginTrans()
            conn.Execute("UPDATE [dbo].[Application] SET [ApplicationName] = @p0 WHERE [ApplicationID] = 3", New OrderedDictionary From {{"ApplicationName", "Changed"}})
            conn.RollbackTrans()
            ' The same connection reads the old name after RollbackTrans, so the UPDATE had to run
            ' inside the transaction that BeginTrans opened.
            Assert.Equal("Cars", conn.ExecuteScalar("SELECT [ApplicationName] FROM [dbo].[Application] WHERE [ApplicationID] = 3", Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub SqlErrorArrivesAsSqlException()
        Using conn As New Framework.cConnection()
            ' A server error has to reach the caller of GetRows as a SqlException that carries the
            ' server's message, neither swallowed nor replaced.
            Dim ex = Assert.Throws(Of SqlException)(Sub() conn.GetRows("SELECT * FROM [dbo].[NoSuchTable]"))
            Assert.Contains("NoSuchTable", ex.Message)
        End Using
    End Sub
End Class
