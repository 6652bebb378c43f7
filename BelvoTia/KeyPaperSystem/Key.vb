' Key wraps one key element of an answer-key XML document and reads and writes its attributes and
' text directly on that element, keeping no other state. Keys nest: score, forKey and id fall back
' to enclosing key elements, while children, parentKey, getStandedKey and getFullKey walk the tree
' to build each question's standard answer. The Friend constructors make detached elements, which
' join the tree only through appendKey.
Imports System.Xml
Namespace KeyPaperSystem
    Public Class Key
        Friend Const p_node_key = "key"
        Friend Const p_node_key_id = "id" '常用于替代评测之前用到，
        Private Const p_node_key_scoreMode = "mode" '如果key下有其它key，如何判断该值：（all：孩子节点得这个分数的全分；enum：孩子节点按出现的顺序分配）
        Private Const p_node_key_forKey = "for" '表示该key是为哪个题目制定的，序号为索引，以1开始，如果有n题使用相同的key，则用","分隔。
        Private Const p_node_key_other = "other" '用于表示出现key数大于5个时，系统将自动以此为基础制定其它的key（与原来基本相同），如一个key可能有三种说法（如格数、小数），允许按三种方式给分，如果还有第四种，则用该属性代表第四种的分数。
        Private Const p_node_key_inpro = "inpro"
        Private Const p_node_key_score = "score"
        Private Const p_node_key_judge = "judge" '估分方式：equal（平分）、proportional（按比例按半给分，1/4给2/4,3/6给6/8）
        ''' <summary>
        ''' The only state. children and parentKey make new wrappers on each call, and all wrappers
        ''' of one element see the same values.
        ''' </summary>
        Private p_XmlNode As XmlNode

        Public Property judgeMode() As judgeEnum
            Get
                ' An absent attribute reads as equal. Present text other than the two known words
                ' falls through to Return mode, whose default 0 is also equal.
                Dim mode As judgeEnum
                Dim ele As XmlElement = p_XmlNode
                If ele.HasAttribute(p_node_key_judge) Then
                    Dim scoreMode_str As String = ele.GetAttribute(p_node_key_judge)
                    Select Case scoreMode_str
                        Case "equal"
                            Return judgeEnum.equal
                        Case "proportional"
                            Return judgeEnum.proportional
                    End Select
                Else
                    Return judgeEnum.equal
                End If
                Return mode
            End Get
            Set(ByVal value As judgeEnum)
                Select Case value
                    Case judgeEnum.equal
                        CType(p_XmlNode, XmlElement).SetAttribute(p_node_key_judge, "equal")
                    Case judgeEnum.proportional
                        CType(p_XmlNode, XmlElement).SetAttribute(p_node_key_judge, "proportional")
                End Select
            End Set
        End Property
        Public Enum judgeEnum As Integer
            equal = 0
            proportional = 1
        End Enum
        ''' <summary>
        ''' Sums the forKey lists of the direct children, so a child with for='1,3' adds 2, and a
        ''' child with no for on its chain (list [0]) adds 1. Grandchildren are not counted, and a
        ''' childless key counts itself as 1.
        ''' </summary>
        Public ReadOnly Property pointCount() As Integer
            Get
                Dim count As Integer = 0
                Dim ks As Key() = Me.children
                If ks.Count > 0 Then
                    For i As Integer = 0 To ks.Count - 1
                        count += ks(i).forKey.Count
                    Next
                Else
                    count = 1 '包含本身
                End If
                Return count
            End Get
        End Property
        ''' <summary>
        ''' Puts one score on the leaves. A childless key takes it itself; otherwise setScore gives
        ''' it to every descendant leaf. This key's own score attribute is left unchanged when it
        ''' has children.
        ''' </summary>
        Public Sub setEndNodeScore(ByVal score As Decimal)
            ' A key with no sub-keys is itself the end node.
            If Me.p_XmlNode.SelectNodes(p_node_key).Count = 0 Then
                CType(Me.p_XmlNode, XmlElement).SetAttribute(p_node_key_score, score)
            End If
            setScore(Me.p_XmlNode, score)
        End Sub
        ''' <summary>
        ''' Works depth first over the direct key children. A leaf gets the score; a child with
        ''' sub-keys is recursed into and then loses its own score, so only leaves carry it. E.g.
        ''' with A (leaf) and B containing C (leaf), A and C get the score and B's score is removed.
        ''' </summary>
        Private Shared Sub setScore(ByVal root As XmlNode, ByVal score As Decimal)
            Dim nlst As XmlNodeList = root.SelectNodes(p_node_key)
            For Each n As XmlNode In nlst
                Dim subnlist As XmlNodeList = n.SelectNodes(p_node_key)
                If subnlist.Count = 0 Then
                    CType(n, XmlElement).SetAttribute(p_node_key_score, score)
                Else
                    setScore(n, score)
                    CType(n, XmlElement).RemoveAttribute(p_node_key_score)
                End If
            Next
        End Sub
        Public Property scoreMode() As scoreModeEnum
            Get
                Dim ele As XmlElement = p_XmlNode
                ' No attribute, or 'all', reads as all; any other text, not only 'enum', reads as
                ' enumKey.
                If ele.HasAttribute(p_node_key_scoreMode) Then
                    Dim scoreMode_str As String = ele.GetAttribute(p_node_key_scoreMode)
                    Select Case scoreMode_str
                        Case "all"
                            Return scoreModeEnum.all
                        Case "enum"
                            Return scoreModeEnum.enumKey
                        Case Else
                            Return scoreModeEnum.enumKey
                    End Select
                Else
                    Return scoreModeEnum.all
                End If
            End Get
            Set(ByVal value As scoreModeEnum)
                Select Case value
                    Case scoreModeEnum.all
                        CType(p_XmlNode, XmlElement).SetAttribute(p_node_key_scoreMode, "all")
                    Case scoreModeEnum.enumKey
                        CType(p_XmlNode, XmlElement).SetAttribute(p_node_key_scoreMode, "enum")
                End Select
            End Set
        End Property
        Public Enum scoreModeEnum As Integer
            all = 0
            enumKey = 1
            ''' <summary>
            ''' Has the same value 0 as all, so it is stored and read back as 'all'.
            ''' </summary>
            averaget = all
        End Enum
        ''' <summary>
        ''' Without its own id, the key reports the nearest enclosing key's id through recursive
        ''' parentKey calls, or Nothing when no ancestor key has one.
        ''' </summary>
        Public Property id() As String
            Get
                Dim ele As XmlElement = p_XmlNode
                If ele.HasAttribute(p_node_key_id) Then
                    Return ele.GetAttribute(p_node_key_id)
                Else
                    If Me.parentKey IsNot Nothing Then
                        Return Me.parentKey.id
                    Else
                        Return Nothing
                    End If
                End If
            End Get
            Set(ByVal value As String)
                CType(p_XmlNode, XmlElement).SetAttribute(p_node_key_id, value)
            End Set
        End Property
        Public Property score() As Decimal
            Get
                Dim ele As XmlElement = p_XmlNode
                ' Climbs through enclosing key elements until one has a score, stopping at the
                ' first parent not named key (the container, for a top-level key). E.g. a leaf
                ' without a score under a parent with score='5' reads 5; a chain with no score
                ' reads zero.
                Do Until ele.HasAttribute(p_node_key_score)
                    Dim ele_parent As XmlElement = ele.ParentNode
                    If ele_parent.Name <> p_node_key Then
                        Exit Do
                    Else
                        ele = ele_parent
                    End If
                Loop

                If ele.HasAttribute(p_node_key_score) Then
                    Dim str_score As String = ele.GetAttribute(p_node_key_score)
                    Return CType(str_score, Decimal)
                Else
                    Return Decimal.Zero
                End If
            End Get
            Set(ByVal value As Decimal)
                ' Descendants without their own score inherit this value through the getter.
                CType(p_XmlNode, XmlElement).SetAttribute(p_node_key_score, value)
            End Set
        End Property
        Public Property forKey() As System.Collections.Generic.List(Of Integer)
            Get
                '对于块内题目，得到序号
                Dim ele As XmlElement = p_XmlNode
                ' Same upward lookup as score: the nearest for attribute wins.
                Do Until ele.HasAttribute(p_node_key_forKey)
                    Dim ele_parent As XmlElement = ele.ParentNode
                    If ele_parent.Name <> p_node_key Then
                        Exit Do
                    Else
                        ele = ele_parent
                    End If
                Loop
                If ele.HasAttribute(p_node_key_forKey) Then
                    Dim str_indexs As String = ele.GetAttribute(p_node_key_forKey)
                    ' '1,3' gives [1, 3]. With no attribute on the chain the result is [0], which
                    ' getStandedKey then uses as question number 0.
                    Dim ary As String() = str_indexs.Split(",")
                    Dim nums As New System.Collections.Generic.List(Of Integer)
                    For Each s As String In ary
                        nums.Add(CType(s, Integer))
                    Next
                    Return nums
                Else
                    Dim nums As New System.Collections.Generic.List(Of Integer)
                    nums.Add(0)
                    Return nums
                End If
            End Get
            Set(ByVal value As System.Collections.Generic.List(Of Integer))
                ' Nothing changes nothing; an empty list removes the attribute.
                If value Is Nothing Then Exit Property
                Dim aryInts(value.Count - 1) As Integer
                For i As Integer = 0 To aryInts.Length - 1
                    aryInts(i) = value(i)
                Next
                System.Array.Sort(aryInts) '排序便于从小到大输出
                Dim str_value As String = ""
                For i As Integer = 0 To aryInts.Length - 1
                    str_value &= aryInts(i).ToString & ","
                Next
                ' Trims the trailing comma, so [5, 1] is stored as '1,5'.
                If str_value.Length > 0 Then
                    str_value = str_value.Substring(0, str_value.Length - 1)
                End If
                If Len(str_value) > 0 Then
                    CType(p_XmlNode, XmlElement).SetAttribute(p_node_key_forKey, str_value)
                Else
                    CType(p_XmlNode, XmlElement).Attributes.Remove(CType(p_XmlNode, XmlElement).Attributes(p_node_key_forKey))
                End If
            End Set
        End Property
        Public Property other() As Decimal
            Get
                Dim ele As XmlElement = p_XmlNode
                ' Absence and zero are one value: absence reads as zero, and the setter removes
                ' the attribute when given zero.
                If ele.HasAttribute(p_node_key_other) Then
                    Dim str_other As String = ele.GetAttribute(p_node_key_other)
                    Return CType(str_other, Decimal)
                Else
                    Return Decimal.Zero
                End If
            End Get
            Set(ByVal value As Decimal)
                If value = Decimal.Zero Then   '删除设定
                    CType(p_XmlNode, XmlElement).Attributes.Remove(CType(p_XmlNode, XmlElement).Attributes(p_node_key_other))
                Else
                    CType(p_XmlNode, XmlElement).SetAttribute(p_node_key_other, value)
                End If
            End Set
        End Property
        Public Property inpro() As Decimal
            Get
                Dim ele As XmlElement = p_XmlNode
                If ele.HasAttribute(p_node_key_inpro) Then '此属性存在
                    Dim str_value As String = ele.GetAttribute(p_node_key_inpro)
                    Dim v As Decimal = str_value
                    Return v
                Else
                    ' Without inpro the proportion defaults to one.
                    Return Decimal.One
                End If
            End Get
            Set(ByVal value As Decimal)
                CType(p_XmlNode, XmlElement).SetAttribute(p_node_key_inpro, value)
            End Set
        End Property
        Public Property keyValue() As String
            Get
                ' A key whose first child node is an element counts as a parent key and has no
                ' value (Nothing); otherwise the whole inner text is the value.
                If p_XmlNode.HasChildNodes AndAlso p_XmlNode.FirstChild.NodeType = XmlNodeType.Element Then
                    Return Nothing
                Else
                    Return p_XmlNode.InnerText
                End If
            End Get
            Set(ByVal value As String)
                For Each xn As XmlNode In p_XmlNode.ChildNodes
                    p_XmlNode.RemoveChild(xn)
                Next
                ' InnerText replaces all content, so no sub-key element survives this setter.
                p_XmlNode.InnerText = value
            End Set
        End Property
        Public ReadOnly Property outXmlNode() As XmlNode
            Get
                Return p_XmlNode
            End Get
        End Property
