' Lets a signed-in user list, add, edit and delete individual entries kept in the second table of
' a per-user DataSet, showing only rows whose grn column is empty in the paged grid dgrid1. Each
' handler loads a fresh copy with xmlCmd.LoadData using the session user and xsdPath, changes it,
' saves it with xmlCmd.WriteData, then sets the grid's page and edit indexes before calling
' ReloadGrid to rebind. A grid row is matched to the filtered DataView by adding CurrentPageIndex
' times PageSize to its item index. Errors are shown in lblError rather than thrown to the caller.
Imports System.Web.UI.WebControls

Partial Public Class frmPhIndivid
    Inherits System.Web.UI.Page
    Dim UserID As String
    ''' <summary>
    ''' Holds the DataSet last loaded by ReloadGrid; like every page field it starts empty on each
    ''' request, so handlers reload their own copy.
    ''' </summary>
    Public dSet As DataSet
    Private designerPlaceholderDeclaration As Object
    Public SortBy As String


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Page_Load"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Server.Transfer ends the current request, so the code below runs only when a user is in
        ' session.
        If Session("UserID") = Nothing Then
            Server.Transfer("Default.aspx")
        End If

        UserID = Session("UserID")
        ' Labels are cleared on every request so a message from an earlier postback does not stay
        ' on screen.
        lblError.Text = ""
        lb2.Text = ""

        ' On postback the grid is restored from view state, and each handler rebinds it after
        ' changing data.
        If Page.IsPostBack = False Then
            Try
                ReloadGrid()
            Catch myErr As System.Exception
                lblError.Text = myErr.Message
            End Try
        End If
    End Sub

#End Region

#Region " dgrid1_Page "

    Sub dgrid1_Page(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs)
        Try
            ' Edit mode is dropped before changing pages, because the same item index on the new
            ' page would point at a different row.
            dgrid1.EditItemIndex = -1
            dgrid1.CurrentPageIndex = e.NewPageIndex
            ReloadGrid()

            lnkAddNew.Visible = True

        Catch myErr As System.Exception
            lblError.Text = myErr.Message
        End Try
    End Sub
#End Region

