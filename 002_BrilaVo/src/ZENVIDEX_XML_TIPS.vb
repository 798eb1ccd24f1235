Public Class ZENVIDEX_XML_TIPS

    Private _ZENVIDEXXmlDoc As Xml.XmlDocument

    Public Property ZENVIDEXXmlDoc() As Xml.XmlDocument
        Get
            Return _ZENVIDEXXmlDoc
        End Get
        Set(ByVal value As Xml.XmlDocument)
            _ZENVIDEXXmlDoc = value
        End Set
    End Property

    Private _Issue As C_ZENVIDEX

    Public Property Issue() As C_ZENVIDEX
        Get
            Return _Issue
        End Get
        Set(ByVal value As C_ZENVIDEX)
            _Issue = value
        End Set
    End Property

    Private _Replys As ArrayList

    Public Property Replys() As ArrayList
        Get
            Return _Replys
        End Get
        Set(ByVal value As ArrayList)
            _Replys = value
        End Set
    End Property
    Private Function procXml(XmlNodes As Xml.XmlNode) As C_ZENVIDEX
        Dim Node As C_ZENVIDEX = New C_ZENVIDEX
        Node.Content = XmlNodes("Content").InnerText.Trim
        Node.credit = XmlNodes("credit").InnerText.Trim
        Node.Point = Integer.Parse(XmlNodes("Point").InnerText.Trim)
        Node.PostDateTime = DateTime.Parse(XmlNodes("PostDateTime").InnerText.Trim)
        Node.PostUserId = Integer.Parse(XmlNodes("PostUserId").InnerText.Trim)
        Node.PostUserName = XmlNodes("PostUserName").InnerText.Trim
        Node.PostUserNickName = XmlNodes("PostUserNickName").InnerText.Trim
        Node.rank = XmlNodes("rank").InnerText.Trim
        Node.ranknum = XmlNodes("ranknum").InnerText.Trim
        If XmlNodes("ReplyID") Is Nothing Then
            Node.EndState = XmlNodes("EndState").InnerText.Trim
            Node.ReadNum = XmlNodes("ReadNum").InnerText.Trim
            Node.ReplyNum = Integer.Parse(XmlNodes("ReplyNum").InnerText.Trim)
            Node.RoomId = Integer.Parse(XmlNodes("RoomId").InnerText.Trim)
            Node.RoomName = XmlNodes("RoomName").InnerText.Trim
            Node.TopicName = XmlNodes("TopicName").InnerText.Trim
            Node.TopicId = Integer.Parse(XmlNodes("TopicId").InnerText.Trim)
        Else
            Node.TopicId = Decimal.Parse(XmlNodes("TopicID").InnerText.Trim)
            Node.ReplyID = New Decimal(0)
            Try
                Node.ReplyID = Decimal.Parse(XmlNodes("ReplyID").InnerText.Trim)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End If
        Return Node
    End Function

    Public Function CreateXmlTips(XMLDoc As Xml.XmlDocument) As ZENVIDEX_XML_TIPS
        If Not XMLDoc("Topic") Is Nothing Then
            Dim XmlIssue As Xml.XmlNode = XMLDoc("Topic")("Issue")
            Dim XmlReplys As Xml.XmlNode = XMLDoc("Topic")("Replys")
            If Not XmlIssue Is Nothing Then
                Issue = procXml(XmlIssue)
            End If
            If Not XmlReplys Is Nothing Then
                Dim replyList As ArrayList = New ArrayList
                Dim Node As C_ZENVIDEX
                Dim n As Xml.XmlNode
                For Each n In XmlReplys
                    Node = procXml(n)
                    replyList.Add(Node)
                Next
                Replys = replyList
            End If
        End If
        Return Me
    End Function
End Class
