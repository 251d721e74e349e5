''' <summary>Saving requests and working with earlier ones (jobs 8 to 12).</summary>
Public Class RequestTests
    ''' <summary>Opens the page for the patient, views the earlier requests and opens the one given.</summary>
    Public Shared Function OpenStored(ptNo As String, reqNo As String) As PageClient
        Dim page = GridTests.NewPage(ptNo)
        page.Post("btnView")
        ' The lazy pattern scans from the first occurrence of reqNo to the nearest later control
        ' name ending in imgView. The name it posts is that first following view button, which is
        ' expected to sit in the same row as the request.
        page.Post(Regex.Match(page.Html, reqNo & "[\s\S]*?name=""([^""]+imgView)""").Groups(1).Value)
        Return page
    End Function

    ''' <summary>
    ''' The lookahead requires name="btSave" somewhere in the tag, and the rest then requires
    ''' disabled within that same tag. Attribute order therefore does not matter.
    ''' </summary>
    Private Const SaveDisabled As String = "<input(?=[^>]*name=""btSave"")[^>]*disabled"

    ''' <summary>
    ''' Reads the request's items in item_slno order and flattens each one to code, quantity with no
    ''' decimals, and DD/MM/YYYY date. For example, P1 with qty 2 saved today becomes "P1 2 "
    ''' followed by OpenTests.Today.
    ''' </summary>
    Private Shared Function Items(reqNo As String) As String()
        Return Db.Rows("SELECT pr_code, qty, to_char(req_date, 'DD/MM/YYYY') FROM proc_request_item WHERE prc_reqno = @p0 ORDER BY item_slno", reqNo).
            Select(Function(r) CStr(r(0)) & " " & CDec(r(1)).ToString("0") & " " & CStr(r(2))).ToArray()
    End Function

    <Fact>
    Public Sub SaveRefusesWithoutDoctorOutletOrProcedures()
        Dim ptNo As String = Db.NewPatient()
        Dim page = GridTests.NewPage(ptNo)
        GridTests.AddRow(page, "P1", "2")
        page.Post("btSave")
        Assert.Contains("ShowError('Warning','Please select a doctor');", page.Html)
        ' With a doctor given but outlet value "0", the refusal moves on to the outlet. This shows
        ' the doctor check comes before the outlet check.
        page.Post("btSave", "HidDocCode", "D1", "DdlOutLets", "0")
        Assert.Contains("ShowError('Warning','Please select an outlet');", page.Html)
        ' Reopening the page drops the row added earlier, so with a doctor set only the
        ' empty-procedure check can fail.
        page.Open("Pt_No=" & ptNo & "&Module=BB")
        page.Post("btSave", "HidDocCode", "D1")
        Assert.Contains("ShowError('Warning','Please select any procedure');", page.Html)
        ' None of the three refused saves may leave a header row.
        Assert.Empty(Db.Rows("SELECT 1 FROM proc_request WHERE pt_no = @p0", ptNo))
    End Sub

    <Fact>
    Public Sub SaveStoresANewRequestWithItsItemsAndStartsAfresh()
        Dim ptNo As String = Db.NewPatient()
        Dim page = GridTests.NewPage(ptNo)
        GridTests.AddRow(page, "P1", "2")
        GridTests.AddRow(page, "P2", "1")
        GridTests.AddRow(page, "P5", "1")
        page.Post("btSave", "txtDocName", "Dr. Anna Mathew", "HidDocCode", "D1")
        Assert.Contains("ShowSuccess();", page.Html)
        ' A successful save empties the grid and the doctor code, ready for the next request.
        Assert.Empty(page.Values("hidProcedureCode"))
        Assert.Equal("", page.Value("HidDocCode"))
        Dim header = Db.Rows("SELECT prc_reqno, ou_code, do_code, user_code, ho_code, module, pk_code FROM proc_request WHERE pt_no = @p0", ptNo).Single()
        ' Columns 1 to 5 are compared as one block. pk_code is checked separately as NULL because
        ' no package was picked.
        Assert.Equal({"OU1", "D1", "U1", "H1", "BB"}, header.Skip(1).Take(5).Cast(Of String)())
        Assert.Equal(DBNull.Value, header(6))
        Assert.Equal({"P1 2 " & OpenTests.Today, "P2 1 " & OpenTests.Today, "P5 1 " & OpenTests.Today}, Items(header(0)))
    End Sub

    <Fact>
    Public Sub SaveInTheDialysisModuleEndsThePendingVisit()
        Dim ptNo As String = Db.NewPatient()
        ' The visit's serial number is set equal to the patient number, with its pending flag 'Y'.
        ' DVSLNO passes that same value to the page.
        Db.Rows("INSERT INTO dialysis_visit VALUES (@p0, @p0, 'Y')", ptNo)
        Dim page As New PageClient()
        page.Open("Pt_No=" & ptNo & "&Module=DL&DVSLNO=" & ptNo)
        GridTests.AddRow(page, "P1", "1")
        page.Post("btSave", "HidDocCode", "D1")
        Assert.Equal("DL", CStr(Db.Rows("SELECT module FROM proc_request WHERE pt_no = @p0", ptNo).Single()(0)))
        Assert.Equal("N", CStr(Db.Rows("SELECT dvc_pendinvgst FROM dialysis_visit WHERE dv_slno = @p0", ptNo).Single()(0)))
    End Sub

    <Fact>
    Public Sub SavingAnOpenedRequestStoresItsEditsRemovalsAndNewRows()
        Dim ptNo As String = Db.NewPatient()
        ' Two unsaved-state items, P1 and P2, each with quantity 1.
        Dim reqNo As String = Db.NewRequest(ptNo, "N", Nothing, "P1", "1", "N", "P2", "1", "N")
        Dim page = OpenStored(ptNo, reqNo)
        ' Edits row one and re-adds it with quantity 4, deletes P2 (now row two), then appends P3.
        ' This leaves P1 4 and P3 3.
        page.Post(page.Names("imgEdit")(0))
        page.Post("imgAdd", "TxtQty", "4")
        page.Post(page.Names("imgDelete")(1))
        GridTests.AddRow(page, "P3", "3")
        page.Post("btSave")
        Assert.Contains("ShowSuccess();", page.Html)
        Assert.Equal({"P1 4 " & OpenTests.Today, "P3 3 " & OpenTests.Today}, Items(reqNo))
        ' Saving an opened request updates it in place instead of adding a second header.
        Assert.Single(Db.Rows("SELECT 1 FROM proc_request WHERE pt_no = @p0", ptNo))
    End Sub

    <Fact>
    Public Sub ViewPreviousListsThePatientsRequestsAndMarksCancelledOnes()
        Dim ptNo As String = Db.NewPatient()
        Dim open As String = Db.NewRequest(ptNo, "N", Nothing, "P1", "1", "N")
        ' The second argument "Y" stores this request as cancelled.
        Dim cancelled As String = Db.NewRequest(ptNo, "Y", Nothing, "P2", "1", "N")
        Dim page = GridTests.NewPage(ptNo)
        page.Post("btnView")
        Assert.Equal(2, page.Names("imgView").Count)
        ' The open request's row must show, in order, its number, Blood Bank, the doctor, today's
        ' date and the Edit icon.
        Assert.Matches(open & "\s+</td>\s+<td[^>]*>\s+Blood Bank[\s\S]*?Dr. Ravi Kumar[\s\S]*?" & OpenTests.Today & "[\s\S]*?src=""../Img/Edit.png""", page.Html)
        Assert.Matches(cancelled & "[\s\S]*?src=""../Img/Billed.png""", page.Html)
        ' Under module DL the same patient's BB requests are not listed, so the listing is
        ' filtered by module.
        page.Open("Pt_No=" & ptNo & "&Module=DL")
        page.Post("btnView")
        Assert.Empty(page.Names("imgView"))
    End Sub

    <Fact>
    Public Sub OpeningARequestBringsBackItsItemsDoctorOutletAndNumber()
        Dim ptNo As String = Db.NewPatient()
        ' The items differ only in quantity and last field. Afterwards exactly one row gets edit
        ' and delete controls.
        Dim reqNo As String = Db.NewRequest(ptNo, "N", Nothing, "P1", "2", "N", "P2", "1", "B100")
        Dim page = OpenStored(ptNo, reqNo)
        Assert.Contains(">" & reqNo & "</label>", page.Html)
        Assert.Equal("Dr. Ravi Kumar", page.Value("txtDocName"))
        Assert.Equal("D2", page.Value("HidDocCode"))
        Assert.Equal("OU1", page.Selected("DdlOutLets"))
        Assert.Equal({"P1", "P2"}, page.Values("hidProcedureCode"))
        ' Every restored row is flagged as already saved.
        Assert.Equal({"1", "1"}, page.Values("hidSaved"))
        Assert.Single(page.Names("imgEdit"))
        Assert.Single(page.Names("imgDelete"))
        ' An open request with no package keeps Save enabled.
        Assert.DoesNotMatch(SaveDisabled, page.Html)
    End Sub

    <Fact>
    Public Sub OpeningAPackageOrCancelledRequestLocksIt()
        Dim ptNo As String = Db.NewPatient()
        Dim page = OpenStored(ptNo, Db.NewRequest(ptNo, "N", "PK1", "P1", "1", "N"))
        Assert.Equal("Transfusion Package", page.Value("txtPackage"))
        ' A package request shows the package name and disables the package field.
        Assert.Matches("<input(?=[^>]*name=""txtPackage"")[^>]*disabled", page.Html)
        page = OpenStored(ptNo, Db.NewRequest(ptNo, "Y", Nothing, "P2", "1", "N"))
        ' A cancelled request disables Save.
        Assert.Matches(SaveDisabled, page.Html)
    End Sub

    <Fact>
    Public Sub ClearGoesBackToANewRequest()
        Dim ptNo As String = Db.NewPatient()
        Dim page = OpenStored(ptNo, Db.NewRequest(ptNo, "N", "PK1", "P1", "1", "N"))
        ' Viewing is done first because btnCancel appears only then. Posting it resets the form
        ' and restores btnView.
        page.Post("btnView")
        page.Post("btnCancel")
        Assert.Empty(page.Values("hidProcedureCode"))
        Assert.Equal("", page.Value("txtPackage"))
        Assert.Equal("", page.Value("txtDocName"))
        Assert.Empty(page.Names("btnCancel"))
        Assert.Single(page.Names("btnView"))
    End Sub

    <Fact>
    Public Sub PickingAPackageFillsTheGridAndSavesAPackageRequest()
        Dim ptNo As String = Db.NewPatient()
        Dim page = GridTests.NewPage(ptNo)
        ' Picking PK1 fills the grid with its procedures, P1 with quantity 1 and P2 with quantity
        ' 2, and emits script hiding elements of class noclass.
        page.Post("btSearchByPack", "hidPackage", "PK1", "txtPackage", "Transfusion Package")
        Assert.Equal({"P1", "P2"}, page.Values("hidProcedureCode"))
        Assert.Equal({"1", "2"}, page.Values("hidPickupQty"))
        Assert.Contains("$('.noclass').hide();", page.Html)
        page.Post("btSave", "HidDocCode", "D1")
        Dim header = Db.Rows("SELECT prc_reqno, pk_code FROM proc_request WHERE pt_no = @p0", ptNo).Single()
        ' The saved header records the package, and the items keep the package quantities.
        Assert.Equal("PK1", CStr(header(1)))
        Assert.Equal({"P1 1 " & OpenTests.Today, "P2 2 " & OpenTests.Today}, Items(header(0)))
    End Sub
End Class