#Region " dgrid1_Edit "

    Sub dgrid1_Edit(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

        Try


            ' A second Edit click while a row is already open is ignored until that row is updated
            ' or cancelled.
            If dgrid1.EditItemIndex = -1 Then
                dgrid1.EditItemIndex = e.Item.ItemIndex
                ReloadGrid()

                lnkAddNew.Visible = True
            End If
        Catch myErr As System.Exception
            lblError.Text = myErr.Message
        End Try

    End Sub
#End Region

#Region " dgrid1_Update "

    Sub dgrid1_Update(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

        lnkAddNew.Visible = True

        Dim myDS As DataSet
        Dim myDV As DataView
        Dim txtNo As TextBox
        Dim txtName As TextBox
        Dim r As Integer
        Dim Indx As Integer
        Try
            txtNo = Nothing
            txtName = Nothing
            txtNo = e.Item.FindControl("txtNo")
            txtName = e.Item.FindControl("txtName")


            myDS = xmlCmd.LoadData(Session("UserID"), Session("xsdPath")) 'ds from the xml file for Group Name
            myDV = New DataView
            With myDV
                .Table = myDS.Tables(1)
                ' This filter must match the one in ReloadGrid, or the computed index would point
                ' at a different row from the one shown.
                .RowFilter = "grn = ''"
                .AllowEdit = True
            End With
            'Get the actual row in Data
            'To get the full index in the data

            Indx = Int(e.Item.ItemIndex)
            If dgrid1.CurrentPageIndex = 0 Then
                Indx = Indx
            Else
                ' For example, with PageSize 10, page index 2 and item 3, the row is entry 23 of
                ' the filtered view.
                Indx = (dgrid1.CurrentPageIndex * dgrid1.PageSize) + Indx
            End If

            ' Clearing both boxes deletes the row instead of saving it.
            If txtNo.Text = "" And txtName.Text = "" Then

                myDV.Delete(Indx)

                ' r is the 1-based page to show afterwards; with PageSize 10, Indx 25 and item 5
                ' gives Int(2.5)+1 = 3, while a deleted first row on its page, such as Indx 20,
                ' gives 2 and steps back one page.
                If Indx <= Int(dgrid1.PageSize) Then
                    r = 1
                Else
                    If e.Item.ItemIndex = 0 Then
                        r = Int(Indx / Int(dgrid1.PageSize))
                    Else
                        r = Int(Indx / Int(dgrid1.PageSize)) + 1
                    End If

                End If


            Else

                If Indx < dgrid1.PageSize Then
                    r = 1
                Else
                    ' For example, Indx 23 with PageSize 10 gives Int(2.3)+1 = 3, the page the
                    ' edited row is on.
                    r = Int(Indx / dgrid1.PageSize) + 1
                End If

                Dim txtEditName As TextBox = Nothing
                Dim thisRow As DataRowView = myDV(Indx)

                txtEditName = e.Item.FindControl("txtNo")
                thisRow.Item("name") = txtEditName.Text

                txtEditName = e.Item.FindControl("txtName")
                thisRow.Item("cell") = txtEditName.Text
                ' Keeping grn empty keeps the row inside the filter, so it stays on this grid.
                thisRow.Item("grn") = ""

                ' EndEdit commits the edited values to the table before the whole DataSet is
                ' written back.
                thisRow.EndEdit()

            End If

            xmlCmd.WriteData(Session("UserID"), myDS)

            ' r counts pages from 1 while CurrentPageIndex counts from 0.
            dgrid1.CurrentPageIndex = r - 1
            dgrid1.EditItemIndex = -1

            ReloadGrid()

            lnkAddNew.Visible = True

        Catch myErr As System.Exception
            lblError.Text = myErr.Message
        End Try
    End Sub

#End Region

#Region " dgrid1_Cancel "

    Sub dgrid1_Cancel(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

        lnkAddNew.Visible = True

        Try
            dgrid1.EditItemIndex = -1
            ReloadGrid()
        Catch myErr As System.Exception
            lblError.Text = myErr.Message
        End Try

    End Sub
#End Region

#Region "dgrid1_Delete"

    Sub dgrid1_Delete(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

        Dim myDS As DataSet
        ' This load sits outside the Try, so a load failure here is not caught and shown in
        ' lblError.
        myDS = xmlCmd.LoadData(Session("UserID"), Session("xsdPath")) 'ds from the xml file for Group Name
        Dim myDV As New DataView
        Dim r As Integer
        Dim Indx As Integer

        Try

            With myDV
                .Table = myDS.Tables(1)
                .RowFilter = "grn = ''"
                .AllowEdit = True
            End With

            'Get the actual row in Data
            'To get the full index in the data

            Indx = e.Item.ItemIndex

            If dgrid1.CurrentPageIndex = 0 Then
                Indx = Indx
            Else
                Indx = (dgrid1.CurrentPageIndex * dgrid1.PageSize) + Indx
            End If

            myDV.Delete(Indx)

            xmlCmd.WriteData(Session("UserID"), myDS)

            ' The same page calculation as the delete branch of dgrid1_Update.
            If Indx <= Int(dgrid1.PageSize) Then
                r = 1
            Else
                If e.Item.ItemIndex = 0 Then
                    r = Int(Indx / Int(dgrid1.PageSize))
                Else
                    r = Int(Indx / Int(dgrid1.PageSize)) + 1
                End If

            End If
            dgrid1.CurrentPageIndex = r - 1
            dgrid1.EditItemIndex = -1

            ReloadGrid()
        Catch myErr As System.Exception
            lblError.Text = myErr.Message
        End Try

        lnkAddNew.Visible = True

    End Sub
#End Region

#Region "dgrid1_Add"
    ''' <summary>
    ''' A blank row is saved before the user types anything, then opened for editing on the last
    ''' page; if the user cancels it stays saved, and updating it with both boxes blank deletes it.
    ''' </summary>
    Sub dgrid1_Add(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkAddNew.Click

        Dim myDS As DataSet
        myDS = xmlCmd.LoadData(Session("UserID"), Session("xsdPath")) 'ds from the xml file for Group Name
        Dim myDV As New DataView

        Dim myRow As DataRow
        Dim r As Integer
        Dim i As Integer
        Dim j As Integer

        Try
            myRow = myDS.Tables(1).NewRow()

            dgrid1.Visible = True

            myRow.Item("name") = ""
            myRow.Item("cell") = ""

            myRow.Item("grn") = ""

            myDS.Tables(1).Rows.Add(myRow)

            xmlCmd.WriteData(Session("UserID"), myDS)

            With myDV
                .Table = myDS.Tables(1)
                .RowFilter = "grn = ''"
            End With

            ' With PageSize 10: 7 rows give page index 0 and edit item 6; 25 rows give j 5 and r
            ' 3, so page index 2 and edit item 4; 20 rows give j 0, changed to r 2 and j 10, so
            ' page index 1 and edit item 9.
            If myDV.Count <= dgrid1.PageSize Then
                r = 1
                j = myDV.Count
            Else
                i = myDV.Count
                j = i Mod dgrid1.PageSize
                If j = 0 Then
                    r = Int(i / dgrid1.PageSize)
                    j = dgrid1.PageSize
                Else
                    r = Int(i / dgrid1.PageSize) + 1
                End If
            End If

            dgrid1.CurrentPageIndex = r - 1
            dgrid1.EditItemIndex = j - 1

            ReloadGrid()
        Catch myErr As System.Exception
            lblError.Text = myErr.Message
        End Try

        lnkAddNew.Visible = True

    End Sub

#End Region

#Region " dgrid1_SelectedIndexChanged "

    Private Sub dgrid1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgrid1.SelectedIndexChanged

        ' Selecting a row leaves edit mode and rebinds the grid.
        dgrid1.EditItemIndex = -1

        ReloadGrid()
    End Sub
#End Region

#Region "ReloadGrid"

    ''' <summary>
    ''' Returns the number of filtered rows, or 0 if loading fails because r keeps its default;
    ''' callers on this page ignore the result.
    ''' </summary>
    Private Function ReloadGrid() As Integer

        Dim r As Integer
        Dim myDV As DataView

        Try

            dSet = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))

            myDV = New DataView

            With myDV
                .Table = dSet.Tables(1)
                .RowFilter = "grn = ''"
            End With

            ' An empty view is still bound so any old rows are cleared while the grid is hidden.
            If myDV.Count = 0 Then
                lb2.Text = "Individuals Empty"
                dgrid1.Visible = False
                dgrid1.DataSource = myDV
                dgrid1.DataBind()
            Else
                lb2.CssClass = "Label"
                dgrid1.Visible = True
                dgrid1.DataSource = myDV
                dgrid1.DataBind()
            End If

            r = myDV.Count

        Catch myErr As System.Exception
            lblError.Text = myErr.Message
        End Try

        Return r

    End Function
#End Region

    Protected Sub lnkFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkFile.Click
        ' Response.Redirect ends this request and sends the browser to the upload page.
        Response.Redirect("frmUploadInd.aspx")
    End Sub
End Class
