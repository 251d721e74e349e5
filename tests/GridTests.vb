''' <summary>The procedure grid, the look-ups and CheckProOutLet (jobs 3 to 7, 13 and 14).</summary>
Public Class GridTests
    ''' <summary>
    ''' Maps procedure codes to the names the look-up would put in the entry row; AddRow throws
    ''' KeyNotFoundException for a code that is not listed here.
    ''' </summary>
    Private Shared ReadOnly Names As New Dictionary(Of String, String) From {{"P1", "Blood Grouping"}, {"P2", "Cross Matching"}, {"P3", "Platelet Transfusion"}, {"P5", "Indirect Coombs' Test"}}

    ''' <summary>Fills the entry row as the look-up does and posts AddRow.</summary>
    Public Shared Sub AddRow(page As PageClient, code As String, qty As String, Optional onDate As String = Nothing)
        ' An empty code sends empty names, which brings up the blank-procedure warning.
        Dim name As String = If(code = "", "", Names(code))
        page.Post("imgAdd", "TxtProcedurelist", name, "TxtFootProcedurelist", name, "hidFootprocedureCode", code, "TxtQty", qty,
                  "txtFootFuturedate", If(onDate, OpenTests.Today))
    End Sub

    ''' <summary>The page opened, signed in, for the patient given or a new one.</summary>
    Public Shared Function NewPage(Optional ptNo As String = Nothing, Optional query As String = "&Module=BB") As PageClient
        Dim page As New PageClient()
        ' query is appended as it is, so it must start with &; without a patient number, each page
        ' gets a new patient of its own.
        page.Open("Pt_No=" & If(ptNo, Db.NewPatient()) & query)
        Return page
    End Function

    <Fact>
    Public Sub AddRowPutsTheProcedureInTheGrid()
        Dim page = NewPage()
        AddRow(page, "P1", "2")
        Assert.Equal({"P1"}, page.Values("hidProcedureCode"))
        Assert.Equal({"Blood Grouping"}, page.Values("hidProcedure"))
        Assert.Equal({"2"}, page.Values("hidPickupQty"))
        Assert.Equal({OpenTests.Today}, page.Values("hidFuturedate"))
        ' hidSaved 0 marks a row that was added on the page but is not yet stored.
        Assert.Equal({"0"}, page.Values("hidSaved"))
        Assert.Equal("", page.Value("TxtQty"))
    End Sub

    <Fact>
    Public Sub AddRowRefusesBlankProcedureBlankOrZeroQuantityAndTheSameProcedureOnTheSameDate()
        Dim page = NewPage()
        AddRow(page, "", "1")
        Assert.Contains("ShowError('Warning','Procedure name cannot be blank');", page.Html)
        AddRow(page, "P1", "")
        Assert.Contains("ShowError('Warning','Quantity cannot be blank');", page.Html)
        AddRow(page, "P1", "0")
        Assert.Contains("ShowError('Warning','Quantity must be greater than zero');", page.Html)
        Assert.Empty(page.Values("hidProcedureCode"))
        AddRow(page, "P1", "1")
        ' This has the same procedure and date as the row just added, so it is refused and the
        ' first quantity of 1 stays.
        AddRow(page, "P1", "3")
        Assert.Contains("ShowError('Warning','Procedure already added');", page.Html)
        Assert.Equal({"1"}, page.Values("hidPickupQty"))
        ' The same procedure a day later is accepted, giving quantities 1 and 3.
        AddRow(page, "P1", "3", Date.Today.AddDays(1).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture))
        Assert.Equal({"1", "3"}, page.Values("hidPickupQty"))
    End Sub

    <Fact>
    Public Sub EditRowFillsTheEntryRowAndAddRowChangesThatRowOnly()
        Dim page = NewPage()
        AddRow(page, "P1", "2")
        AddRow(page, "P2", "1")
        ' Names returns the row buttons in page order, so index 0 is the first grid row.
        page.Post(page.Names("imgEdit")(0))
        Assert.Equal("Blood Grouping", page.Value("TxtProcedurelist"))
        Assert.Equal("P1", page.Value("hidFootprocedureCode"))
        Assert.Equal("2", page.Value("TxtQty"))
        Assert.Equal("1", page.Value("hidFootItemSlno"))
        ' Only the quantity is sent, and the other entry fields keep what the edit filled in; row
        ' 1 becomes quantity 5 and is marked edited, while row 2 is unchanged.
        page.Post("imgAdd", "TxtQty", "5")
        Assert.Equal({"P1", "P2"}, page.Values("hidProcedureCode"))
        Assert.Equal({"5", "1"}, page.Values("hidPickupQty"))
        Assert.Equal({"1", "0"}, page.Values("hidEdited"))
        page.Post(page.Names("imgEdit")(0))
        ' Changing the edited first row to P2, which row 2 already holds, is refused as a
        ' duplicate.
        page.Post("imgAdd", "TxtProcedurelist", "Cross Matching", "TxtFootProcedurelist", "Cross Matching", "hidFootprocedureCode", "P2")
        Assert.Contains("ShowError('Warning','Procedure already added');", page.Html)
    End Sub

    <Fact>
    Public Sub DeleteRowDropsAnUnsavedRowAndMarksASavedOneRemoved()
        Dim page = NewPage()
        AddRow(page, "P1", "2")
        AddRow(page, "P2", "1")
        ' Index 1 is the second row, which is unsaved and disappears outright.
        page.Post(page.Names("imgDelete")(1))
        Assert.Equal({"P1"}, page.Values("hidProcedureCode"))

        Dim ptNo As String = Db.NewPatient()
        ' Two stored items, P1 and P2, each with quantity 1 and bill mark N.
        Dim reqNo As String = Db.NewRequest(ptNo, "N", Nothing, "P1", "1", "N", "P2", "1", "N")
        page = RequestTests.OpenStored(ptNo, reqNo)
        page.Post(page.Names("imgDelete")(1))
        Assert.Equal({"P1"}, page.Values("hidProcedureCode"))
        ' Saving the opened request deletes the removed item, so one of its two rows stays in
        ' proc_request_item.
        page.Post("btSave")
        Assert.Equal(1, Db.Rows("SELECT 1 FROM proc_request_item WHERE prc_reqno = @p0", reqNo).Count)
    End Sub

    <Fact>
    Public Sub DeleteRowInAPackageRequestRemovesEveryRowAndClearsAnUnsavedPackage()
        Dim page = NewPage()
        ' Loads package PK1 on the page without saving anything.
        page.Post("btSearchByPack", "hidPackage", "PK1", "txtPackage", "Transfusion Package")
        ' Deleting one row of a package request empties the whole grid.
        page.Post(page.Names("imgDelete")(0))
        Assert.Empty(page.Values("hidProcedureCode"))
        Assert.Equal("", page.Value("hidPackage"))

        Dim ptNo As String = Db.NewPatient()
        page = RequestTests.OpenStored(ptNo, Db.NewRequest(ptNo, "N", "PK1", "P1", "1", "N", "P2", "2", "N"))
        page.Post(page.Names("imgDelete")(0))
        Assert.Empty(page.Values("hidProcedureCode"))
        ' For a stored package request, the package code stays, unlike the unsaved case above.
        Assert.Equal("PK1", page.Value("hidPackage"))
    End Sub

    <Fact>
    Public Sub ClearItemEmptiesTheEntryRow()
        Dim page = NewPage()
        page.Post("imgclear", "TxtProcedurelist", "Blood Grouping", "TxtFootProcedurelist", "Blood Grouping", "TxtQty", "4", "txtFootFuturedate", "01/01/2030")
        Assert.Equal("", page.Value("TxtProcedurelist"))
        Assert.Equal("", page.Value("TxtFootProcedurelist"))
        Assert.Equal("", page.Value("TxtQty"))
        ' The date box is reset to today instead of being emptied.
        Assert.Equal(OpenTests.Today, page.Value("txtFootFuturedate"))
    End Sub

    <Fact>
    Public Sub ChangingTheOutletEmptiesTheGrid()
        Dim page = NewPage()
        AddRow(page, "P1", "2")
        page.Post("DdlOutLets", "DdlOutLets", "OU2")
        Assert.Empty(page.Values("hidProcedureCode"))
        Assert.Equal("OU2", page.Selected("DdlOutLets"))
        Assert.Equal(OpenTests.Today, page.Value("txtFootFuturedate"))
    End Sub

    <Fact>
    Public Sub CheckProOutLetTellsWhetherTheOutletOffersTheProcedure()
        Dim page As New PageClient()
        ' The outlet is sent as raw JSON, here a quoted string. The answer comes in the d member:
        ' S where OU1 offers the procedure, and E where it does not or where the code is unknown.
        Assert.Equal("{""d"":""S""}", page.CheckProOutLet("P1", """OU1"""))
        Assert.Equal("{""d"":""E""}", page.CheckProOutLet("P4", """OU1"""))
        Assert.Equal("{""d"":""E""}", page.CheckProOutLet("NONE", """OU1"""))
        ' A JSON null outlet gives Error, not E.
        Assert.Equal("{""d"":""Error""}", page.CheckProOutLet("P1", "null"))
    End Sub

    <Fact>
    Public Sub LookupsFindDoctorsProceduresOfTheOutletAndPackages()
        Dim page As New PageClient()
        page.Open("Pt_No=PT001&Module=BB&PdCode=X1")
        ' The rendered look-up URL carries the module, the outlet chosen at the time of the
        ' request, and the PdCode from the query string.
        Assert.Contains("'Lookup.ashx?Type=Procedure&Module=BB' + '&Outlet=' + $('#DdlOutLets').val() + '&PdCode=' + 'X1'", page.Html)
        ' This calls the handler directly with the client's signed-in cookies, because the package
        ' look-up reads HoCode from the session.
        Dim look = Function(query As String) page.Send(HttpMethod.Get, "/BloodBank/Lookup.ashx?" & query).Content.ReadAsStringAsync().Result
        Assert.Equal("[{""label"":""Dr. Ravi Kumar"",""value"":""Dr. Ravi Kumar"",""code"":""D2""}]", look("Type=Doctor&term=ravi"))
        ' OU1 offers no procedure matching haemo, so the answer is an empty array, while OU2
        ' offers P4.
        Assert.Equal("[]", look("Type=Procedure&Module=BB&Outlet=OU1&PdCode=&term=haemo"))
        Assert.Contains("""code"":""P4""", look("Type=Procedure&Module=BB&Outlet=OU2&PdCode=&term=haemo"))
        ' trans finds PK1 among the packages of hospital H1, the hospital the client signed in
        ' with.
        Assert.Contains("""code"":""PK1""", look("Type=Package&term=trans"))
    End Sub
End Class
