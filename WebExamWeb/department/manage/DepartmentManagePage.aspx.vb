' Code-behind for a department administration page that shows departments as a tree and edits the
' selected one. The tree is filled lazily: bounding appends one level of children under a node,
' addNode marks each new child to load its own children on demand, and PopulateNode turns a node's
' value back into a department id for bounding. Each edit handler reads the department id from
' departTree.SelectedNode, loads the current user's UserRoleSystem, calls a DepartmentSystem
' operation, and on failure shows the returned message through the master page. After a change to
' the structure, the affected parent's children are cleared and repopulated so the tree matches
' the stored order.
Imports System.Web.UI.WebControls
Imports WebExam.BLL
Imports WebExam.DAL
Imports WebExam.BLL.User

Partial Public Class DepartmentManagePage
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState


    ''' <summary>
    ''' Adds a child under the selected node. Or does not short-circuit, so all three lengths are
    ''' checked; Len of a Nothing string is 0, so a missing user id also lands in the data error
    ''' branch.
    ''' </summary>
    Protected Sub BtnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        Dim newChildName As String = newChild.Text
        Dim selectedNode As TreeNode = departTree.SelectedNode
        Dim sPartId As String = selectedNode.Value
        Dim userid As String = Me.getUserId()
        If Len(sPartId) = 0 Or Len(newChildName) = 0 Or Len(userid) = 0 Then
            Master.displayMsg(Resources.globalization.dataerror, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
        Else
            Dim partId As Long = CLng(sPartId)
            Dim msg As String = Nothing
            ' With no role object for the user the handler returns silently, without any message.
            Dim urs As UserRoleSystem = UserRoleSystem.getInstance(userid)
            If urs Is Nothing Then
                Return
            End If
            ' addChild returns the new department, or Nothing with msg carrying the reason that is
            ' shown to the user.
            Dim dpt As DepartmentSystem = DepartmentSystem.addChild(urs, partId, newChildName, False, False, msg)
            If dpt Is Nothing Then
                '失败
                Master.displayMsg(msg, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
            Else

                ' Clearing before repopulating matters because bounding only appends; without the
                ' Clear the existing children would appear twice next to the new one.
                selectedNode.ChildNodes.Clear()
                Dim args As New TreeNodeEventArgs(selectedNode)
                Me.PopulateNode(departTree, args)
                If selectedNode.Expanded <> True Then selectedNode.Expanded = True
                ' Reselecting keeps the parent as the target for further adds and edits.
                selectedNode.Selected = True
            End If


        End If
    End Sub
    ''' <summary>
    ''' Has the shape of a TreeNodePopulate handler and is also called directly after edits. The
    ''' node's Value holds the department id as text, which CLng converts back.
    ''' </summary>
    Public Sub PopulateNode(ByVal sender As Object, _
        ByVal e As TreeNodeEventArgs)
        Dim partId As Long = CLng(e.Node.Value)
        bounding(e.Node, partId, e.Node.Text & "\/")
    End Sub

    ''' <summary>
    ''' Creates one child node whose Value is the department id as text. The parent now has real
    ''' children, so it stops asking to populate on demand, while the child is marked
    ''' PopulateOnDemand so its own children are fetched only when it is expanded.
    ''' </summary>
    Private Sub addNode(ByRef parentNode As TreeNode, ByVal partId As Long, ByVal nodeText As String)
        Dim newNode As New TreeNode
        newNode.Value = partId
        newNode.Text = nodeText
        newNode.SelectAction = TreeNodeSelectAction.Select
        parentNode.PopulateOnDemand = False
        newNode.PopulateOnDemand = True
        parentNode.ChildNodes.Add(newNode)
    End Sub

    ''' <summary>
    ''' Appends the children of parentId under node. Id 0 stands for the top level: a user other
    ''' than system sees only the departments in their admin role range, while system, or any
    ''' nonzero id, gets the stored children. The user here comes from User.Identity.Name, whereas
    ''' the handlers use getUserId.
    ''' </summary>
    Private Sub bounding(ByRef node As TreeNode, ByVal parentId As Long, ByVal parentName As String)
        If parentId = 0 AndAlso Me.User.Identity.Name <> "system" Then
            Dim urs As UserRoleSystem = UserRoleSystem.getInstance(Me.User.Identity.Name)

            If urs Is Nothing Then
                Return
            End If
            ' Each id in the admin role range becomes a top-level node, in the order the list
            ' returns them.
            Dim roleRange As List(Of Long) = urs.getRoleRange(UserRoleSystem.enumRole.admin)
            For Each rid As Long In roleRange
                Dim ds As DepartmentSystem = DepartmentSystem.getInstance(rid)
                If ds Is Nothing Then
                    ' A department in the role range that cannot be loaded is skipped; later ones
                    ' in the range are still shown.
                    Continue For
                Else
                    addNode(node, rid, ds.partName)
                End If

            Next
        Else
            Dim data As List(Of DAL.DepartTable.DepartData)
            ' For system the root departments are read straight from DepartTable with parent id 0;
            ' any message it returns in tmpMsg is ignored.
            If parentId = 0 Then
                Dim tmpMsg As String = Nothing
                data = DAL.DepartTable.getChildrenDepart(0, tmpMsg)
            Else
                Dim parentDs As DepartmentSystem = DepartmentSystem.getInstance(parentId)
                ' If the parent department cannot be loaded, node is left without children.
                If parentDs Is Nothing Then
                    Return
                End If
                data = parentDs.children()
            End If

            For i As Integer = 0 To data.Count - 1
                Dim dd As DAL.DepartTable.DepartData = data.Item(i)
                addNode(node, dd.id, dd.departName)

            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs only on the first request; postbacks rely on the controls keeping their items and
    ''' nodes.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then

            ' DDL_len lists 1 to 100, so index i holds the number i + 1; displayInfo and
            ' Btn_save2_Click convert between that index and a count of years, months or days on
            ' this basis.
            For i As Integer = 1 To 100
                DDL_len.Items.Add(i.ToString)
            Next
            ' A temporary root collects the top-level nodes from bounding, with its own selection
            ' disabled; the tree's Nodes collection is filled from it afterward.
            Dim root As New TreeNode
            root.SelectAction = TreeNodeSelectAction.None

            bounding(root, 0, "")
            ' Each node is taken out of root before it is added, so the next one is at index 0
            ' (Mono's Add leaves it in root too).
            For i As Integer = 0 To root.ChildNodes.Count - 1
                ' The loop count was fixed from root's child count before the first removal, so it
                ' runs once per original child even as root shrinks.
                Dim top As TreeNode = root.ChildNodes.Item(0)
                root.ChildNodes.RemoveAt(0)
                departTree.Nodes.Add(top)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Fills the edit panel from the selected department. selfRegEx is a count of days, or Nothing
    ''' for the l choice; it is shown in the largest unit it reaches, using integer division where a
    ''' nonzero quotient counts as True. Examples: 730 gives 730 \ 365 = 2, so y with index 1; 90
    ''' gives 0 years, then 90 \ 30 = 3, so m with index 2; 45 gives m with index 0, dropping the
    ''' leftover 15 days; 10 gives d with index 9.
    ''' </summary>
    Private Sub displayInfo()
        Panel2.Visible = True
        Dim selectedNode As TreeNode = departTree.SelectedNode
        Dim sDepartId As String = selectedNode.Value
        Dim departId As Long = CLng(sDepartId)
        Dim ds As DepartmentSystem = DepartmentSystem.getInstance(departId)
        If Not (ds Is Nothing) Then
            TB_partName.Text = ds.partName
            If ds.selfReg Then
                CB_selfReg.Checked = True
                ' Panel1 and DDL_len are hidden through the CSS display style rather than Visible,
                ' so their markup is still rendered.
                Panel1.Style("display") = "block"
                If ds.selfRegEx Is Nothing Then
                    DDL_lifeDate.SelectedValue = "l"
                    DDL_len.Style("display") = "none"
                Else
                    Dim selfRegEx As Integer = ds.selfRegEx
                    DDL_len.Style("display") = "block"
                    If selfRegEx \ 365 Then
                        DDL_lifeDate.SelectedValue = "y"
                        DDL_len.SelectedIndex = selfRegEx \ 365 - 1
                    ElseIf selfRegEx \ 30 Then
                        DDL_lifeDate.SelectedValue = "m"
                        DDL_len.SelectedIndex = selfRegEx \ 30 - 1
                    Else
                        DDL_lifeDate.SelectedValue = "d"
                        DDL_len.SelectedIndex = selfRegEx - 1
                    End If
                End If

            Else
                CB_selfReg.Checked = False
                Panel1.Style("display") = "none"

            End If
            ' Alias and profile flag are filled whether or not self registration is on.
            TB_Alias.Text = ds.aliasName
            CB_selfModifyProfile.Checked = ds.selfModifyProfile
        End If
    End Sub

    ''' <summary>
    ''' Each change of selection reloads the panel from storage, overwriting any unsaved edits in
    ''' its fields.
    ''' </summary>
    Protected Sub departTree_SelectedNodeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles departTree.SelectedNodeChanged
        displayInfo()

    End Sub

    ''' <summary>
    ''' Saves only the name, and only when the page validators pass. On success the node text is
    ''' updated in place, so the tree needs no reload.
    ''' </summary>
    Protected Sub Btn_save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_save.Click
        If Page.IsValid Then

            Dim selectedNode As TreeNode = departTree.SelectedNode
            Dim sDepartId As String = selectedNode.Value
            Dim departId As Long = CLng(sDepartId)
            Dim ds As DepartmentSystem = DepartmentSystem.getInstance(departId)
            If Not (ds Is Nothing) Then
                Dim userid As String = Me.getUserId()
                Dim res As String = Nothing
                Dim urs As UserRoleSystem = UserRoleSystem.getInstance(userid)
                If urs Is Nothing Then
                    Return
                End If
                If ds.updateName(urs, TB_partName.Text, res) Then
                    selectedNode.Text = TB_partName.Text
                Else
                    Master.displayMsg(res, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
                End If
            Else
                Me.Master.displayMsg(Resources.globalization.objnotexist, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
            End If

        End If
    End Sub


    ''' <summary>
    ''' Saves alias, self registration and the profile flag together. Unlike Btn_save_Click it does
    ''' not check Page.IsValid. It also resets the display styles to match the posted choices, since
    ''' the page is redrawn after the postback.
    ''' </summary>
    Protected Sub Btn_save2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_save2.Click

        Dim selectedNode As TreeNode = departTree.SelectedNode
        Dim sDepartId As String = selectedNode.Value
        Dim departId As Long = CLng(sDepartId)
        Dim ds As DepartmentSystem = DepartmentSystem.getInstance(departId)
        If Not (ds Is Nothing) Then
            Dim userid As String = Me.getUserId()
            Dim msg As String = Nothing
            Dim urs As UserRoleSystem = UserRoleSystem.getInstance(userid)
            If urs Is Nothing Then
                Return
            End If
            ' The period in days is the reverse of displayInfo: year index 1 gives (1 + 1) * 365 =
            ' 730, month index 2 gives 90, day index 9 gives 10. It stays Nothing for l or when
            ' self registration is off.
            Dim selfRegEx As Nullable(Of Integer) = Nothing
            If CB_selfReg.Checked Then
                Panel1.Style("display") = "block"
                Select Case DDL_lifeDate.SelectedValue
                    Case "l"
                        DDL_len.Style("display") = "none"
                    Case "y"
                        selfRegEx = (DDL_len.SelectedIndex + 1) * 365
                        DDL_len.Style("display") = "block"
                    Case "m"
                        selfRegEx = (DDL_len.SelectedIndex + 1) * 30
                        DDL_len.Style("display") = "block"
                    Case "d"
                        selfRegEx = DDL_len.SelectedIndex + 1
                        DDL_len.Style("display") = "block"
                End Select
            Else
                Panel1.Style("display") = "none"
            End If
            Dim aliasName As String = TB_Alias.Text
            ' Success shows nothing; only a failure message is displayed.
            If ds.updateSelfRegAndSelfModifyProfile(urs, aliasName, CB_selfReg.Checked, CB_selfModifyProfile.Checked, selfRegEx, msg) Then

            Else
                Master.displayMsg(msg, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
            End If
        Else
            Me.Master.displayMsg(Resources.globalization.objnotexist, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected department one place down among its siblings. After a successful move the
    ''' parent's children are rebuilt so the new order shows, then the moved node is found again by
    ''' comparing each Value with the saved id text and reselected. A top-level node has no parent
    ''' node, so the tree is left as it was even though the move succeeded.
    ''' </summary>
    Protected Sub Im_down_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Im_down.Click

        Dim selectedNode As TreeNode = departTree.SelectedNode
        Dim sDepartId As String = selectedNode.Value
        Dim departId As Long = CLng(sDepartId)
        Dim ds As DepartmentSystem = DepartmentSystem.getInstance(departId)
        If Not (ds Is Nothing) Then
            Dim userid As String = Me.getUserId()

            Dim msg As String = Nothing
            Dim urs As UserRoleSystem = UserRoleSystem.getInstance(userid)
            If urs Is Nothing Then
                Return
            End If
            If ds.moveDown(urs, msg) Then
                Dim parentNode As TreeNode = selectedNode.Parent
                If Not (parentNode Is Nothing) Then

                    ' Clear first because bounding appends; the old child nodes are replaced, so
                    ' the moved one has to be reselected by id rather than kept.
                    parentNode.ChildNodes.Clear()
                    Dim args As New TreeNodeEventArgs(parentNode)
                    Me.PopulateNode(departTree, args)
                    If parentNode.Expanded <> True Then parentNode.Expanded = True


                    For i As Integer = 0 To parentNode.ChildNodes.Count - 1
                        Dim tmp As TreeNode = parentNode.ChildNodes.Item(i)
                        If tmp.Value = sDepartId Then
                            tmp.Selected = True
                        End If
                    Next
                End If
            Else
                Master.displayMsg(msg, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
            End If
        Else
            Me.Master.displayMsg(Resources.globalization.objnotexist, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as Im_down_Click, calling moveUp.
    ''' </summary>
    Protected Sub Im_up_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Im_up.Click
        Dim selectedNode As TreeNode = departTree.SelectedNode
        Dim sDepartId As String = selectedNode.Value
        Dim departId As Long = CLng(sDepartId)
        Dim ds As DepartmentSystem = DepartmentSystem.getInstance(departId)
        If Not (ds Is Nothing) Then
            Dim userid As String = Me.getUserId()

            Dim msg As String = Nothing
            Dim urs As UserRoleSystem = UserRoleSystem.getInstance(userid)
            If urs Is Nothing Then
                Return
            End If
            If ds.moveUp(urs, msg) Then
                Dim parentNode As TreeNode = selectedNode.Parent
                If Not (parentNode Is Nothing) Then

                    parentNode.ChildNodes.Clear()
                    Dim args As New TreeNodeEventArgs(parentNode)
                    Me.PopulateNode(departTree, args)
                    If parentNode.Expanded <> True Then parentNode.Expanded = True


                    For i As Integer = 0 To parentNode.ChildNodes.Count - 1
                        Dim tmp As TreeNode = parentNode.ChildNodes.Item(i)
                        If tmp.Value = sDepartId Then
                            tmp.Selected = True
                        End If
                    Next
                End If
            Else
                Master.displayMsg(msg, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
            End If
        Else
            Me.Master.displayMsg(Resources.globalization.objnotexist, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as Im_down_Click, calling moveBottom.
    ''' </summary>
    Protected Sub Im_bottom_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Im_bottom.Click
        Dim selectedNode As TreeNode = departTree.SelectedNode
        Dim sDepartId As String = selectedNode.Value
        Dim departId As Long = CLng(sDepartId)
        Dim ds As DepartmentSystem = DepartmentSystem.getInstance(departId)
        If Not (ds Is Nothing) Then
            Dim userid As String = Me.getUserId()

            Dim msg As String = Nothing
            Dim urs As UserRoleSystem = UserRoleSystem.getInstance(userid)
            If urs Is Nothing Then
                Return
            End If
            If ds.moveBottom(urs, msg) Then
                Dim parentNode As TreeNode = selectedNode.Parent
                If Not (parentNode Is Nothing) Then

                    parentNode.ChildNodes.Clear()
                    Dim args As New TreeNodeEventArgs(parentNode)
                    Me.PopulateNode(departTree, args)
                    If parentNode.Expanded <> True Then parentNode.Expanded = True


                    For i As Integer = 0 To parentNode.ChildNodes.Count - 1
                        Dim tmp As TreeNode = parentNode.ChildNodes.Item(i)
                        If tmp.Value = sDepartId Then
                            tmp.Selected = True
                        End If
                    Next
                End If
            Else
                Master.displayMsg(msg, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
            End If
        Else
            Me.Master.displayMsg(Resources.globalization.objnotexist, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as Im_down_Click, calling moveTop.
    ''' </summary>
    Protected Sub Im_top_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Im_top.Click
        Dim selectedNode As TreeNode = departTree.SelectedNode
        Dim sDepartId As String = selectedNode.Value
        Dim departId As Long = CLng(sDepartId)
        Dim ds As DepartmentSystem = DepartmentSystem.getInstance(departId)
        If Not (ds Is Nothing) Then
            Dim userid As String = Me.getUserId()

            Dim msg As String = Nothing
            Dim urs As UserRoleSystem = UserRoleSystem.getInstance(userid)
            If urs Is Nothing Then
                Return
            End If
            If ds.moveTop(urs, msg) Then
                Dim parentNode As TreeNode = selectedNode.Parent
                If Not (parentNode Is Nothing) Then

                    parentNode.ChildNodes.Clear()
                    Dim args As New TreeNodeEventArgs(parentNode)
                    Me.PopulateNode(departTree, args)
                    If parentNode.Expanded <> True Then parentNode.Expanded = True


                    For i As Integer = 0 To parentNode.ChildNodes.Count - 1
                        Dim tmp As TreeNode = parentNode.ChildNodes.Item(i)
                        If tmp.Value = sDepartId Then
                            tmp.Selected = True
                        End If
                    Next
                End If
            Else
                Master.displayMsg(msg, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
            End If
        Else
            Me.Master.displayMsg(Resources.globalization.objnotexist, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected department by id. Unlike the other handlers it does not load the
    ''' department first, so there is no separate not-found message and failures are reported
    ''' through msg.
    ''' </summary>
    Protected Sub BtnDelPart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDelPart.Click
        Dim selectedNode As TreeNode = departTree.SelectedNode
        Dim sDepartId As String = selectedNode.Value
        Dim departId As Long = CLng(sDepartId)
        Dim msg As String = Nothing
        Dim urs As UserRoleSystem = UserRoleSystem.getInstance(Me.getUserId)
        If urs Is Nothing Then
            Return
        End If
        If DepartmentSystem.delPart(urs, departId, msg) Then
            ' The parent is selected and its children are reloaded like after a move, so the
            ' siblings' postback links match their new places. A top-level department has no
            ' parent node: the top level is reloaded as on the first load, and with nothing
            ' selected the edit panel is hidden again.
            If selectedNode.Parent Is Nothing Then
                Dim root As New TreeNode
                bounding(root, 0, "")
                departTree.Nodes.Clear()
                ' Same transfer from a temporary root as in Page_Load, after Clear removed the old
                ' top level.
                For i As Integer = 0 To root.ChildNodes.Count - 1
                    Dim top As TreeNode = root.ChildNodes.Item(0)
                    root.ChildNodes.RemoveAt(0)
                    departTree.Nodes.Add(top)
                Next
                Panel2.Visible = False
            Else
                ' The parent becomes the tree's selection, and the deleted node disappears with
                ' the Clear of the parent's children below.
                selectedNode.Parent.Selected = True
                selectedNode = selectedNode.Parent
                selectedNode.ChildNodes.Clear()
                Me.PopulateNode(departTree, New TreeNodeEventArgs(selectedNode))
            End If
        Else
            Master.displayMsg(msg, WebExam.Web.Page.iconType.fail, Nothing, WebExam.Web.Page.buttonType.ok)
        End If
    End Sub
End Class
