Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
Partial Public Class bloodbank_bbprocedurerequest_aspx
    Inherits Global.BloodBank_BBProcedureRequest
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Shared by every instance of this page type in the application domain, not kept per request.
    ''' The constructor sets it only after both fields below hold their values, so later instances
    ''' skip the setup block entirely.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Held as a plain Object and never read directly here. FrameworkInitialize passes it to
    ''' SetStringResourcePointer, and from then on every offset and length given to
    ''' CreateResourceBasedLiteralControl or WriteUTF8ResourceString is read from it. Across the
    ''' page the offsets run from 0 up to 25025+3389=28414.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wraps the two paths listed in the constructor. FrameworkInitialize hands this same shared
    ''' object to AddWrappedFileDependencies on every instance, so the list is built once and
    ''' reused.
    ''' </summary>
    Private Shared __fileDependencies As Object

    ''' <summary>
    ''' The constructor runs before FrameworkInitialize on each request, so the shared resource is
    ''' already in place when the control tree starts reading literals from it. Only the first
    ''' instance reads the resource and wraps the dependency list.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        ' This path and the first dependency entry below name the same markup file. A rename has
        ' to change both strings, and the code-file entry with them.
        Me.AppRelativeVirtualPath = "~/BloodBank/BBProcedureRequest.aspx"
        ' The shared fields are filled by the first instance only. Later instances reuse the same
        ' resource and dependency list.
        If Not __initialized Then
            ' Read once and kept for the life of the application domain. Every later instance
            ' builds its literals from this same object.
            __stringResource = Me.ReadStringResource()
            ' An upper bound of 1 gives two slots, 0 and 1, one for the markup file and one for
            ' the code file.
            Dim dependencies(1) As String
            dependencies(0) = "~/BloodBank/BBProcedureRequest.aspx"
            dependencies(1) = "~/BloodBank/BBProcedureRequest.aspx.vb"
            ' Edits to either listed file cause the page to be rebuilt on its next request.
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' Set last, after both assignments, so the flag reads True only once the two fields
            ' have been written by this constructor.
            __initialized = True
        End If
    End Sub

    ''' <summary>
    ''' Returning False means handlers such as Page_Load are not wired by name. Page events need
    ''' Handles or AddHandler to run.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Creates the page's script manager and stores it in ScriptManager1 so page code can reach it.
    ''' The form builder then adds it as the form's first server control.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlScriptManager1() As ScriptManager
        Dim ctrl As New ScriptManager()
        Me.ScriptManager1 = ctrl
        ctrl.ID = "ScriptManager1"
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the content of the progress template each time the template is instantiated. It adds
    ''' one literal holding the divLoadStatus box and its waiting text. Nothing inside is a server
    ''' control, so page code has nothing to find in it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <div class=""divLoadStatus"">" & vbCrLf & "                Processing.. Please Wait...</div>" & vbCrLf & "        "))
    End Sub

    ''' <summary>
    ''' Creates the progress control, keeps it in divLoadMessage and gives it the template above.
    ''' DisplayAfter and the other timing settings keep their defaults, so the message appears only
    ''' after a partial postback has run for the default delay.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControldivLoadMessage() As UpdateProgress
        Dim ctrl As New UpdateProgress()
        Me.divLoadMessage = ctrl
        ' No AssociatedUpdatePanelID is set, so this message shows for an async postback from
        ' either update panel.
        ctrl.ProgressTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control2))
        ctrl.ID = "divLoadMessage"
        Return ctrl
    End Function

    ''' <summary>
    ''' Creates the small absolutely positioned div at the top right of the header area and stores
    ''' it in DivRightCloseButton. The inline style fixes it at 15 by 20 pixels with a filled
    ''' background. Its only child is a literal holding the close image.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlDivRightCloseButton() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        Me.DivRightCloseButton = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "DivRightCloseButton"
        ' The close image inside this div is static markup with id btnDialogClose and has no
        ' server-side handler.
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "position: absolute; top: 0px; right: 4px; width: 15px; height: 20px; border-bottom-color: white; border-bottom-width: 1px; background-color: rgb(211, 71, 27);")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        <img src=""../Img/whiteclose.png"" id=""btnDialogClose"" style=""margin-left: -3px;"" title=""Close"">" & vbCrLf & "                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the bold patient id label and stores it in divLbl_pId. Apart from a line break and
    ''' indentation it holds nothing, so it renders as an empty label unless its content is set
    ''' after the tree is built. The patient name and age labels below follow the same pattern.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControldivLbl_pId() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("label")
        Me.divLbl_pId = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "divLbl_pId"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 30%; font-weight: bold;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Built the same way as the patient id label and stored in divLbl_PatientName. The 30% width
    ''' and the bold weight come from the inline style, not from a class.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControldivLbl_PatientName() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("label")
        Me.divLbl_PatientName = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "divLbl_PatientName"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 30%; font-weight: bold;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Same shape again, stored in divLbl_age, and empty until its content is set.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControldivLbl_age() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("label")
        Me.divLbl_age = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "divLbl_age"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 30%; font-weight: bold;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the doctor name text box and stores it in txtDocName. The Mandatory class is set
    ''' together with the style. Autocomplete off stops the browser's own saved-entry list from
    ''' appearing over the box.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControltxtDocName() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        Me.txtDocName = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "txtDocName"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "Mandatory")
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 93%;")
        Return ctrl
    End Function

    ''' <summary>
    ''' Hidden input kept in HidDocCode and placed straight after the doctor name box in the same
    ''' cell. Like any form input, its value is posted with every submit, full or partial.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlHidDocCode() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.HidDocCode = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "HidDocCode"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the only item the outlet list starts with.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As ListItem
        Dim item As New ListItem()
        ' No Value is set, so ListItem.Value falls back to the text. A posted "no choice"
        ' therefore reads as "--Select--", not as an empty string.
        item.Text = "--Select--"
        Return item
    End Function

    ''' <summary>
    ''' Adds the single placeholder to the outlet list, so a freshly built list has exactly one
    ''' entry and index 0 is the placeholder.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control4(ByVal __ctrl As ListItemCollection)
        Dim item As ListItem = Me.__BuildControl__control5()
        __ctrl.Add(item)
    End Sub

    ''' <summary>
    ''' Creates the outlet drop-down and stores it in DdlOutLets. It is the only control in this
    ''' page's markup with AutoPostBack set. The render method's script also reads its value in the
    ''' browser through the '#DdlOutLets' selector.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlDdlOutLets() As DropDownList
        Dim ctrl As New DropDownList()
        Me.DdlOutLets = ctrl
        ctrl.TemplateControl = Me
        ' The skin is applied before the properties below, so the explicit settings here override
        ' any skin values.
        ctrl.ApplyStyleSheetSkin(Me)
        ' Changing the outlet posts back at once. The list sits inside UpdatePanel1, so this is a
        ' partial postback and shows the progress message.
        ctrl.AutoPostBack = True
        ctrl.ID = "DdlOutLets"
        ' Sets two classes, input_allocate and Mandatory. Mandatory is also carried by the doctor
        ' name box and by the footer's procedure and quantity boxes.
        ctrl.CssClass = "input_allocate Mandatory"
        Me.__BuildControl__control4(ctrl.Items)
        Return ctrl
    End Function

    ''' <summary>
    ''' Bold label for the request number, built like the patient labels and stored in
    ''' Div_Proc_ReqNo. It renders empty until its content is set.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlDiv_Proc_ReqNo() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("label")
        Me.Div_Proc_ReqNo = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "Div_Proc_ReqNo"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 30%; font-weight: bold;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the package text box and stores it in txtPackage. Unlike the doctor name box, it
    ''' carries no Mandatory class.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControltxtPackage() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        Me.txtPackage = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "txtPackage"
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 94%;")
        Return ctrl
    End Function

    ''' <summary>
    ''' Hidden companion of the package box, stored in hidPackage and placed directly after it in
    ''' the same cell.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlhidPackage() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hidPackage = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidPackage"
        Return ctrl
    End Function

    ''' <summary>
    ''' Fills UpdatePanel1's content each time the template is instantiated. It interleaves server
    ''' controls with fixed markup, and each resource-based literal supplies the table text between
    ''' two controls. The order of these calls is therefore the order of the rendered page. Inline
    ''' LiteralControl text is not taken from the resource and does not move the resource offsets.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control3(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        ' The close button div is the first server control in the panel, ahead of all the patient
        ' table markup.
        Dim closeButton As HtmlGenericControl = Me.__BuildControlDivRightCloseButton()
        parser.AddParsedSubObject(closeButton)
        ' These resource literals are also contiguous: 0+699=699, 699+282=981, 981+278=1259,
        ' 1259+411=1670, 1670+388=2058, 2058+312=2370. The chain continues to 2676, 4078, 4400,
        ' 5993, 6517, 6791 and 7142, where the render method picks it up.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 699, True))
        Dim patientIdLabel As HtmlGenericControl = Me.__BuildControldivLbl_pId()
        parser.AddParsedSubObject(patientIdLabel)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(699, 282, True))
        Dim patientNameLabel As HtmlGenericControl = Me.__BuildControldivLbl_PatientName()
        parser.AddParsedSubObject(patientNameLabel)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(981, 278, True))
        Dim ageLabel As HtmlGenericControl = Me.__BuildControldivLbl_age()
        parser.AddParsedSubObject(ageLabel)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1259, 411, True))
        Dim doctorNameText As HtmlInputText = Me.__BuildControltxtDocName()
        parser.AddParsedSubObject(doctorNameText)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim doctorCodeHidden As HtmlInputHidden = Me.__BuildControlHidDocCode()
        parser.AddParsedSubObject(doctorCodeHidden)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1670, 388, True))
        Dim outletList As DropDownList = Me.__BuildControlDdlOutLets()
        parser.AddParsedSubObject(outletList)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2058, 312, True))
        Dim requestNoLabel As HtmlGenericControl = Me.__BuildControlDiv_Proc_ReqNo()
        parser.AddParsedSubObject(requestNoLabel)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2370, 306, True))
        Dim packageText As HtmlInputText = Me.__BuildControltxtPackage()
        parser.AddParsedSubObject(packageText)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Dim packageHidden As HtmlInputHidden = Me.__BuildControlhidPackage()
        parser.AddParsedSubObject(packageHidden)
        ' This closing literal ends the last row, the header table and its wrapping div. The
        ' markup opened in the resource chunks above only balances with it.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td colspan=""4""></td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        </table>" & vbCrLf & "                    </div>" & vbCrLf & "                "))
    End Sub

    ''' <summary>
    ''' Creates the header update panel, stores it in UpdatePanel1 and attaches the template above.
    ''' ChildrenAsTriggers keeps its default of true, so the outlet drop-down inside posts back
    ''' asynchronously instead of reloading the whole page.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlUpdatePanel1() As UpdatePanel
        Dim ctrl As New UpdatePanel()
        Me.UpdatePanel1 = ctrl
        ' UpdateMode is left at its default, Always. Any async postback, including one from
        ' UpdatePanel2, re-renders this panel too.
        ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control3))
        ctrl.ID = "UpdatePanel1"
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the placeholder for the common procedure list.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As ListItem
        Dim item As New ListItem()
        ' Like the outlet list, this placeholder's value reads as "--Select--" and not an empty
        ' string. The list has no AutoPostBack, so its choice reaches the server only with some
        ' other postback.
        item.Text = "--Select--"
        Return item
    End Function

    ''' <summary>
    ''' Adds that single placeholder, so the common procedure list also starts with one entry at
    ''' index 0.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control7(ByVal __ctrl As ListItemCollection)
        Dim item As ListItem = Me.__BuildControl__control8()
        __ctrl.Add(item)
    End Sub

    ''' <summary>
    ''' Creates the common procedure drop-down and stores it in DdlCommnProc. Unlike DdlOutLets, it
    ''' gets no CssClass and no AutoPostBack here, only the skin.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlDdlCommnProc() As DropDownList
        Dim ctrl As New DropDownList()
        Me.DdlCommnProc = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "DdlCommnProc"
        Me.__BuildControl__control7(ctrl.Items)
        Return ctrl
    End Function

    ''' <summary>
    ''' Header of the procedure repeater: one resource chunk from 2676 of length 1402, ending at
    ''' 4078. That is the offset where the footer's first chunk begins. The header holds no server
    ''' controls, so it renders the same on every bind.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control9(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2676, 1402, True))
    End Sub

    ''' <summary>
    ''' Opens each procedure row. Static string 3 is only indentation, so the hidden inputs added
    ''' after this literal land inside the third cell, the right-aligned Qty cell. They stay there
    ''' until the FutureDate literal closes that cell.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As DataBoundLiteralControl
        ' The four static strings interleave with the three bound strings in this order: static0,
        ' Slno, static1, Procedure, static2, Qty, static3. The constructor counts (4, 3) must
        ' match the SetStaticString and SetDataBoundString indexes used.
        Dim ctrl As New DataBoundLiteralControl(4, 3)
        ctrl.TemplateControl = Me
        ctrl.SetStaticString(0, vbCrLf & "                                    <tr>" & vbCrLf & "                                        <td style=""width: 1%;"">" & vbCrLf & "                                            ")
        ctrl.SetStaticString(1, vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""width: 24%; white-space: normal;"">" & vbCrLf & "                                            ")
        ctrl.SetStaticString(2, vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""width: 10%; text-align: right;"">" & vbCrLf & "                                            ")
        ctrl.SetStaticString(3, vbCrLf & "                                            ")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control11
        Return ctrl
    End Function

    ''' <summary>
    ''' Runs on the DataBinding event of the row literal. DataItem("...") is a late-bound lookup by
    ''' column name, so each data item must support that, as a DataRowView does. A null or DBNull
    ''' column renders as empty text, because Convert.ToString returns an empty string for both.
    ''' </summary>
    Public Sub __DataBind__control11(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        ' BindingContainer is the RepeaterItem only while this literal sits inside a repeater
        ' template. If it is moved outside, this cast or the DataItem access fails.
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' Each bound row must expose Slno, Procedure and Qty, plus the columns read by the hidden
        ' fields and buttons below: ProcedureCode, Saved, Removed, Edited, ItemSlno, PR_SLNO,
        ' FutureDate and BMC_SLNO.
        target.SetDataBoundString(0, Convert.ToString(Container.DataItem("Slno"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(1, Convert.ToString(Container.DataItem("Procedure"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(2, Convert.ToString(Container.DataItem("Qty"), CultureInfo.CurrentCulture))
    End Sub

    ''' <summary>
    ''' Hidden copy of the row's Procedure text. Each row gets its own instance from the template,
    ''' and none of them is kept in a page field.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ' This ID repeats in every row. Each RepeaterItem is its own naming container, so the
        ' field must be found through the item's FindControl and not the page's.
        ctrl.ID = "hidProcedure"
        ' The value is set only on DataBinding. On a postback without a rebind, the input takes
        ' its value from the posted form, not from the data.
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control12
        Return ctrl
    End Function

    ''' <summary>
    ''' Reads the same Procedure column the row literal shows, so right after a bind the visible
    ''' text and this hidden value match.
    ''' </summary>
    Public Sub __DataBinding__control12(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = Convert.ToString(Container.DataItem("Procedure"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Hidden ProcedureCode for the row. The code column is not shown anywhere in the row, so this
    ''' input is the only place it reaches the browser.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidProcedureCode"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control13
        Return ctrl
    End Function

    Public Sub __DataBinding__control13(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = Convert.ToString(Container.DataItem("ProcedureCode"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' hidPickupQty carries the Qty column under a different name. The visible quantity text and
    ''' this value come from the same column.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidPickupQty"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control14
        Return ctrl
    End Function

    Public Sub __DataBinding__control14(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = Convert.ToString(Container.DataItem("Qty"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Hidden per-row Saved flag. Its value is whatever text the Saved column converts to, for
    ''' example "True" for a Boolean column or "Y" for a character column.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ' Saved, Removed and Edited are written into hidden inputs so each row's flags return with
        ' the next postback. They can then be read from the item even without rebinding.
        ctrl.ID = "hidSaved"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control15
        Return ctrl
    End Function

    Public Sub __DataBinding__control15(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = Convert.ToString(Container.DataItem("Saved"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Hidden Removed flag, built and bound in the same pattern as the Saved flag above.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidRemoved"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control16
        Return ctrl
    End Function

    Public Sub __DataBinding__control16(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = Convert.ToString(Container.DataItem("Removed"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Hidden Edited flag, the third of the per-row flags, bound from the Edited column.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidEdited"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control17
        Return ctrl
    End Function

    Public Sub __DataBinding__control17(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = Convert.ToString(Container.DataItem("Edited"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' hidItemSlno holds ItemSlno, the same value the Edit and Delete buttons send as
    ''' CommandArgument. Either source identifies the row.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidItemSlno"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control18
        Return ctrl
    End Function

    Public Sub __DataBinding__control18(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = Convert.ToString(Container.DataItem("ItemSlno"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' hidPrSlNo is bound from PR_SLNO. The control ID and the column name are spelled differently,
    ''' so a search for one name will not find the other.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidPrSlNo"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control19
        Return ctrl
    End Function

    Public Sub __DataBinding__control19(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = Convert.ToString(Container.DataItem("PR_SLNO"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Closes the Qty cell and opens the centred date cell, then writes FutureDate as visible text.
    ''' Static string 1 is only whitespace, so the hidden date input below stays inside the same
    ''' cell.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As DataBoundLiteralControl
        ' Counts (2, 1) mean static0, FutureDate, static1. FutureDate is shown here as text, and
        ' the hidden field below carries the same value back on postback.
        Dim ctrl As New DataBoundLiteralControl(2, 1)
        ctrl.TemplateControl = Me
        ctrl.SetStaticString(0, vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""text-align:center"">" & vbCrLf & "                                            ")
        ctrl.SetStaticString(1, vbCrLf & "                                            " & vbCrLf & "                                            ")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control20
        Return ctrl
    End Function

    ''' <summary>
    ''' FutureDate goes through Convert.ToString with the current culture. For a DateTime column
    ''' this gives that culture's general date and time pattern, not a fixed format.
    ''' </summary>
    Public Sub __DataBind__control20(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, Convert.ToString(Container.DataItem("FutureDate"), CultureInfo.CurrentCulture))
    End Sub

    ''' <summary>
    ''' Hidden date field for the row, bound to FutureDate below. It shares the datepick class with
    ''' the footer's date box.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidFuturedate"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "datepick")
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 71px; text-align: center;")
        CType(ctrl, IAttributeAccessor).SetAttribute("onkeypress", "return numOnly(event);")
        CType(ctrl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control21
        Return ctrl
    End Function

    Public Sub __DataBinding__control21(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' The same FutureDate value goes into a hidden input so the row's date returns with the
        ' form on postback.
        target.Value = Convert.ToString(Container.DataItem("FutureDate"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Row Edit button. A click posts back and bubbles to the repeater as an ItemCommand with
    ''' CommandName EditRow. The handler receives the row's RepeaterItem along with the command.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As ImageButton
        Dim ctrl As New ImageButton()
        ctrl.TemplateControl = Me
        ' The skin is applied first and the explicit properties after it, so ImageUrl, CssClass
        ' and the rest override anything the skin sets.
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ImageUrl = "../Img/Edit.png"
        CType(ctrl, IAttributeAccessor).SetAttribute("Style", "padding: 0px; text-align: right; margin-top: 2px;")
        ctrl.CommandName = "EditRow"
        ctrl.CssClass = "NewButton"
        ctrl.ID = "imgEdit"
        ctrl.ToolTip = "Edit procedure"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control22
        Return ctrl
    End Function

    Public Sub __DataBinding__control22(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As ImageButton = CType(sender, ImageButton)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' ItemSlno becomes the command argument. hidItemSlno in the same row carries the same
        ' value.
        target.CommandArgument = Convert.ToString(Container.DataItem("ItemSlno"), CultureInfo.CurrentCulture)
        ' Edit is shown only when BMC_SLNO is exactly "N". IIf yields the text "true" or "false",
        ' which CBool turns into the Boolean. Rows with any other value cannot be edited from the
        ' grid.
        target.Visible = CBool(IIf(Container.DataItem("BMC_SLNO") = "N", "true", "false"))
    End Sub

    ''' <summary>
    ''' Row Delete button. It reaches the repeater's ItemCommand as DeleteRow, with the same
    ''' ItemSlno argument the Edit button uses.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As ImageButton
        Dim ctrl As New ImageButton()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "imgDelete"
        CType(ctrl, IAttributeAccessor).SetAttribute("title", "Clear")
        CType(ctrl, IAttributeAccessor).SetAttribute("Style", "padding: 1px; text-align: left; cursor: pointer; margin-top: 2px;")
        ctrl.CssClass = "NewButton"
        ctrl.ImageUrl = "../Img/Clear.png"
        ctrl.ToolTip = "Delete procedure"
        ctrl.CommandName = "DeleteRow"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control23
        Return ctrl
    End Function

    Public Sub __DataBinding__control23(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As ImageButton = CType(sender, ImageButton)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.CommandArgument = Convert.ToString(Container.DataItem("ItemSlno"), CultureInfo.CurrentCulture)
        ' Delete uses the same BMC_SLNO rule as Edit, so the two buttons always appear or
        ' disappear together. Both send ItemSlno as the argument, and the command handler tells
        ' them apart only by CommandName.
        target.Visible = CBool(IIf(Container.DataItem("BMC_SLNO") = "N", "true", "false"))
    End Sub

    ''' <summary>
    ''' Builds one procedure row per data item: the opening literal, nine hidden inputs, the date
    ''' literal, and the Edit and Delete cells. Every control here is created afresh for each
    ''' RepeaterItem, and each bound one takes its values from that item's data.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control10(ByVal __ctrl As Control)
        Dim headLiteral As DataBoundLiteralControl = Me.__BuildControl__control11()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(headLiteral)
        Dim procedureHidden As HtmlInputHidden = Me.__BuildControl__control12()
        parser.AddParsedSubObject(procedureHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim procedureCodeHidden As HtmlInputHidden = Me.__BuildControl__control13()
        parser.AddParsedSubObject(procedureCodeHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim pickupQtyHidden As HtmlInputHidden = Me.__BuildControl__control14()
        parser.AddParsedSubObject(pickupQtyHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim savedHidden As HtmlInputHidden = Me.__BuildControl__control15()
        parser.AddParsedSubObject(savedHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim removedHidden As HtmlInputHidden = Me.__BuildControl__control16()
        parser.AddParsedSubObject(removedHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim editedHidden As HtmlInputHidden = Me.__BuildControl__control17()
        parser.AddParsedSubObject(editedHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim itemSlnoHidden As HtmlInputHidden = Me.__BuildControl__control18()
        parser.AddParsedSubObject(itemSlnoHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        ' hidPrSlNo is followed directly by the date literal, whose first static string closes the
        ' Qty cell that holds all the hidden inputs above.
        Dim prSlnoHidden As HtmlInputHidden = Me.__BuildControl__control19()
        parser.AddParsedSubObject(prSlnoHidden)
        Dim futureDateLiteral As DataBoundLiteralControl = Me.__BuildControl__control20()
        parser.AddParsedSubObject(futureDateLiteral)
        Dim futureDateHidden As HtmlInputHidden = Me.__BuildControl__control21()
        parser.AddParsedSubObject(futureDateHidden)
        ' Closes the date cell and opens the Edit cell. The two action cells are 5% wide each, one
        ' right-aligned and one left-aligned, so the Edit and Delete buttons sit next to each
        ' other across the cell boundary.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""text-align: right; width: 5%;"">" & vbCrLf & "                                            "))
        Dim editButton As ImageButton = Me.__BuildControl__control22()
        parser.AddParsedSubObject(editButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""text-align: left; width: 5%;"">" & vbCrLf & "                                            "))
        Dim deleteButton As ImageButton = Me.__BuildControl__control23()
        parser.AddParsedSubObject(deleteButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                                "))
    End Sub

    ''' <summary>
    ''' Footer procedure text box. Footer controls are not stored in page fields, so code reaches
    ''' this one through the footer RepeaterItem's FindControl with the ID TxtProcedurelist.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "TxtProcedurelist"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "input_allocate4 Mandatory")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 95%;")
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        Return ctrl
    End Function

    ''' <summary>
    ''' TxtFootProcedurelist is a hidden input despite its Txt prefix. It sits beside the visible
    ''' procedure box together with hidProcedurelist and hidFootprocedureCode.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control26() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "TxtFootProcedurelist"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control27() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidProcedurelist"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control28() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidFootprocedureCode"
        Return ctrl
    End Function

    ''' <summary>
    ''' Footer quantity box, the only footer input with a length limit. It shares the numOnly key
    ''' handler with the rows' hidden date inputs.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control29() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        ctrl.TemplateControl = Me
        ctrl.ID = "TxtQty"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "input_allocate2 Mandatory")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 95%; text-align: right;")
        ' The browser limits entry to six characters, at most 999999 if all are digits. numOnly
        ' filters keys in the browser only, so the posted value is not held to either rule.
        ctrl.MaxLength = 6
        CType(ctrl, IAttributeAccessor).SetAttribute("onkeypress", "return numOnly(event);")
        Return ctrl
    End Function

    ''' <summary>
    ''' Hidden partner of the quantity box, again named with a Txt prefix. hidQty follows it in the
    ''' same cell.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control30() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "TxtFootQty"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control31() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidQty"
        Return ctrl
    End Function

    ''' <summary>
    ''' Footer date box. The readonly attribute stops typing in the browser, but the value is still
    ''' posted with the form, so whatever script places in it reaches the server.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control32() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "txtFootFuturedate"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "datepick")
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 71px; text-align: center;")
        CType(ctrl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        Return ctrl
    End Function

    ''' <summary>
    ''' Footer Add button. It has no CommandArgument and no DataBinding handler, so its ItemCommand
    ''' carries only the name AddRow. The values for the new row have to be read from the footer
    ''' inputs beside it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control33() As ImageButton
        Dim ctrl As New ImageButton()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ImageUrl = "../Img/OK.png"
        CType(ctrl, IAttributeAccessor).SetAttribute("Style", "padding: 2px; margin-top: 2px;")
        ctrl.CommandName = "AddRow"
        ctrl.CssClass = "NewButton"
        ctrl.ID = "imgAdd"
        ctrl.ToolTip = "Add procedure"
        Return ctrl
    End Function

    ''' <summary>
    ''' Hidden footer field placed in the same cell as the Clear button, reached, like the rest of
    ''' the footer, through the footer item's FindControl.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control34() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidFootItemSlno"
        Return ctrl
    End Function

    ''' <summary>
    ''' Footer Clear button. Like Add, it reaches the repeater's ItemCommand with a name, ClearItem,
    ''' and no argument.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control35() As ImageButton
        Dim ctrl As New ImageButton()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ImageUrl = "../Img/Clear.png"
        CType(ctrl, IAttributeAccessor).SetAttribute("Style", "padding: 2px; cursor: pointer; margin-top: 2px;")
        ctrl.CommandName = "ClearItem"
        ctrl.CssClass = "NewButton"
        ctrl.ID = "imgclear"
        ctrl.ToolTip = "Clear procedure"
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the footer entry row. Its first chunk starts at 4078, where the header's chunk ended,
    ''' and runs 322 to reach 4400, the offset the second repeater's header uses next. Everything
    ''' else here is inline text between the controls.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control24(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4078, 322, True))
        Dim procedureListText As HtmlInputText = Me.__BuildControl__control25()
        parser.AddParsedSubObject(procedureListText)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim footProcedureListHidden As HtmlInputHidden = Me.__BuildControl__control26()
        parser.AddParsedSubObject(footProcedureListHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim procedureListHidden As HtmlInputHidden = Me.__BuildControl__control27()
        parser.AddParsedSubObject(procedureListHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim footProcedureCodeHidden As HtmlInputHidden = Me.__BuildControl__control28()
        parser.AddParsedSubObject(footProcedureCodeHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""width: 10%;"">" & vbCrLf & "                                            "))
        Dim qtyText As HtmlInputText = Me.__BuildControl__control29()
        parser.AddParsedSubObject(qtyText)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim footQtyHidden As HtmlInputHidden = Me.__BuildControl__control30()
        parser.AddParsedSubObject(footQtyHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim qtyHidden As HtmlInputHidden = Me.__BuildControl__control31()
        parser.AddParsedSubObject(qtyHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""text-align:center"">" & vbCrLf & "                                            " & vbCrLf & "                                            "))
        Dim futureDateText As HtmlInputText = Me.__BuildControl__control32()
        parser.AddParsedSubObject(futureDateText)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""text-align: right; width: 5%;"">" & vbCrLf & "                                            "))
        Dim addButton As ImageButton = Me.__BuildControl__control33()
        parser.AddParsedSubObject(addButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""text-align: left; width: 5%;"">" & vbCrLf & "                                            "))
        Dim footItemSlnoHidden As HtmlInputHidden = Me.__BuildControl__control34()
        parser.AddParsedSubObject(footItemSlnoHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim clearButton As ImageButton = Me.__BuildControl__control35()
        parser.AddParsedSubObject(clearButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                                    </table>" & vbCrLf & "                                "))
    End Sub

    ''' <summary>
    ''' Creates the procedure repeater. Each DataBind instantiates the header, then the item
    ''' template once per data row, then the footer, and raises DataBinding on the bound controls
    ''' above. With an empty source, the header and footer still render, leaving only the entry row.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlRptProcedReq() As Repeater
        Dim ctrl As New Repeater()
        ' The field is assigned before the templates, so page code refers to this same repeater
        ' instance.
        Me.RptProcedReq = ctrl
        ctrl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control9))
        ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control10))
        ' The footer is the entry row: procedure text, quantity, date, Add (AddRow) and Clear
        ' (ClearItem). It also closes the table that the header resource opens, so header and
        ' footer must change together.
        ctrl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control24))
        ctrl.ID = "RptProcedReq"
        Return ctrl
    End Function

    ''' <summary>
    ''' Scrolling container for the procedure repeater, stored in divprocdetl. Overflow auto with
    ''' 100% height keeps a long list inside the box instead of stretching the page.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControldivprocdetl() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        Me.divprocdetl = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "divprocdetl"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 100%; height: 100%; overflow: auto; box-sizing: border-box; padding: 5px;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        Dim procedureRepeater As Repeater = Me.__BuildControlRptProcedReq()
        parser.AddParsedSubObject(procedureRepeater)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Header of the earlier-requests repeater: one chunk from 4400 of length 1593, ending at 5993,
    ''' which is where UpdatePanel2's template starts.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control36(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4400, 1593, True))
    End Sub

    ''' <summary>
    ''' Opens each earlier-request row with three cells: Slno at 3%, ReqNo at 24% and OutletName at
    ''' 24%. Static string 3 is only indentation, so the outlet code hidden input lands inside the
    ''' OutletName cell.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control38() As DataBoundLiteralControl
        Dim ctrl As New DataBoundLiteralControl(4, 3)
        ctrl.TemplateControl = Me
        ctrl.SetStaticString(0, vbCrLf & "                                    <tr>" & vbCrLf & "                                        <td style=""width: 3%;"">" & vbCrLf & "                                            ")
        ctrl.SetStaticString(1, vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""width: 24%;"">" & vbCrLf & "                                            ")
        ctrl.SetStaticString(2, vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""width: 24%;"">" & vbCrLf & "                                            ")
        ctrl.SetStaticString(3, vbCrLf & "                                            ")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control38
        Return ctrl
    End Function

    ''' <summary>
    ''' Each bound row here must expose Slno, ReqNo, OutletName, OutletCode, DoctorName, DoctorCode,
    ''' ProcedureDate and PRC_CANCEL.
    ''' </summary>
    Public Sub __DataBind__control38(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, Convert.ToString(Container.DataItem("Slno"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(1, Convert.ToString(Container.DataItem("ReqNo"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(2, Convert.ToString(Container.DataItem("OutletName"), CultureInfo.CurrentCulture))
    End Sub

    ''' <summary>
    ''' Hidden outlet code for the row. Like every control in this template, it exists once per row
    ''' and is not kept in a page field.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control39() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        ctrl.ID = "hdnoutletCode"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control39
        Return ctrl
    End Function

    Public Sub __DataBinding__control39(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = Convert.ToString(Container.DataItem("OutletCode"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Closes the outlet cell and opens the 24% doctor cell with DoctorName as text. The two hidden
    ''' doctor inputs that follow stay inside that cell.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control40() As DataBoundLiteralControl
        Dim ctrl As New DataBoundLiteralControl(2, 1)
        ctrl.TemplateControl = Me
        ctrl.SetStaticString(0, vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""width: 24%;"">" & vbCrLf & "                                            ")
        ctrl.SetStaticString(1, vbCrLf & "                                            ")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control40
        Return ctrl
    End Function

    Public Sub __DataBind__control40(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, Convert.ToString(Container.DataItem("DoctorName"), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control41() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        ctrl.ID = "hdnDoctorCode"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control41
        Return ctrl
    End Function

    Public Sub __DataBinding__control41(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = Convert.ToString(Container.DataItem("DoctorCode"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' hdndocName repeats the DoctorName text in a hidden input. This copy posts back with the
    ''' form, while the visible literal text does not.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control42() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ctrl.TemplateControl = Me
        ctrl.ID = "hdndocName"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control42
        Return ctrl
    End Function

    Public Sub __DataBinding__control42(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = Convert.ToString(Container.DataItem("DoctorName"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Closes the doctor cell, opens a 22% cell for ProcedureDate, then opens the narrow centred
    ''' cell that holds the View button.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control43() As DataBoundLiteralControl
        Dim ctrl As New DataBoundLiteralControl(2, 1)
        ctrl.TemplateControl = Me
        ctrl.SetStaticString(0, vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""width: 22%;"">" & vbCrLf & "                                            ")
        ctrl.SetStaticString(1, vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""width: 3%; text-align: center;"">" & vbCrLf & "                                            ")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control43
        Return ctrl
    End Function

    Public Sub __DataBind__control43(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' ProcedureDate is formatted with the current culture, so the date text follows the
        ' culture set in InitializeCulture.
        target.SetDataBoundString(0, Convert.ToString(Container.DataItem("ProcedureDate"), CultureInfo.CurrentCulture))
    End Sub

    ''' <summary>
    ''' Row View button. No ImageUrl or CssClass is set here, because both are chosen per row when
    ''' the button is bound. The skin is applied before the remaining properties.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControl__control44() As ImageButton
        Dim ctrl As New ImageButton()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        CType(ctrl, IAttributeAccessor).SetAttribute("Style", "padding: 2px; margin-top: 2px;")
        ctrl.CommandName = "ViewRow"
        ctrl.ID = "imgView"
        ctrl.ToolTip = "View Item"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control44
        Return ctrl
    End Function

    Public Sub __DataBinding__control44(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As ImageButton = CType(sender, ImageButton)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' A cancelled request (PRC_CANCEL "Y") gets the Billed image and loses the NewButton
        ' class. The button keeps its ViewRow command, so a click still posts back with the ReqNo.
        target.ImageUrl = Convert.ToString(IIf(Container.DataItem("PRC_CANCEL") = "Y", "../Img/Billed.png", "../Img/Edit.png"), CultureInfo.CurrentCulture)
        target.CssClass = Convert.ToString(IIf(Container.DataItem("PRC_CANCEL") = "Y", "", "NewButton"), CultureInfo.CurrentCulture)
        target.CommandArgument = Convert.ToString(Container.DataItem("ReqNo"), CultureInfo.CurrentCulture)
        ' The outlet and doctor codes travel as data-out and data-doc attributes, so browser
        ' script can read them from the clicked button. They are not sent to the server as command
        ' data.
        CType(target, IAttributeAccessor).SetAttribute("data-out", Convert.ToString(Container.DataItem("OutletCode"), CultureInfo.CurrentCulture))
        CType(target, IAttributeAccessor).SetAttribute("data-doc", Convert.ToString(Container.DataItem("DoctorCode"), CultureInfo.CurrentCulture))
    End Sub

    ''' <summary>
    ''' Builds one earlier-request row, adding in order the row literal, outlet code, doctor
    ''' literal, two doctor hidden inputs, date literal and View button, then the closing tags. The
    ''' order matters because each literal's static strings close the cell the previous controls sit
    ''' in.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control37(ByVal __ctrl As Control)
        Dim headLiteral As DataBoundLiteralControl = Me.__BuildControl__control38()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(headLiteral)
        ' Outlet, doctor code and doctor name are each kept in per-row hidden inputs, so the
        ' chosen earlier request can be read back on postback.
        Dim outletCodeHidden As HtmlInputHidden = Me.__BuildControl__control39()
        parser.AddParsedSubObject(outletCodeHidden)
        Dim doctorNameLiteral As DataBoundLiteralControl = Me.__BuildControl__control40()
        parser.AddParsedSubObject(doctorNameLiteral)
        Dim doctorCodeHidden As HtmlInputHidden = Me.__BuildControl__control41()
        parser.AddParsedSubObject(doctorCodeHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim doctorNameHidden As HtmlInputHidden = Me.__BuildControl__control42()
        parser.AddParsedSubObject(doctorNameHidden)
        Dim procedureDateLiteral As DataBoundLiteralControl = Me.__BuildControl__control43()
        parser.AddParsedSubObject(procedureDateLiteral)
        Dim viewButton As ImageButton = Me.__BuildControl__control44()
        parser.AddParsedSubObject(viewButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                                "))
    End Sub

    ''' <summary>
    ''' Holds no server controls. It is plain text written once after all the rows.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control45(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </table>" & vbCrLf & "                                "))
    End Sub

    ''' <summary>
    ''' Creates the earlier-requests repeater and stores it in RptItemDetails. Unlike the procedure
    ''' repeater, its footer has no entry row, so it only lists rows.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlRptItemDetails() As Repeater
        Dim ctrl As New Repeater()
        Me.RptItemDetails = ctrl
        ctrl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control36))
        ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control37))
        ' The footer only writes the closing table tag for the table opened in the header
        ' resource. Removing either side leaves unbalanced markup.
        ctrl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control45))
        ctrl.ID = "RptItemDetails"
        Return ctrl
    End Function

    ''' <summary>
    ''' Scrolling box for the earlier-requests list, stored in divlistdetl, with the same inline
    ''' style as divprocdetl.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControldivlistdetl() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        Me.divlistdetl = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "divlistdetl"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 100%; height: 100%; overflow: auto; box-sizing: border-box; padding: 5px;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        Dim itemRepeater As Repeater = Me.__BuildControlRptItemDetails()
        parser.AddParsedSubObject(itemRepeater)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Select button, stored in btSearchByPack, with the NewButton class shared by the other action
    ''' buttons.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlbtSearchByPack() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        Me.btSearchByPack = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "btSearchByPack"
        ctrl.Value = "Select"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        ' Hidden with display:none but still rendered. As an HtmlInputButton of type "button" it
        ' does not submit the form by itself.
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none")
        Return ctrl
    End Function

    ''' <summary>
    ''' View Previous button, stored in btnView. It keeps the default submit behaviour, so it
    ''' renders as a submit input and posts back through the normal form submit rather than
    ''' __doPostBack.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnView() As Button
        Dim ctrl As New Button()
        Me.btnView = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnView"
        ctrl.ToolTip = "Click to view previous"
        ctrl.Text = "View Previous"
        ctrl.CssClass = "NewButton"
        CType(ctrl, IAttributeAccessor).SetAttribute("Style", "padding: 5px; height: 36px; width: 100px;")
        Return ctrl
    End Function

    ''' <summary>
    ''' Save button, stored in btSave. It sits inside UpdatePanel2, so with the panel's defaults its
    ''' click is a partial postback.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlbtSave() As Button
        Dim ctrl As New Button()
        Me.btSave = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btSave"
        ctrl.ToolTip = "Click to save"
        ' With submit behaviour off, the button renders as type="button" and posts back through
        ' __doPostBack. Pressing Enter in a text box does not trigger Save.
        ctrl.UseSubmitBehavior = False
        ' The access key must stay the same letter as the "[Alt+S]" in the text. Likewise
        ' btnCancel keeps C and the static Close button keeps O.
        ctrl.AccessKey = "S"
        ctrl.Text = "Save[Alt+S]"
        ctrl.CssClass = "NewButton"
        CType(ctrl, IAttributeAccessor).SetAttribute("Style", "padding: 5px; height: 36px; width: 100px;")
        Return ctrl
    End Function

    ''' <summary>
    ''' Clear button, stored in btnCancel. Its size matches the other action buttons except for a
    ''' 37px height instead of 36px.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnCancel() As Button
        Dim ctrl As New Button()
        Me.btnCancel = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnCancel"
        ctrl.Text = "Clear[Alt+C]"
        ctrl.AccessKey = "C"
        ctrl.CssClass = "NewButton"
        CType(ctrl, IAttributeAccessor).SetAttribute("Style", "padding: 5px; height: 37px; width: 100px;")
        ' A control with Visible False is not rendered at all. Script on the page cannot find
        ' btnCancel until server code sets Visible to True.
        ctrl.Visible = False
        Return ctrl
    End Function

    ''' <summary>
    ''' Dummy button stored in btndummy. As a regular Button inside UpdatePanel2, its postback is
    ''' partial like Save's.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlbtndummy() As Button
        Dim ctrl As New Button()
        Me.btndummy = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btndummy"
        ctrl.Text = "Dummy"
        ctrl.CssClass = "NewButton"
        ' This button is hidden with CSS and not with Visible. It stays in the page and can still
        ' post back when clicked from script.
        CType(ctrl, IAttributeAccessor).SetAttribute("Style", "padding: 5px; height: 36px; width: 100px; display: none;")
        Return ctrl
    End Function

    ''' <summary>
    ''' The page-level hidden fields start here. Unlike the repeater's hidden inputs, these are
    ''' stored in page fields, so code reads them directly by name.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlhidProcedureCodeOldFOOTER() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hidProcedureCodeOldFOOTER = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidProcedureCodeOldFOOTER"
        Return ctrl
    End Function

    ''' <summary>
    ''' hdnChanged is a page field. Like every input in the form, its value is posted on both full
    ''' and partial postbacks.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnChanged() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnChanged = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnChanged"
        Return ctrl
    End Function

    ''' <summary>
    ''' hdnMode, another page-level hidden field, follows the same pattern.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnMode() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnMode = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnMode"
        Return ctrl
    End Function

    ''' <summary>
    ''' HidPrevReqNo, another page-level hidden field, follows the same pattern.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlHidPrevReqNo() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.HidPrevReqNo = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "HidPrevReqNo"
        Return ctrl
    End Function

    ''' <summary>
    ''' hdnErx is the last page-level hidden field inside UpdatePanel2.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnErx() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnErx = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnErx"
        Return ctrl
    End Function

    ''' <summary>
    ''' Fills UpdatePanel2 with the common procedure list, the two scrolling list boxes, the action
    ''' buttons and the page-level hidden fields. Resource chunks run 5993+524=6517 and
    ''' 6517+274=6791. The chunk at 6791 is the one the form builder writes before UpdatePanel1.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control6(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5993, 524, True))
        Dim commonProcedureList As DropDownList = Me.__BuildControlDdlCommnProc()
        parser.AddParsedSubObject(commonProcedureList)
        ' This literal closes the table and div opened by the 5993 chunk, so the common procedure
        ' list is the last control inside them.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </td>" & vbCrLf & "                                </tr>" & vbCrLf & "                            </table>" & vbCrLf & "                        </div>" & vbCrLf & "                        "))
        ' The procedure list and the earlier-requests list are separate divs, each scrolling
        ' within its own box.
        Dim procedureDetailDiv As HtmlGenericControl = Me.__BuildControldivprocdetl()
        parser.AddParsedSubObject(procedureDetailDiv)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Dim listDetailDiv As HtmlGenericControl = Me.__BuildControldivlistdetl()
        parser.AddParsedSubObject(listDetailDiv)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        ' The Select button sits between the two list boxes and the 6517 chunk. It is the only
        ' HtmlInputButton on the page.
        Dim searchByPackButton As HtmlInputButton = Me.__BuildControlbtSearchByPack()
        parser.AddParsedSubObject(searchByPackButton)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6517, 274, True))
        Dim viewButton As Button = Me.__BuildControlbtnView()
        parser.AddParsedSubObject(viewButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        Dim saveButton As Button = Me.__BuildControlbtSave()
        parser.AddParsedSubObject(saveButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        Dim cancelButton As Button = Me.__BuildControlbtnCancel()
        parser.AddParsedSubObject(cancelButton)
        ' The Close button is plain markup with no server control behind it. Any behaviour comes
        ' from client script only.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                <input name=""CloseButton"" type=""button"" class=""NewButton"" title=""Click to close"" accesskey=""O"" id=""CloseButton"" value=""Close[Alt+O]"" style=""padding: 5px; height: 36px; width: 100px;"">" & vbCrLf & "                                "))
        Dim dummyButton As Button = Me.__BuildControlbtndummy()
        parser.AddParsedSubObject(dummyButton)
        ' This literal closes two divs around the action buttons. The hidden fields after it lie
        ' outside them but still inside UpdatePanel2.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </div>" & vbCrLf & "                        </div>" & vbCrLf & "                        "))
        Dim oldFooterCodeHidden As HtmlInputHidden = Me.__BuildControlhidProcedureCodeOldFOOTER()
        parser.AddParsedSubObject(oldFooterCodeHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Dim changedHidden As HtmlInputHidden = Me.__BuildControlhdnChanged()
        parser.AddParsedSubObject(changedHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Dim modeHidden As HtmlInputHidden = Me.__BuildControlhdnMode()
        parser.AddParsedSubObject(modeHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Dim prevReqNoHidden As HtmlInputHidden = Me.__BuildControlHidPrevReqNo()
        parser.AddParsedSubObject(prevReqNoHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Dim erxHidden As HtmlInputHidden = Me.__BuildControlhdnErx()
        parser.AddParsedSubObject(erxHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
    End Sub

    ''' <summary>
    ''' Creates the main detail panel and stores it in UpdatePanel2. The inline style is set only if
    ''' the panel passes the IAttributeAccessor check. If it does not, the panel gets no inline
    ''' style and the 100% height is not applied.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlUpdatePanel2() As UpdatePanel
        Dim ctrl As New UpdatePanel()
        Me.UpdatePanel2 = ctrl
        ' With the default UpdateMode of Always, this panel also refreshes on the outlet
        ' dropdown's partial postbacks.
        ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control6))
        ctrl.ID = "UpdatePanel2"
        If TypeOf ctrl Is IAttributeAccessor Then CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 100%; height: 100%; box-sizing: border-box;")
        Return ctrl
    End Function

    ''' <summary>
    ''' Creates the server form and stores it in ProcedureRequest. Every server control on the page
    ''' is built as a descendant of this form.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlProcedureRequest() As HtmlForm
        Dim ctrl As New HtmlForm()
        Me.ProcedureRequest = ctrl
        ctrl.ID = "ProcedureRequest"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Dim scriptManager As ScriptManager = Me.__BuildControlScriptManager1()
        ' The ScriptManager is added before both update panels. The panels need it on the page
        ' when they initialise.
        parser.AddParsedSubObject(scriptManager)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        ' The progress control sits outside both panels, so a panel refresh never replaces it.
        Dim loadMessage As UpdateProgress = Me.__BuildControldivLoadMessage()
        parser.AddParsedSubObject(loadMessage)
        ' The 6791 chunk of length 351 ends at 7142, the first offset the render method writes.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6791, 351, True))
        Dim headerPanel As UpdatePanel = Me.__BuildControlUpdatePanel1()
        parser.AddParsedSubObject(headerPanel)
        ' UpdatePanel2 sits inside divdetl, which takes 84% of the height. Its own style of 100%
        ' height fills that box.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <div class=""Clear"">" & vbCrLf & "            </div>" & vbCrLf & "            <div id=""divdetl"" style=""width: 100%; height: 84%; box-sizing: border-box;"">" & vbCrLf & "                "))
        Dim detailPanel As UpdatePanel = Me.__BuildControlUpdatePanel2()
        parser.AddParsedSubObject(detailPanel)
        ' The trailing literal closes divdetl and two outer divs opened earlier in resource text.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            </div>" & vbCrLf & "        </div>" & vbCrLf & "    </div>" & vbCrLf & "    <!--SummaryDiv""-->" & vbCrLf & "    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the whole control tree once per request: culture first, then the form and everything
    ''' in it, then the render delegate. The page itself gets a single child, the form.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As bloodbank_bbprocedurerequest_aspx)
        ' Culture is set before any control exists. Every binding below formats with
        ' CultureInfo.CurrentCulture, so Qty, FutureDate and ProcedureDate render in the culture
        ' chosen here.
        Me.InitializeCulture()
        ' Building the form creates the panels and repeaters beneath it. Their template content is
        ' instantiated later by those controls themselves.
        Dim form As HtmlForm = Me.__BuildControlProcedureRequest()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(form)
        ' The page does not render its children one by one. This delegate writes the static markup
        ' around the form and places the form inside it.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__Render__control1))
    End Sub

    ''' <summary>
    ''' Writes the page around the form: five resource chunks with the encoded query values and
    ''' Timeval between them, then the form, then the closing tags. Offsets start at 7142, where the
    ''' form builder's last chunk ended (6791+351), and the final chunk ends at 25025+3389=28414.
    ''' </summary>
    Private Sub __Render__control1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        ' The five resource chunks are laid end to end: 7142+1453=8595, 8595+4468=13063,
        ' 13063+1724=14787, 14787+10238=25025. Each offset must equal the previous offset plus its
        ' length, or the page markup comes out cut or doubled.
        Me.WriteUTF8ResourceString(__w, 7142, 1453, True)
        ' Each query value is passed through JavaScriptStringEncode because it lands inside a
        ' single-quoted script string. Quotes, backslashes and line breaks come out escaped, so
        ' the value cannot end the string early. A missing parameter writes nothing and leaves the
        ' script string empty.
        __w.Write(System.Web.HttpUtility.JavaScriptStringEncode(Request("Popup")))
        Me.WriteUTF8ResourceString(__w, 8595, 4468, True)
        ' The Module value is encoded the same way as Popup before it is placed into its script
        ' string.
        __w.Write(System.Web.HttpUtility.JavaScriptStringEncode(Request("Module")))
        ' This literal closes the script string opened just before it and reads the outlet from
        ' the browser when the script runs. The selector '#DdlOutLets' only matches while the
        ' dropdown keeps that ID and no naming container above it changes its client id.
        __w.Write("' + '&Outlet=' + $('#DdlOutLets').val() + '&PdCode=' + '")
        ' PdCode is written straight after the literal's opening quote, so the encoded value
        ' becomes the content of that script string.
        __w.Write(System.Web.HttpUtility.JavaScriptStringEncode(Request("PdCode")))
        Me.WriteUTF8ResourceString(__w, 13063, 1724, True)
        ' DoCode is encoded the same way and sits between the 13063 and 14787 chunks.
        __w.Write(System.Web.HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        Me.WriteUTF8ResourceString(__w, 14787, 10238, True)
        ' Timeval is a member of the base page type. Its text form is written between the 14787
        ' and 25025 chunks.
        __w.Write(Timeval)
        Me.WriteUTF8ResourceString(__w, 25025, 3389, True)
        ' Controls(0) is the form, because the tree builder adds the form as the page's only
        ' child. Adding another top-level control before it would render the wrong control here.
        parameterContainer.Controls(0).RenderControl(__w)
        ' The closing body and html tags are written after the form, so nothing may be rendered
        ' after this line.
        __w.Write(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' The base initialisation runs first, before the resource pointer and the tree are set up.
        MyBase.FrameworkInitialize()
        ' The string resource pointer has to be set before the tree is built. Every
        ' CreateResourceBasedLiteralControl call made during the build reads its text through this
        ' pointer.
        Me.SetStringResourcePointer(__stringResource, 0)
        ' The tree is built here, once per request: after the resource pointer is set and before
        ' the dependencies and request validation.
        Me.__BuildControlTree(Me)
        ' Each request adds the shared wrapped dependency list that the constructor built.
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' This turns on request validation. Posted or query values that look like markup raise an
        ' error when they are read, not at this call.
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' This number takes part in checking view state posted back to this page type. Changing it
        ' makes view state from pages already open in a browser fail to load.
        Return -145438066
    End Function

    ''' <summary>
    ''' Forwards to the base page. The whole page life cycle runs inside this call, including
    ''' FrameworkInitialize above.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
