' Edits a hierarchy of subjects shown in a TreeView. Each node carries its subject id as Value and
' loads its children only when expanded, through PopulateNode, bounding and addNode. Selecting a
' node opens the edit panel with its name and a link to the test page, and the buttons then add a
' child, rename, move among siblings or delete the selected subject. Each action turns the
' selected node's Value into a SubjectSystem and the current user into a UserRoleSystem, calls the
' business layer, and on failure shows the message it returned in s. On success the affected
' parent is cleared and refilled so the tree matches the stored order, and the moved or parent
' node is selected again.
Imports System.Web.UI.WebControls
Imports WebExam.BLL
Imports WebExam.BLL.User

Public Class SubjectTreePage
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents subTree As Global.System.Web.UI.WebControls.TreeView

    Protected WithEvents TB_partName As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents Btn_save As Global.System.Web.UI.WebControls.Button

    Protected WithEvents RequiredFieldValidator2 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    Protected WithEvents Im_top As Global.System.Web.UI.WebControls.ImageButton

    Protected WithEvents UpImageButton As Global.System.Web.UI.WebControls.ImageButton

    Protected WithEvents Im_down As Global.System.Web.UI.WebControls.ImageButton

    Protected WithEvents Im_bottom As Global.System.Web.UI.WebControls.ImageButton

    Protected WithEvents HL_testadmin As Global.System.Web.UI.WebControls.HyperLink

    Protected WithEvents BtnDelPart As Global.System.Web.UI.WebControls.Button

    Protected WithEvents newChild As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    Protected WithEvents BtnAdd As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Panel2 As Global.System.Web.UI.WebControls.Panel

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Typed access to the master page so every handler can call displayMsg; the cast fails if the
    ''' page is hosted by a master of another type.
    ''' </summary>
    Public Shadows ReadOnly Property Master() As Global.WebExam.Web.Page
        Get
            Return CType(MyBase.Master, Global.WebExam.Web.Page)
        End Get
    End Property

    ''' <summary>
    ''' Matches the TreeNodePopulate event signature and is also called directly by the handlers
    ''' after they clear a node. The node's Value must be a numeric subject id, since CLng throws on
    ''' anything else, and a Value of "0" loads the top-level subjects.
    ''' </summary>
    Sub PopulateNode(ByVal sender As Object, _
    ByVal e As TreeNodeEventArgs)
        Dim parentId As Long = CLng(e.Node.Value)
        bounding(e.Node, parentId, e.Node.Text & "\/")
    End Sub

    ''' <summary>
    ''' Appends one child for a subject. The parent stops populating on demand once it has a child,
    ''' so it is not asked to load again, while the new node starts out on demand so its own
    ''' children are fetched only when it is expanded. For example, expanding subject 5 with
    ''' children 8 and 9 adds nodes valued "8" and "9", each still showing an expand sign.
    ''' </summary>
    Private Sub addNode(ByRef parentNode As TreeNode, ByVal partId As Long, ByVal nodeText As String)
        Dim tNode As New TreeNode
        tNode.Value = CStr(partId)
        tNode.Text = nodeText
        tNode.SelectAction = TreeNodeSelectAction.Select
        parentNode.PopulateOnDemand = False
        tNode.PopulateOnDemand = True
        parentNode.ChildNodes.Add(tNode)
    End Sub

    ''' <summary>
    ''' Fills node with the children of parentId in the order the list returns them, which is the
    ''' order the move buttons change. Id 0 reads the top-level subjects straight from the data
    ''' layer; any other id goes through SubjectSystem, and an id that no longer resolves adds
    ''' nothing and raises no error. A parent without children keeps its PopulateOnDemand setting
    ''' because addNode is never called.
    ''' </summary>
    Private Sub bounding(ByRef node As TreeNode, ByVal parentId As Long, ByVal parentName As String)
        Dim clist As List(Of DAL.SubjectTable.SubjectData)
        If parentId = 0 Then
            clist = DAL.SubjectTable.getChildrenSubject(0)
        Else
            Dim ss As SubjectSystem = SubjectSystem.getInstance(parentId)
            If ss Is Nothing Then Exit Sub
            clist = ss.children()
        End If
        For i As Integer = 0 To clist.Count - 1
            Dim subject As DAL.SubjectTable.SubjectData = clist.Item(i)
            Dim cid As Long = subject.id
            addNode(node, cid, subject.subjectName)
        Next
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only the first request builds the tree; on postbacks the TreeView restores its nodes,
        ' expansion and selection from view state.
        If Not Me.IsPostBack Then
            ' This holder node only collects the top-level subjects. Only its first child becomes
            ' the visible root. With no top-level subjects the tree stays empty.
            Dim tNode As New TreeNode
            tNode.SelectAction = TreeNodeSelectAction.None
            bounding(tNode, 0, "")
            If tNode.ChildNodes.Count > 0 Then subTree.Nodes.Add(tNode.ChildNodes(0))
        End If
    End Sub
    ''' <summary>
    ''' Shows the edit panel for the selected node, so it relies on a node being selected, as it is
    ''' when SelectedNodeChanged fires. A node valued "12" links to testadmin.aspx?subject=12. If
    ''' the subject no longer exists, the name box keeps its previous text.
    ''' </summary>
    Private Sub displayInfo()
        Panel2.Visible = True
        Dim node As TreeNode = subTree.SelectedNode
        Dim strpartId As String = node.Value
        HL_testadmin.NavigateUrl = String.Format("testadmin.aspx?subject={0}", strpartId)
        Dim partId As Long = CLng(strpartId)
        Dim subject As SubjectSystem = SubjectSystem.getInstance(partId)
        If subject IsNot Nothing Then TB_partName.Text = subject.partName
    End Sub
    ''' <summary>
    ''' Adds a child with the text from newChild under the selected subject, then reloads the
    ''' selected node's children so the new subject appears in the order the business layer gives.
    ''' </summary>
    Protected Sub BtnAdd_Click(sender As Object, e As System.EventArgs) Handles BtnAdd.Click
        Dim nodeText As String = newChild.Text
        Dim node As TreeNode = subTree.SelectedNode
        Dim strpartId As String = node.Value
        Dim userId As String = getUserId
        ' Or evaluates all three tests, and Len of Nothing is 0, so a missing id, an empty name or
        ' a missing user all end here with the data error message.
        If Len(strpartId) = 0 Or Len(nodeText) = 0 Or Len(userId) = 0 Then
            Master.displayMsg(Resources.globalization.dataerror, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
            Exit Sub
        End If
        Dim partId As Long = CLng(strpartId)
        Dim s As String = Nothing
        Dim roleUser As UserRoleSystem = UserRoleSystem.getInstance(userId)
        ' Without a role user the handler stops silently, with no message.
        If roleUser Is Nothing Then Exit Sub
        ' addChild returns Nothing on failure, with the reason left in s, and the tree is then
        ' left untouched.
        If SubjectSystem.addChild(roleUser, partId, nodeText, s) Is Nothing Then
            Master.displayMsg(s, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
            Exit Sub
        End If
        node.ChildNodes.Clear()
        Dim args As New TreeNodeEventArgs(node)
        PopulateNode(subTree, args)
        ' Expanding makes the new child visible, and reselecting keeps the edit panel tied to the
        ' same parent.
        If node.Expanded <> True Then
            node.Expanded = True
        End If
        node.Selected = True

    End Sub

    Protected Sub subTree_SelectedNodeChanged(sender As Object, e As System.EventArgs) Handles subTree.SelectedNodeChanged
        displayInfo()
    End Sub

    Protected Sub Btn_save_Click(sender As Object, e As System.EventArgs) Handles Btn_save.Click
        ' Stops before any lookup when page validation has failed.
        If Not Page.IsValid Then Exit Sub
        Dim node As TreeNode = subTree.SelectedNode
        Dim strpartId As String = node.Value
        Dim partId As Long = CLng(strpartId)
        Dim subject As SubjectSystem = SubjectSystem.getInstance(partId)
        If subject IsNot Nothing Then
            Dim s As String = Nothing
            Dim userId As String = getUserId
            Dim roleUser As UserRoleSystem = UserRoleSystem.getInstance(userId)
            If roleUser Is Nothing Then Exit Sub
            ' On success only the node text is updated; the subject keeps its place, so no reload
            ' is needed.
            If subject.updateName(roleUser, TB_partName.Text, s) = True Then
                node.Text = TB_partName.Text
            Else
                Master.displayMsg(s, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
            End If
        Else
            ' Shown when the selected node's id no longer resolves to a subject, for example one
            ' removed since the tree was loaded.
            Master.displayMsg(Resources.globalization.objnotexist, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected subject one place down among its siblings and redraws them. The up, top
    ''' and bottom handlers below follow the same steps with a different business call.
    ''' </summary>
    Protected Sub Im_down_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles Im_down.Click
        Dim node As TreeNode = subTree.SelectedNode
        Dim strpartId As String = node.Value
        Dim partId As Long = CLng(strpartId)
        Dim subject As SubjectSystem = SubjectSystem.getInstance(partId)
        If subject IsNot Nothing Then
            Dim s As String = Nothing
            Dim userId As String = getUserId
            Dim roleUser As UserRoleSystem = UserRoleSystem.getInstance(userId)
            If roleUser Is Nothing Then Exit Sub
            If subject.moveDown(roleUser, s) = True Then
                ' The root node has no parent in the tree, so after a successful move of the root
                ' nothing is redrawn.
                Dim parent As TreeNode = node.Parent
                If parent Is Nothing Then Exit Sub
                ' The parent had PopulateOnDemand turned off when its first child was added, so
                ' after Clear it would not ask for children again, and PopulateNode refills them
                ' at once in stored order. For example, siblings 3, 7, 9 with 7 selected, which
                ' the business layer then lists as 3, 9, 7, come back as three new nodes, and the
                ' loop below selects the one valued "7", now at index 2.
                parent.ChildNodes.Clear()
                Dim args As New TreeNodeEventArgs(parent)
                PopulateNode(subTree, args)
                If parent.Expanded <> True Then
                    parent.Expanded = True
                End If
                Dim ts As TreeNode, i As Integer
                ' The rebuilt nodes are new objects, so the moved subject is found again by
                ' comparing Value with the id string read before the move.
                For i = 0 To parent.ChildNodes.Count - 1
                    ts = parent.ChildNodes(i)
                    If ts.Value = strpartId Then ts.Selected = True
                Next
            Else
                Master.displayMsg(s, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
            End If
        Else
            Master.displayMsg(Resources.globalization.objnotexist, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
        End If
    End Sub

    ''' <summary>
    ''' Handles the up button under this name and takes the same steps as the down handler, calling
    ''' moveUp.
    ''' </summary>
    Protected Sub Im_up_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles UpImageButton.Click
        Dim node As TreeNode = subTree.SelectedNode
        Dim strpartId As String = node.Value
        Dim partId As Long = CLng(strpartId)
        Dim subject As SubjectSystem = SubjectSystem.getInstance(partId)
        If subject IsNot Nothing Then
            Dim s As String = Nothing
            Dim userId As String = getUserId
            Dim roleUser As UserRoleSystem = UserRoleSystem.getInstance(userId)
            If roleUser Is Nothing Then Exit Sub
            If subject.moveUp(roleUser, s) = True Then
                Dim parent As TreeNode = node.Parent
                If parent Is Nothing Then Exit Sub
                parent.ChildNodes.Clear()
                Dim args As New TreeNodeEventArgs(parent)
                PopulateNode(subTree, args)
                If parent.Expanded <> True Then
                    parent.Expanded = True
                End If
                Dim ts As TreeNode, i As Integer
                For i = 0 To parent.ChildNodes.Count - 1
                    ts = parent.ChildNodes(i)
                    If ts.Value = strpartId Then ts.Selected = True
                Next
            Else
                Master.displayMsg(s, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
            End If
        Else
            Master.displayMsg(Resources.globalization.objnotexist, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the down handler, calling moveBottom.
    ''' </summary>
    Protected Sub Im_bottom_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles Im_bottom.Click
        Dim node As TreeNode = subTree.SelectedNode
        Dim strpartId As String = node.Value
        Dim partId As Long = CLng(strpartId)
        Dim subject As SubjectSystem = SubjectSystem.getInstance(partId)
        If subject IsNot Nothing Then
            Dim s As String = Nothing
            Dim userId As String = getUserId
            Dim roleUser As UserRoleSystem = UserRoleSystem.getInstance(userId)
            If roleUser Is Nothing Then Exit Sub
            If subject.moveBottom(roleUser, s) = True Then
                Dim parent As TreeNode = node.Parent
                If parent Is Nothing Then Exit Sub
                parent.ChildNodes.Clear()
                Dim args As New TreeNodeEventArgs(parent)
                PopulateNode(subTree, args)
                If parent.Expanded <> True Then
                    parent.Expanded = True
                End If
                Dim ts As TreeNode, i As Integer
                For i = 0 To parent.ChildNodes.Count - 1
                    ts = parent.ChildNodes(i)
                    If ts.Value = strpartId Then ts.Selected = True
                Next
            Else
                Master.displayMsg(s, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
            End If
        Else
            Master.displayMsg(Resources.globalization.objnotexist, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the down handler, calling moveTop.
    ''' </summary>
    Protected Sub Im_top_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles Im_top.Click
        Dim node As TreeNode = subTree.SelectedNode
        Dim strpartId As String = node.Value
        Dim partId As Long = CLng(strpartId)
        Dim subject As SubjectSystem = SubjectSystem.getInstance(partId)
        If subject IsNot Nothing Then
            Dim s As String = Nothing
            Dim userId As String = getUserId
            Dim roleUser As UserRoleSystem = UserRoleSystem.getInstance(userId)
            If roleUser Is Nothing Then Exit Sub
            If subject.moveTop(roleUser, s) = True Then
                Dim parent As TreeNode = node.Parent
                If parent Is Nothing Then Exit Sub
                parent.ChildNodes.Clear()
                Dim args As New TreeNodeEventArgs(parent)
                PopulateNode(subTree, args)
                If parent.Expanded <> True Then
                    parent.Expanded = True
                End If
                Dim ts As TreeNode, i As Integer
                For i = 0 To parent.ChildNodes.Count - 1
                    ts = parent.ChildNodes(i)
                    If ts.Value = strpartId Then ts.Selected = True
                Next
            Else
                Master.displayMsg(s, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
            End If
        Else
            Master.displayMsg(Resources.globalization.objnotexist, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected subject through delPart. On failure only the message left in s is
    ''' shown, and the tree is unchanged.
    ''' </summary>
    Protected Sub BtnDelPart_Click(sender As Object, e As System.EventArgs) Handles BtnDelPart.Click
        Dim node As TreeNode = subTree.SelectedNode
        Dim strpartId As String = node.Value
        Dim partId As Long = CLng(strpartId)
        Dim s As String = Nothing
        ' Here getUserId goes straight to getInstance with no length check, and a user that does
        ' not resolve ends the handler silently.
        Dim roleUser As UserRoleSystem = UserRoleSystem.getInstance(getUserId)
        If roleUser Is Nothing Then Exit Sub
        If SubjectSystem.delPart(roleUser, partId, s) = True Then
            ' The parent is selected and its children are reloaded like after a move, so the
            ' siblings' postback links match their new places. Setting Selected here does not
            ' rerun displayInfo. The root has no parent node: the tree is reloaded as on the first
            ' load, and with nothing selected the edit panel is hidden again.
            If node.Parent Is Nothing Then
                Dim tNode As New TreeNode
                bounding(tNode, 0, "")
                subTree.Nodes.Clear()
                If tNode.ChildNodes.Count > 0 Then subTree.Nodes.Add(tNode.ChildNodes(0))
                Panel2.Visible = False
            Else
                node.Parent.Selected = True
                node = node.Parent
                node.ChildNodes.Clear()
                ' Called directly for the same reason as after a move: the cleared parent would
                ' not ask for its children again by itself.
                PopulateNode(subTree, New TreeNodeEventArgs(node))
            End If
        Else
            Master.displayMsg(s, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
        End If
    End Sub
End Class
