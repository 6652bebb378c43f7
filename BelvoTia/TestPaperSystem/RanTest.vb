Imports System.Xml
Namespace TestPaperSystem

    Public Class RanTest

        ''' <summary>
        ''' Attribute names written on a ranTest element; the constructor reads every one except the
        ''' two name attributes as a required number.
        ''' </summary>
        Private Const p_attr_difficulty As String = "level"
        Private Const p_attr_TotalScore As String = "score"
        Private Const p_attr_scoreForEach As String = "scoreForEach"
        Private Const p_attr_total As String = "total"
        Private Const p_attr_kp As String = "kpId"
        Private Const p_attr_subject As String = "subjectId"

        Private Const p_attr_kpName As String = "kpName"
        Private Const p_attr_subjectName As String = "subjectName"

        Friend Const p_name_test As String = "ranTest"
        Friend Const p_attr_id As String = "id"

        ''' <summary>
        ''' These fields cache the attribute values read in the constructor; each setter updates a
        ''' field and its attribute together, and the getters read only the fields.
        ''' </summary>
        Private pTestId As Long
        Private pDifficulty As Integer
        Private pTotal As Integer
        Private pscoreForEach As Decimal

        ''' <summary>
        ''' Every setter does nothing when this node is Nothing, leaving both the field and the
        ''' attribute unchanged.
        ''' </summary>
        Protected p_testNode As XmlNode
        Private pTotalScore As Decimal
        Private pKp As Long
        Private pSubjectName As String
        Private pKPName As String
        Private pSubjectId As Long

        Friend ReadOnly Property testNode() As XmlNode
            Get
                Return p_testNode
            End Get
        End Property

        Public ReadOnly Property parentTheme() As Theme
            Get
                ' Builds a new Theme over the parent element on each call.
                Return New Theme(p_testNode.ParentNode)
            End Get
        End Property

        Public Property total As Integer
            Get
                Return pTotal
            End Get
            Set(ByVal value As Integer)
                If Not p_testNode Is Nothing Then
                    Me.pTotal = value
                    CType(p_testNode, XmlElement).SetAttribute(p_attr_total, value)

                    ' The score is kept as scoreForEach times total: with 2.5 per item and a total
                    ' of 4, the score attribute becomes 10.
                    Me.pTotalScore = Me.pscoreForEach * Me.total
                    CType(p_testNode, XmlElement).SetAttribute(Me.p_attr_TotalScore, Me.pTotalScore)
                End If
            End Set
        End Property

        Public ReadOnly Property totalScore As Decimal
            Get
                Return pTotalScore
            End Get
        End Property

        Public Property scoreForEach As Decimal
            Get
                Return Me.pscoreForEach
            End Get
            Set(ByVal value As Decimal)
                If Not p_testNode Is Nothing Then
                    Me.pscoreForEach = value
                    CType(p_testNode, XmlElement).SetAttribute(Me.p_attr_scoreForEach, value)

                    ' Same recomputation as in the total setter, so whichever of the two is set
                    ' last, the score stays their product.
                    Me.pTotalScore = Me.pscoreForEach * Me.total
                    CType(p_testNode, XmlElement).SetAttribute(Me.p_attr_TotalScore, Me.pTotalScore)
                End If
            End Set
        End Property

        Public Property difficulty As Integer
            Get
                Return pDifficulty
            End Get
            Set(ByVal value As Integer)
                If Not p_testNode Is Nothing Then
                    pDifficulty = value
                    CType(p_testNode, XmlElement).SetAttribute(p_attr_difficulty, value)
                End If
            End Set
        End Property

        Public Property kp() As Long
            Get
                Return Me.pKp
            End Get
            Set(ByVal value As Long)
                If Not p_testNode Is Nothing Then
                    pKp = value
                    CType(p_testNode, XmlElement).SetAttribute(p_attr_kp, value)
                End If
            End Set
        End Property


        Public Property subjectId() As Long
            Get
                Return Me.pSubjectId
            End Get
            Set(ByVal value As Long)
                If Not p_testNode Is Nothing Then
                    pSubjectId = value
                    CType(p_testNode, XmlElement).SetAttribute(p_attr_subject, value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' No setter; the id comes only from the attribute that creatTest assigns.
        ''' </summary>
        Public ReadOnly Property testId() As Long
            Get
                Return pTestId
            End Get
        End Property

        Public Property subjectName() As String
            Get
                Return pSubjectName
            End Get
            Set(ByVal value As String)
                If Not p_testNode Is Nothing Then
                    Me.pSubjectName = value
                    CType(p_testNode, XmlElement).SetAttribute(p_attr_subjectName, value)
                End If
            End Set
        End Property

        Public Property kpName() As String
            Get
                Return pKPName
            End Get
            Set(ByVal value As String)
                If Not p_testNode Is Nothing Then
                    Me.pKPName = value
                    CType(p_testNode, XmlElement).SetAttribute(p_attr_kpName, value)
                End If
            End Set
        End Property

        Public Shared Function creatNew(ByVal theme As Theme, ByVal scoreForEach As Decimal, ByVal difficulty As Integer, ByVal kp As Long, ByVal subjectId As Long, ByVal total As Integer) As RanTest
            Return New RanTest(creatNewNode(theme, scoreForEach, difficulty, kp, subjectId, total))
        End Function

        Friend Shared Function creatNewNode(ByVal theme As Theme, ByVal scoreForEach As Decimal, ByVal difficulty As Integer, ByVal kp As Long, ByVal subjectId As Long, ByVal total As Integer) As XmlNode
            Return creatTest(theme, scoreForEach, difficulty, kp, subjectId, total)
        End Function

        Friend Shared Function creatTest(ByVal theme As Theme, ByVal scoreForEach As Decimal, ByVal difficulty As Integer, ByVal kp As Long, ByVal subjectId As Long, ByVal total As Integer) As XmlElement
            Dim newNode As XmlElement
            ' The new element is created in the theme node's document so it can be appended to
            ' that theme.
            Dim paperDoc As XmlDocument = theme.themeNode.OwnerDocument
            newNode = paperDoc.CreateElement(p_name_test)
            ' Collects every ranTest anywhere in the document, not only in this theme;
            ' Text.getNewId is given this list before the new node is appended.
            Dim listNodes As XmlNodeList = paperDoc.DocumentElement.SelectNodes(String.Format("//{0}", p_name_test))
            newNode.SetAttribute(p_attr_scoreForEach, scoreForEach.ToString())
            newNode.SetAttribute(p_attr_difficulty, difficulty.ToString())
            newNode.SetAttribute(p_attr_kp, kp.ToString())
            newNode.SetAttribute(p_attr_subject, subjectId.ToString())
            newNode.SetAttribute(p_attr_total, total.ToString())
            newNode.SetAttribute(p_attr_id, Text.getNewId(listNodes, p_attr_id, 0))
            ' Written as the product, the same rule the total and scoreForEach setters keep.
            newNode.SetAttribute(p_attr_TotalScore, scoreForEach * total)

            ' Appended after the theme's existing children, so the returned element is already in
            ' the document.
            theme.themeNode.AppendChild(newNode)
            Return newNode
        End Function

        Friend Sub New(ByVal test_Node As XmlNode)
            p_testNode = test_Node
            Dim testE As XmlElement = CType(p_testNode, XmlElement)
            ' Each numeric attribute must be present and parse; a missing attribute gives an empty
            ' string, and the conversion then throws.
            pTestId = CType(testE.GetAttribute(p_attr_id), Long)
            pTotalScore = CType(testE.GetAttribute(p_attr_TotalScore), Decimal)
            pSubjectId = CType(testE.GetAttribute(p_attr_subject), Long)
            pKp = CType(testE.GetAttribute(p_attr_kp), Long)
            pDifficulty = CType(testE.GetAttribute(p_attr_difficulty), Integer)
            pTotal = CType(testE.GetAttribute(p_attr_total), Integer)
            pscoreForEach = CType(testE.GetAttribute(p_attr_scoreForEach), Decimal)

            Try
                ' The two name attributes are optional; GetAttribute returns an empty string when
                ' one is missing.
                pSubjectName = testE.GetAttribute(p_attr_subjectName)
            Catch ex As Exception

            End Try

            Try
                pKPName = testE.GetAttribute(p_attr_kpName)
            Catch ex As Exception

            End Try
        End Sub

    End Class


    Public Class RanTestList

        ''' <summary>
        ''' The nodes are chosen once, by the constructor; count and itemOf both read this same
        ''' list.
        ''' </summary>
        Private p_testsNode As XmlNodeList
        Public Function count() As Integer

            Return p_testsNode.Count

        End Function
        Public Function itemOf(ByVal index As Integer) As RanTest
            ' An index at or past the count returns Nothing.
            Dim t As XmlNode = p_testsNode(index)
            If Not t Is Nothing Then
                ' Each call builds a new RanTest, which reads the attributes as they stand at that
                ' moment.
                Return New RanTest(t)
            End If
            Return Nothing
        End Function

        Friend Sub New(ByVal paperMain As XmlNode, Optional ByVal all As Boolean = False)
            ' With all set, a // search lists every ranTest in the document; otherwise only direct
            ' children of paperMain are listed.
            If all Then
                p_testsNode = paperMain.SelectNodes(String.Format("//{0}", RanTest.p_name_test))
            Else
                p_testsNode = paperMain.SelectNodes(RanTest.p_name_test)
            End If
        End Sub

    End Class

End Namespace
