' Stores named string settings as child elements of a root Config element in XmlConfig.xml, a path
' relative to the current directory. Every read and write loads the file anew, and a write saves
' the whole document back, so nothing is cached between calls.
Imports System
Imports System.Xml

Public Class XmlConfig
    Public Shared ReadOnly Property XmlConfigFile() As String
        Get
            Return "XmlConfig.xml"
        End Get
    End Property
    Public Shared ReadOnly Property HasXmlConfig() As Boolean
        Get
            Return IO.File.Exists(XmlConfigFile)
        End Get
    End Property
    Public Shared Property GetConfig(ByVal Name As String) As String
        Get
            Console.WriteLine("读取：" + Name)
            If HasXmlConfig = False Then Return Nothing
            Dim Xml As XmlDocument
            Try
                Xml = New XmlDocument
                ' External DTDs or entities that the file references are not fetched.
                Xml.XmlResolver = Nothing
                Xml.Load(XmlConfigFile)
                ' The indexer finds the first child element with that exact, case-sensitive name;
                ' for <Config><Port>80</Port></Config>, reading Port returns 80.
                If Xml("Config") Is Nothing = False AndAlso Xml("Config")(Name) Is Nothing = False Then
                    Return Xml("Config")(Name).InnerText()
                Else
                    Return Nothing
                End If
            Catch Ex As Exception
                Return "ERR:" + Ex.Message
            Finally
                Xml = Nothing
            End Try
        End Get
        Set(ByVal Value As String)
            Console.WriteLine("设置：" + Name + "数值：" + Value)
            Dim Xml As XmlDocument
            Try
                Xml = New XmlDocument
                Xml.XmlResolver = Nothing
                ' With no file, the value goes into a new one.
                If HasXmlConfig Then Xml.Load(XmlConfigFile) Else Xml.LoadXml("<Config />")
                ' If the root is not Config, the value is dropped but the file is still saved.
                If Xml("Config") Is Nothing = False Then
                    If Xml("Config")(Name) Is Nothing Then
                        ' A name that is not a valid XML element name throws here, so nothing is
                        ' saved.
                        Dim XmlNode As XmlNode = Xml.CreateNode(XmlNodeType.Element, Name, "")
                        XmlNode.InnerText = Value
                        Xml("Config").AppendChild(XmlNode)
                    Else
                        Xml("Config")(Name).InnerText = Value
                    End If
                End If
                Xml.Save(XmlConfigFile)
            Catch Ex As Exception
                Console.WriteLine(Ex.Message)
                Console.WriteLine(Ex.StackTrace)
            Finally
                Xml = Nothing
            End Try
        End Set
    End Property
End Class
