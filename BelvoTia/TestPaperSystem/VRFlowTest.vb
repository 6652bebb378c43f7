' Extends the self-judged object test with three layout numbers kept as attributes on the object
' node: a step count, a row count and the characters allowed per cell. creatNew builds the node
' through SelfJudgeObjectTest.creatNewNode and sets none of them. A new test therefore reads 0
' steps, 1 row and width 1 until the setters run.
Imports System.Xml
Namespace TestPaperSystem
Public Class VRFlowTest
    Inherits SelfJudgeObjectTest
    Private Const pNodeName_Count As String = "stepCount"
    Private Const pNodeName_Height As String = "height"
    Private Const pNodeName_Width As String = "width"

    Public Sub New(ByVal testNode As XmlNode)
        MyBase.New(testNode)
    End Sub
    ''' <summary>
    ''' 显示步骤的个数
    ''' </summary>
    ''' <value>个数</value>
    ''' <returns>个数</returns>
    ''' <remarks>使框的个数</remarks>
    Public Property stepCount() As Integer
        Get
            ' The node is created without stepCount, so before the first set it reads as 0.
            Dim element As XmlElement = CType(pObjectNode, XmlElement)
            If element.HasAttribute(pNodeName_Count) Then
                ' The attribute text converts implicitly to Integer, so a stored non-numeric value
                ' throws.
                Return element.GetAttribute(pNodeName_Count)
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Integer)
            ' Values are stored as decimal text with no range check, so 0 or negatives are kept as
            ' given.
            CType(pObjectNode, XmlElement).SetAttribute(pNodeName_Count, value)
        End Set
    End Property
    ''' <summary>
    ''' 行数
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks>The default value is 1</remarks>
    Public Property heigth() As Integer
        Get
            Dim element As XmlElement = CType(pObjectNode, XmlElement)
            ' An absent attribute reads as 1 row.
            If element.HasAttribute(pNodeName_Height) Then
                Return element.GetAttribute(pNodeName_Height)
            Else
                Return 1
            End If
        End Get
        Set(ByVal value As Integer)
            CType(pObjectNode, XmlElement).SetAttribute(pNodeName_Height, value)
        End Set
    End Property
    ''' <summary>
    ''' 每一格所允许输入的字符个数
    ''' </summary>
    ''' <remarks>如果没有设置，默认为1</remarks>
    Public Property width() As Integer
        Get
            Dim element As XmlElement = CType(pObjectNode, XmlElement)
            ' An absent attribute reads as 1 character per cell.
            If element.HasAttribute(pNodeName_Width) Then
                Return element.GetAttribute(pNodeName_Width)
            Else
                Return 1
            End If
        End Get
        Set(ByVal value As Integer)
            CType(pObjectNode, XmlElement).SetAttribute(pNodeName_Width, value)
        End Set
    End Property
    Public Shared Function creatNew(ByVal theme As Theme, ByVal score As Single) As VRFlowTest
        Return New VRFlowTest(creatNewVRNode(theme, score))
    End Function
    Private Shared Function creatNewVRNode(ByVal theme As Theme, ByVal score As Single) As XmlNode
        Return SelfJudgeObjectTest.creatNewNode(theme, score)
    End Function

End Class
End Namespace
