' Keys wraps the container element that holds the top-level key elements of an answer key, and
' offers lookup by id, position or question number, as well as removal and appending. Every query
' selects direct key children of that container only, so nested keys are reached through
' Key.children. KeyPaper builds it over the document root; the XmlDocument constructor instead
' makes a detached container with its own ver element.
Imports System.Xml
Namespace KeyPaperSystem
    Public Class Keys
        Friend Const p_name_keys = "keys"
        Friend Const KEYS_VER As String = "1.0"
        Friend Const p_name_ver = "ver"
        Private p_keysNode As XmlNode

        Public Function count() As Integer
            Dim str_xpath As String = String.Format("{0}", Key.p_node_key)
            ' Counts direct key children; the ver element and nested keys are not included.
            Return p_keysNode.SelectNodes(str_xpath).Count
        End Function
        Public ReadOnly Property ver() As String
            Get
                Dim x As XmlNode = p_keysNode.SelectSingleNode(p_name_ver)
                If x Is Nothing Then
                    Return Nothing
                Else
                    Return x.InnerText
                End If
            End Get
        End Property
        Public Function getKeyById(ByVal keyId As String) As Key
            ' Matches the first direct child whose id attribute equals keyId exactly; ids that
            ' nested keys inherit are not searched.
            Dim str_xpath As String = String.Format("{2}[@{0}='{1}']", Key.p_node_key_id, keyId, Key.p_node_key)
            Dim x As XmlNode = p_keysNode.SelectSingleNode(str_xpath)
            If x Is Nothing Then
                Return Nothing
            Else
                Return New Key(x)
            End If
        End Function
        Public Function getKeyByIndex(ByVal index As Integer) As Key
            Dim str_xpath As String = String.Format("{0}", Key.p_node_key)
            Dim nlst As XmlNodeList = p_keysNode.SelectNodes(str_xpath)
            ' The index is zero-based; an index equal to or beyond the count gives Nothing.
            If index < nlst.Count Then
                Return New Key(nlst(index))
            Else
                Return Nothing
            End If
        End Function
        Private Function _getKeyByFor(ByVal forKey As Integer) As Key
            Dim str_xpath As String = String.Format("{0}", Key.p_node_key)
            Dim nlst As XmlNodeList = p_keysNode.SelectNodes(str_xpath)
            For i As Integer = 0 To nlst.Count - 1
                Dim k As New Key(nlst(i))
                ' forKey is inherited and defaults to [0], so asking for 0 returns the first key
                ' without any for attribute.
                If k.forKey.Contains(forKey) Then
                    Return k
                End If
            Next
            Return Nothing

        End Function
        Friend Sub New(ByVal xmlDoc As XmlDocument)
            p_keysNode = xmlDoc.CreateElement(p_name_keys)
            Dim ver As XmlElement = xmlDoc.CreateElement(p_name_ver)
            ver.InnerText = KEYS_VER
            p_keysNode.AppendChild(ver)
        End Sub
        Friend Sub New(ByVal parentKeyNode As XmlNode)
            p_keysNode = parentKeyNode
        End Sub
        Public Function removeChild(ByVal key As Key) As Boolean
            If key Is Nothing Then Return False
            Dim xn As XmlNode = key.outXmlNode
            If xn IsNot Nothing Then
                ' Removes the element from whatever parent it has, so a nested key, or one under
                ' another container, is removed too.
                xn.ParentNode.RemoveChild(xn)
                Return True
            Else
                Return False
            End If
        End Function
        Public Function removeChild(ByVal keyId As String) As Boolean
            Dim str_xpath As String = String.Format("{2}[@{0}='{1}']", Key.p_node_key_id, keyId, Key.p_node_key)
            Dim x As XmlNode = p_keysNode.SelectSingleNode(str_xpath)
            If x IsNot Nothing Then
                x.ParentNode.RemoveChild(x)
                Return True
            End If
            Return False
        End Function
        Friend Function outXmlNode() As XmlNode
            Return p_keysNode
        End Function
        ''' <summary>
        ''' 附加一个考点
        ''' </summary>
        ''' <param name="isScore">是分数计分，否则是比例</param>
        ''' <param name="score">分数或比例</param>
        ''' <returns>返回附加的考点对象</returns>
        Public Function appendKey(ByVal isScore As Boolean, ByVal score As Decimal) As Key
            ' Same as Key.appendKey, but adds a top-level key.
            Dim k As New Key(p_keysNode.OwnerDocument, isScore, score)
            p_keysNode.AppendChild(k.outXmlNode)
            Return k
        End Function
        Public Function appendKey() As Key
            Dim k As New Key(p_keysNode.OwnerDocument)
            p_keysNode.AppendChild(k.outXmlNode)
            Return k
        End Function
        Public Function appendKey(ByVal XMLKeyStr As String) As Key
            Dim k As New Key(p_keysNode.OwnerDocument)
            Dim x As XmlNode = k.outXmlNode
            ' Parsing the fragment replaces the new element's content; a malformed fragment makes
            ' InnerXml throw.
            x.InnerXml = XMLKeyStr '替换为包含XML的标签
            Dim nlst As XmlNodeList = x.SelectNodes(Key.p_node_key)
            ' When the fragment has exactly one top-level key element, that element itself is
            ' appended, and AppendChild moves it out of the temporary wrapper. Otherwise the
            ' wrapper is appended with the whole fragment as its content. E.g. '<key
            ' id="a">x</key>' adds key a, while 'x' or two keys add a new key around them.
            If nlst.Count = 1 Then
                x = nlst(0)
            End If
            p_keysNode.AppendChild(x)
            Return New Key(x)
        End Function
    End Class
End Namespace