#Region "method"
        ''' <summary>
        ''' Maps question number to standard answer. A childless key gives {0: its text}. Otherwise
        ''' each direct child adds getFullKey(child) under every number in its forKey, and a later
        ''' child overwrites an earlier one on a shared number. E.g. A(for='1,2', 'x') and
        ''' B(for='2', 'y') give {1:'x', 2:'y'}.
        ''' </summary>
        Public Function getStandedKey() As System.Collections.Generic.Dictionary(Of Integer, String)
            Dim ks As Key() = Me.children
            Dim length As Integer = 0
            If ks IsNot Nothing Then
                length = ks.Count
            End If
            Dim dic As New System.Collections.Generic.Dictionary(Of Integer, String)
            If length = 0 Then
                dic(0) = Me.keyValue
                Return dic
            End If

            For i As Integer = 0 To length - 1
                Dim k As Key = ks(i)
                For Each forIndex As Integer In k.forKey()
                    dic(forIndex) = getFullKey(k, "")
                Next
            Next

            Return dic '键为题号（以1开始），值为标准答案
        End Function
        ''' <summary>
        ''' 附加一个考点
        ''' </summary>
        ''' <param name="isScore">是分数计分，否则是比例</param>
        ''' <param name="score">分数或比例</param>
        ''' <returns>返回附加的考点对象</returns>
        Public Function appendKey(ByVal isScore As Boolean, ByVal score As Decimal) As Key
            ' The new element belongs to this document and is appended last. isScore picks a score
            ' attribute, otherwise inpro, and the Decimal passes through the constructor's Single
            ' parameter.
            Dim k As New Key(p_XmlNode.OwnerDocument, isScore, score)
            p_XmlNode.AppendChild(k.outXmlNode)
            Return k
        End Function
        Public Function appendKey() As Key
            ' The new key has no attributes, so its score, for and id come from this key through
            ' the getters.
            Dim k As New Key(p_XmlNode.OwnerDocument)
            p_XmlNode.AppendChild(k.outXmlNode)
            Return k
        End Function
        ''' <summary>
        ''' Joins the leaf texts under standedKey depth first with commas, each leaf prefixed by
        ''' passValue, and cuts leading commas. E.g. leaf children 'a' and 'b' with passValue ''
        ''' build ',a,b', which is returned as 'a,b'; a leaf itself returns just its text.
        ''' </summary>
        Public Shared Function getFullKey(ByVal standedKey As Key, ByVal passValue As String) As String
            Dim ks As Key() = standedKey.children
            Dim length As Integer = ks.Count
            If length = 0 Then '已到尽头
                Dim str As String = passValue & "," & standedKey.keyValue
                If str.StartsWith(",") Then str = str.Substring(1)
                Return str
            End If
            Dim strPath As String = passValue
            For i As Integer = 0 To length - 1
                Dim k As Key = ks(i)
                strPath &= "," & getFullKey(k, passValue)
            Next
            If strPath.StartsWith(",") Then strPath = strPath.Substring(1)
            Return strPath
        End Function

        Public Sub removeChildren()
            ' Clears all content, text included, so no children or keyValue remain.
            p_XmlNode.InnerXml = ""
        End Sub
        Public Sub removeChildren(ByVal k As Key)
            ' k must wrap a direct child; otherwise XmlNode.RemoveChild throws ArgumentException.
            p_XmlNode.RemoveChild(k.outXmlNode)
        End Sub
        Public Function parentKey() As Key
            Dim x As XmlNode = p_XmlNode.ParentNode
            ' Only an enclosing key element counts; a top-level key, which sits under the
            ' container, returns Nothing.
            If x.Name = p_node_key Then
                Return New Key(x)
            Else
                Return Nothing
            End If
        End Function
        Public Function children() As Key()
            ' The relative XPath 'key' selects direct children only, in document order, and each
            ' is wrapped in a new Key object.
            Dim nlst As XmlNodeList = p_XmlNode.SelectNodes(p_node_key)
            If nlst Is Nothing Then
                Return New Key() {}
            End If
            Dim length As Integer = nlst.Count
            If length = 0 Then
                Return New Key() {}
            End If
            Dim keys(length - 1) As Key
            For i As Integer = 0 To length - 1
                keys(i) = New Key(nlst(i))
            Next
            Return keys
        End Function
#End Region
        ''' <summary>
        ''' Builds a detached element that appendKey later attaches.
        ''' </summary>
        Friend Sub New(ByVal xmlDoc As XmlDocument, ByVal isScore As Boolean, ByVal score As Single)
            Dim xn As XmlNode = xmlDoc.CreateElement(p_node_key)
            Dim ele As XmlElement = xn
            If isScore Then '按总分计分
                ele.SetAttribute(p_node_key_score, score)
            Else '按入口分数计分
                ele.SetAttribute(p_node_key_inpro, score)
            End If
            p_XmlNode = xn
        End Sub
        Friend Sub New(ByVal xmlDoc As XmlDocument)
            Dim xn As XmlNode = xmlDoc.CreateElement(p_node_key)
            p_XmlNode = xn
        End Sub
        Friend Sub New(ByVal keyNode As XmlNode)
            p_XmlNode = keyNode
        End Sub
    End Class
End Namespace
