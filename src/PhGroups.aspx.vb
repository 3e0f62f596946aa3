' Lets a signed-in user manage named groups and each group's members. The data lives in one
' DataSet: its first table lists group names and its second holds member rows (name, cell, grn),
' linked to a group by grn. ReloadGroups loads the DataSet through xmlCmd.LoadData and stores it
' in Session("DSet"). Every handler then reads that session copy, edits it and passes it to
' xmlCmd.WriteData before rebinding. The dropdown dList1 picks the group, with a placeholder at
' index 0. The DataGrid dgrid1 pages through that group's members in a filtered DataView; its row
' handlers turn the page-relative index into a view position, change that row, save, then choose
' the page to show.
Imports System
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class PhGroups

    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Filled from Session("UserID") in Page_Load; the handlers that save still pass the session
    ''' value straight to xmlCmd.WriteData.
    ''' </summary>
    Public UserID As String

    ''' <summary>
    ''' Set only inside dlist1_SelectedIndexChanged. A new page instance serves each request, so the
    ''' value does not carry over between postbacks.
    ''' </summary>
    Dim gr As String

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents EditText1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents EditText2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents EditText3 As System.Web.UI.WebControls.TextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This call is required by the ASP.NET Web Form Designer.
        '
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without a user in the session the page cannot load or save data, so control moves to
        ' Default.aspx; Server.Transfer ends this page's processing.
        If Session("UserID") = Nothing Then
            Server.Transfer("Default.aspx")
        End If
        UserID = CType(Session("UserID"), String)

        ' Messages are cleared on every request so only the current action's results show;
        ' lblInfo1 is hidden again even after a group change set its text.
        lblError.Text = ""
        lblErr2.Text = ""
        lblInfo2.Text = ""
        lblInfo1.Visible = False

        ' The dropdown is filled and the DataSet loaded only on the first request. On postbacks
        ' the dropdown keeps its items through view state, and handlers use Session("DSet").
        If Not Me.Page.IsPostBack Then
            Try
                Call ReloadGroups(0)
            Catch ex As Exception
                lblError.Text = ex.Message
            End Try
        End If


    End Sub

    Private Sub BtnNewGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNewGroup.Click
        'Check if string is entered
        If Len(Trim(txtAdd.Text)) = 0 Then
            Exit Sub
        End If
        Dim strNew As String = Trim(txtAdd.Text)
        Dim newRow As DataRow
        Dim i As Integer
        Dim ds As DataSet = CType(Session("DSet"), DataSet)

        ' The dropdown holds the placeholder at index 0 and then one item per group row, so
        ' indexes 1 to Rows.Count cover the groups; with 3 groups the loop checks items 1, 2 and
        ' 3. A name already present just clears the box.
        Try
            'Check if entry is unique
            For i = 1 To ds.Tables(0).Rows.Count
                If dList1.Items(i).Value = strNew Then
                    txtAdd.Text = ""
                    Exit Sub
                End If
            Next

            'If entry is unique
            newRow = ds.Tables(0).NewRow()
            newRow.Item("group") = Trim(txtAdd.Text)
            ds.Tables(0).Rows.Add(newRow)
            'Write the data back to the file
            xmlCmd.WriteData(Session("UserID"), ds)
            txtAdd.Text = ""
            ' ReloadGroups(1) selects index Rows.Count, the last group, which is the one just
            ' appended; ReloadGrid with par 0 then shows its members or the empty-group message.
            Call ReloadGroups(1)
            Call ReloadGrid(dList1.SelectedValue, 0)
            lnkAddNew.Visible = True
            lnkFile.Visible = True

        Catch ex As Exception
            lblError.Text = ex.Message
        End Try

    End Sub

    Public Sub dgrid1_Page(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        Try
            ' Any open edit is dropped because EditItemIndex is page-relative and would land on a
            ' different row of the new page; par 1 rebinds from the session copy.
            dgrid1.EditItemIndex = -1
            dgrid1.CurrentPageIndex = e.NewPageIndex
            Call ReloadGrid(dList1.SelectedValue, 1)
            lnkAddNew.Visible = True
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    Public Sub dgrid1_Edit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Try
            ' A second Edit click while a row is open is ignored, so only one row is edited at a
            ' time.
            If dgrid1.EditItemIndex = -1 Then
                dgrid1.EditItemIndex = e.Item.ItemIndex
                Call ReloadGrid(dList1.SelectedValue, 1)
                lnkAddNew.Visible = True
            End If
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub


    Public Sub dgrid1_Update(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        'Operation has at least one member for Group any member

        Dim EditNo As TextBox = Nothing
        Dim EditName As TextBox = Nothing

        Try
            EditNo = CType(e.Item.FindControl("txtNo"), TextBox)
            EditName = CType(e.Item.FindControl("txtName"), TextBox)

            Dim ds As DataSet = CType(Session("DSet"), DataSet)
            Dim dv As New DataView
            With dv
                .Table = ds.Tables(1)
                ' Single quotes are doubled so the RowFilter literal stays valid: a group named
                ' Team's becomes grn = 'Team''s'. The view keeps table order, matching the grid's
                ' rows.
                .RowFilter = "grn = '" & Replace(dList1.SelectedValue, "'", "''") & "'"
                .AllowEdit = True
            End With

            Dim nPg As Integer
            ' Turns the page-relative row index into a position in the filtered view: with
            ' PageSize 10, row 3 on page index 2 is position 23.
            Dim itemNum As Integer = Int(e.Item.ItemIndex)
            If dgrid1.CurrentPageIndex = 0 Then
                itemNum = itemNum
            Else
                itemNum = dgrid1.CurrentPageIndex * dgrid1.PageSize + itemNum
            End If

            ' Clearing both boxes deletes the member instead of saving blanks. This also removes a
            ' blank row added by Add New.
            If EditNo.Text = "" And EditName.Text = "" Then
                dv.Delete(itemNum)
                ' Picks a 1-based page after the delete, with PageSize 10. Position 23 gives
                ' Int(2.3)+1 = 3, the same page. Position 20, the first row of page index 2, gives
                ' 20/10 = 2, the page before. Any position up to 10 gives page 1.
                If itemNum <= Int(dgrid1.PageSize) Then
                    nPg = 1
                ElseIf e.Item.ItemIndex = 0 Then
                    nPg = Int(itemNum / (Int(dgrid1.PageSize)))
                Else
                    nPg = Int(itemNum / (Int(dgrid1.PageSize))) + 1
                End If
            Else
                ' A saved edit stays on the row's own page: position 23 with PageSize 10 gives
                ' page 3.
                If itemNum < dgrid1.PageSize Then
                    nPg = 1
                Else
                    nPg = Int(itemNum / dgrid1.PageSize) + 1
                End If
                Dim rowView As DataRowView
                Dim editText As TextBox = Nothing
                rowView = dv.Item(itemNum)

                ' Text from txtNo goes to the name column and text from txtName to cell. grn is
                ' set again to the selected group so the row stays in this group's view.
                editText = CType(e.Item.FindControl("txtNo"), TextBox)
                rowView("name") = editText.Text

                editText = CType(e.Item.FindControl("txtName"), TextBox)
                rowView("cell") = editText.Text
                rowView("grn") = dList1.SelectedValue
                rowView.EndEdit()
            End If

            'Write the data back to the file
            xmlCmd.WriteData(Session("UserID"), ds)
            ' nPg is 1-based, hence the minus one for the zero-based CurrentPageIndex. par 0 then
            ' replaces the session DataSet with a fresh load before binding.
            dgrid1.CurrentPageIndex = nPg - 1
            dgrid1.EditItemIndex = -1
            Call ReloadGrid(dList1.SelectedValue, 0)
            lnkAddNew.Visible = True
            lnkFile.Visible = True

        Catch ex As Exception
            lblError.Text = ex.Message

        End Try
    End Sub
    '********Help**************
    Public Sub dgrid1_Cancel(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        'Operation has at least one member for Group any member

        Dim EditNo As TextBox = Nothing
        Dim EditName As TextBox = Nothing
        EditNo = CType(e.Item.FindControl("txtNo"), TextBox)
        EditName = CType(e.Item.FindControl("txtName"), TextBox)

        Try
            Dim ds As DataSet = CType(Session("DSet"), DataSet)
            Dim dv As New DataView
            With dv
                .Table = ds.Tables(1)
                .RowFilter = "grn = '" & Replace(dList1.SelectedValue, "'", "''") & "'"
                .AllowEdit = True
            End With

            ' Defaults to staying on the current page. The page is recomputed only when a blank
            ' row is removed, using the same rule as dgrid1_Update.
            Dim nPg As Integer = dgrid1.CurrentPageIndex + 1
            Dim itemNum As Integer = Int(e.Item.ItemIndex)

            ' Same page-to-view position conversion as dgrid1_Update.
            If dgrid1.CurrentPageIndex = 0 Then
                itemNum = itemNum
            Else
                itemNum = dgrid1.CurrentPageIndex * dgrid1.PageSize + itemNum
            End If

            If EditNo.Text = "" And EditName.Text = "" Then
                'When no change was made to grid - clicking on Add New generates a Cancel event 
                dv.Delete(itemNum)
                If itemNum <= Int(dgrid1.PageSize) Then
                    nPg = 1
                ElseIf e.Item.ItemIndex = 0 Then
                    nPg = Int(itemNum / (Int(dgrid1.PageSize)))
                Else
                    nPg = Int(itemNum / (Int(dgrid1.PageSize))) + 1
                End If
            End If

            'Write the data back to the file
            xmlCmd.WriteData(Session("UserID"), ds)
            ' The DataSet is saved even when nothing was deleted. The grid then closes editing and
            ' rebinds from a fresh load.
            dgrid1.CurrentPageIndex = nPg - 1
            dgrid1.EditItemIndex = -1
            Call ReloadGrid(dList1.SelectedValue, 0)
            lnkAddNew.Visible = True
            lnkFile.Visible = True

        Catch ex As Exception
            lblError.Text = ex.Message

        End Try
    End Sub
    '********Help**************
    Public Sub dgrid1_Delete(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        Dim ds As DataSet = CType(Session("DSet"), DataSet)
        Dim dv As New DataView

        ' get to the selected row and delete
        Dim itemNum As Integer    'Pos. of member on its page
        Dim nPg As Integer        'Page# to be displayed

        Try
            With dv
                .Table = ds.Tables(1)
                .RowFilter = "grn = '" & Replace(dList1.SelectedValue, "'", "''") & "'"
                .AllowEdit = True
            End With

            ' Converts to the view position as in dgrid1_Update. That row is removed from the
            ' session DataSet, which is saved before the page is chosen.
            itemNum = Int(e.Item.ItemIndex)
            If dgrid1.CurrentPageIndex = 0 Then
                itemNum = itemNum
            Else
                itemNum = Int(dgrid1.CurrentPageIndex) * Int(dgrid1.PageSize) + itemNum
            End If

            dv.Delete(itemNum)

            'Write the data back to the file
            xmlCmd.WriteData(Session("UserID"), ds)

            ' Same page rule as a delete in dgrid1_Update, so deleting the first row of a later
            ' page steps back one page.
            If itemNum <= Int(dgrid1.PageSize) Then
                nPg = 1
            ElseIf e.Item.ItemIndex = 0 Then
                nPg = Int(itemNum / (Int(dgrid1.PageSize)))
            Else
                nPg = Int(itemNum / (Int(dgrid1.PageSize))) + 1
            End If


            dgrid1.CurrentPageIndex = nPg - 1
            ' txt shows the zero-based page index the grid will display.
            txt.Text = CType(dgrid1.CurrentPageIndex, String)
            dgrid1.EditItemIndex = -1

            Call ReloadGrid(dList1.SelectedValue, 0)
            lnkFile.Visible = True
            lnkAddNew.Visible = True

        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
        ' Repeated after the Try so the Add New link shows even when the delete raised an error.
        lnkAddNew.Visible = True

    End Sub
    

    Public Sub dgrid1_Add(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkAddNew.Click
        ' Index 0 is the placeholder, so a real group must be chosen first.
        If dList1.SelectedIndex = 0 Then
            lblErr2.Text = "Select a group."
            Exit Sub
        End If
        Dim ds As DataSet
        Dim dv As New DataView
        ds = CType(Session("DSet"), DataSet)
        Dim strGr As String = dList1.SelectedValue

        ' Binds the group's current members from the session copy before the blank row is added.
        Call ReloadGrid(strGr, 1)
        'check the last page count
        Dim rowg As DataRow
        Try
            If dList1.SelectedItem.Value = "Group List Empty" Then
                Exit Sub
            End If
            dgrid1.Visible = True
            ' A blank member row tied to the selected group is added and saved at once. If both
            ' fields are left empty, Update or Cancel later deletes it.
            rowg = ds.Tables(1).NewRow
            rowg("name") = ""
            rowg("cell") = ""
            rowg("grn") = dList1.SelectedValue
            ds.Tables(1).Rows.Add(rowg)
            xmlCmd.WriteData(Session("UserID"), ds)

            With dv
                .Table = ds.Tables(1)
                .RowFilter = "grn = '" & Replace(dList1.SelectedValue, "'", "''") & "'"
            End With
            Dim nPg As Integer
            Dim itemOnPage As Integer
            ' When the view fits on one page, the new last row sets the edit row directly: 4 rows
            ' give page 1 and edit row 3.
            If dv.Count <= dgrid1.PageSize Then
                nPg = 1
                itemOnPage = dv.Count
            Else
                Dim rowCount As Integer = dv.Count
                ' The new row is last in the view, so it sits on the last page: with PageSize 10,
                ' 25 rows give itemOnPage 5, page 3 (index 2) and edit row 4, while 30 rows give
                ' itemOnPage 0, so page 3 with edit row 9.
                itemOnPage = rowCount Mod (dgrid1.PageSize)
                If itemOnPage = 0 Then
                    nPg = Int(rowCount / dgrid1.PageSize)
                    itemOnPage = dgrid1.PageSize
                Else
                    nPg = Int(rowCount / dgrid1.PageSize) + 1
                End If
            End If
            dgrid1.CurrentPageIndex = nPg - 1 'Index from zero
            txt.Text = CType(dgrid1.CurrentPageIndex, String)
            ' EditItemIndex is page-relative, so the new row opens for editing at its place on the
            ' last page; par 0 reloads the saved data before binding.
            dgrid1.EditItemIndex = itemOnPage - 1
            Call ReloadGrid(dList1.SelectedValue, 0)
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try

        ' Runs after the Try, so the link stays visible when adding fails with an error.
        lnkAddNew.Visible = True

    End Sub

    Private Sub dlist1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dList1.SelectedIndexChanged

        Dim ds As DataSet
        Dim dv As DataView
        Try
            txtAdd.Text = ""
            lblError.Text = ""
            lblErr2.Text = ""
            ' The empty-list marker and the placeholder name no group, so nothing is bound for
            ' them.
            If dList1.SelectedItem.Text = "Group List Empty" Then Exit Sub
            If dList1.SelectedIndex = 0 Then Exit Sub

            ds = CType(Session("DSet"), DataSet)
            dv = New DataView
            ' Filtering uses the item's text and the labels use its value. Items bound with only
            ' DataTextField, and the inserted placeholder, have value equal to text.
            gr = dList1.SelectedItem.Text
            lblInfo1.Text = dList1.SelectedValue
            With dv
                .Table = ds.Tables(1)
                .RowFilter = "grn = '" & Replace(gr, "'", "''") & "'"
            End With
            ' An empty group still binds the empty view, so rows of a previously shown group
            ' disappear, and the grid is hidden behind a message.
            If dv.Count = 0 Then
                lblErr2.Text = "Group '" & dList1.SelectedValue & "' Empty."
                dgrid1.Visible = False
                dgrid1.DataSource = dv
                dgrid1.DataBind()
                lnkAddNew.Visible = True
                lnkFile.Visible = True
                Exit Sub
            Else
                lblInfo2.Text = "Members in group '" & dList1.SelectedValue & "'"
                dgrid1.Visible = True
                lnkAddNew.Visible = True
                lnkFile.Visible = True
                dgrid1.DataSource = dv
                dgrid1.DataBind()
            End If

        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If dList1.SelectedIndex = 0 Then
            Exit Sub
        End If
        Dim s As String = "frmDeleteGroup.aspx?"
        ' The group name is URL-encoded into the Gr query value so spaces and symbols survive the
        ' redirect.
        s = s + "Gr=" + Server.UrlEncode(dList1.SelectedValue)

        Try
            Response.Redirect(s)
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try

    End Sub

    Private Sub LnkFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkFile.Click
        Dim s As String = "frmUploadGroup.aspx"
        If dList1.SelectedIndex = 0 Then
            ' The upload page gets the chosen group through Session("GroupName"), which is empty
            ' when the placeholder is selected.
            Session("GroupName") = ""
        Else
            Session("GroupName") = Trim(dList1.SelectedValue)
        End If

        Try
            Response.Redirect(s)
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    Private Sub ReloadGroups(ByVal i As Integer)
        Try
            Dim ds As DataSet
            ' Loads the user's data with the schema path from the session. The result becomes
            ' Session("DSet"), the shared copy every handler reads and edits.
            ds = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))
            Session("DSet") = ds
            ' With no groups the dropdown gets one marker item and no placeholder; other handlers
            ' recognise it by its text.
            If ds.Tables(0).Rows.Count = 0 Then
                dList1.Items.Add("Group List Empty")
                Exit Sub
            End If
            dList1.DataSource = ds.Tables(0)
            dList1.DataTextField = "group"
            dList1.DataBind()
            ' Inserted after DataBind because binding replaces the items; it shifts every group up
            ' by one index.
            dList1.Items.Insert(0, New ListItem("--Choose Group--"))

            ' i = 0 selects the placeholder. Any other value selects index Rows.Count, which after
            ' the shift is the last group: 3 groups give index 3.
            If i = 0 Then
                dList1.SelectedIndex = 0
            Else
                dList1.SelectedIndex = ds.Tables(0).Rows.Count
            End If
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    Private Sub ReloadGrid(ByVal gr As String, ByVal par As Integer)
        ' An empty group name binds nothing and leaves the grid as it was.
        If gr = "" Then Exit Sub

        Dim ds As DataSet
        Dim dv As DataView

        Try
            ' par 0 reloads from storage and replaces the session DataSet, as used after saves.
            ' Other values reuse the session copy, as used for paging and editing.
            If par = 0 Then
                ds = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))
                Session("DSet") = ds
            Else
                ds = CType(Session("DSet"), DataSet)
            End If
            dv = New DataView
            With dv
                .Table = ds.Tables(1)
                .RowFilter = "grn = '" & Replace(gr, "'", "''") & "'"
            End With
            ' An empty view still binds so the grid drops old rows, then is hidden behind the
            ' empty-group message.
            If dv.Count = 0 Then
                lblErr2.Text = "Group '" & gr & "' Empty."
                dgrid1.Visible = False
                dgrid1.DataSource = dv
                dgrid1.DataBind()
                Exit Sub
            Else
                lblInfo2.Text = "Members in Group '" & gr & "'"
                lblErr2.Text = ""
                dgrid1.Visible = True
                dgrid1.DataSource = dv
                dgrid1.DataBind()
            End If
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    Protected Sub dgrid1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgrid1.SelectedIndexChanged

    End Sub
End Class
